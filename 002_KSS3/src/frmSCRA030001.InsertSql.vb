' Builds, as plain strings, the SQL that this form uses to register applicants. There is a delete
' of pending application rows and a lookup of the highest serial number in T_STATE_MANAGE. There
' are inserts into the state-management, application-info, income, base ledger, monthly status and
' monthly KASAN tables. Each builder only assembles text with a StringBuilder and returns it;
' running it is left to the caller, and any exception is rethrown. Values are spliced in
' literally, text first going through clsDBCommon.RpKg or Replace before being single-quoted. The
' inserts read form-level state (iSinseiNo, iModifyNo, strCSVFileName, dtpCertificateDay, dstData
' and the clsDefine settings), so it must be set before they run; iSinseiNo links the
' T_STATE_MANAGE row to the T_SHINSEIINFO rows.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document

Imports System.Data.Common
Imports GrapeCity.ActiveReports.Export.Excel.Section

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "定数宣言"

#End Region

#Region "変数宣言"

#End Region

#Region "SQL作成関数"


    ''' <summary>
    ''' Builds a DELETE for a certification ID's T_SHINSEIINFO rows whose STATUS is 1, the status
    ''' value both T_SHINSEIINFO builders below write, so rows created by those builders are removed
    ''' while rows with any other status are kept. Unlike the other builders it writes trace log
    ''' lines on entry and exit.
    ''' </summary>
    Private Function CreateSQL_ShinseiInfoDelete(dtCretificationID As String) As String

        Dim strSQL As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_ShinseiInfoDelete：開始", Nothing)

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("DELETE ")
            stb.AppendLine("FROM   T_SHINSEIINFO  ")
            ' Replace doubles each single quote before the ID is wrapped in quotes, so an ID such
            ' as a'b is written as 'a''b' and the literal stays closed.
            stb.AppendLine("WHERE  CERTIFICATION_ID = '" & Replace(dtCretificationID, "'", "''") & "' ")
            stb.AppendLine("AND    STATUS = 1 ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept
        Finally
            ' Written in Finally, so the end trace line appears whether the string was built or an
            ' exception is leaving the method.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_ShinseiInfoDelete：終了", Nothing)
        End Try
        ' If the Try failed the exception has already left the method, so strSQL is always
        ' assigned when this line is reached.
        Return strSQL


    End Function

    ''' <summary>
    ''' Returns a query for the highest SERIAL_NUMBER in T_STATE_MANAGE among rows matching the
    ''' clsDefine prefecture, school type, school, course and processing year. These are the same
    ''' five key values CreateSQL_InsertSt writes, so the result is the largest number already used
    ''' for that key. When no row matches, MAX still yields one row whose MAX column is NULL, which
    ''' the caller has to treat as none used yet.
    ''' </summary>
    Private Function CreateSQL_SearchSinseiRenban() As String

        Dim strSQL As String

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("SELECT MAX(SERIAL_NUMBER) AS MAX")
            stb.AppendLine("FROM T_STATE_MANAGE ")
            stb.AppendLine("WHERE TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")
            stb.AppendLine(" AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine(" AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            stb.AppendLine(" AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            ' _intShoriNendo is an integer concatenated inside quotes, so the year is compared as
            ' a text literal, the same form CreateSQL_InsertSt stores it in.
            stb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")


            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the insert for one T_STATE_MANAGE row keyed by the clsDefine menu settings, with
    ''' iSinseiNo as SERIAL_NUMBER. iSinseiNo, iModifyNo and strCSVFileName are only read here, so
    ''' they must already hold this run's values. The column list and the VALUES list are
    ''' positional, fifteen entries each, and must stay in the same order when a column is added.
    ''' </summary>
    Private Function CreateSQL_InsertSt() As String

        Dim strSQL As String

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_STATE_MANAGE ")
            stb.AppendLine("(")
            stb.AppendLine("  TDFK_ID ")                                                  'メニュー選択時設定した都道府県ID
            stb.AppendLine(" ,SCHOOL_SYU ")                                               'メニュー選択時設定した校種
            stb.AppendLine(" ,SCHOOL_ID ")                                                'メニュー選択時設定した学校コード
            stb.AppendLine(" ,COURSE ")                                                   'メニュー選択時設定した学科コード
            stb.AppendLine(" ,TARGET_YEAR ")                                              'メニュー選択時設定した処理年度
            stb.AppendLine(" ,SERIAL_NUMBER ")                                            '連番
            stb.AppendLine(" ,DELETE_FLG ")                                               '削除フラグ
            stb.AppendLine(" ,SYORI_KBN ")                                                '処理区分
            stb.AppendLine(" ,MODIFY_TIMES ")                                             '修正回数
            stb.AppendLine(" ,STATUS ")                                                   'ステータス
            stb.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")                                    '申請CSVファイル名
            stb.AppendLine(" , CREATE_DATE ")                                             '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")                                          '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")                                             '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")                                          '更新ユーザID
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")                                         'メニュー選択時設定した都道府県ID
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                                      'メニュー選択時設定した校種
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                                                       'メニュー選択時設定した学校コード
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")                                                     'メニュー選択時設定した学科コード
            stb.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")                                            'メニュー選択時設定した処理年度
            ' SERIAL_NUMBER is appended as a bare number, while TARGET_YEAR above and MODIFY_TIMES
            ' below are quoted even though all three come from numeric values.
            stb.AppendLine(" ," & iSinseiNo.ToString())                                                                   '連番
            stb.AppendLine(" ,0 ")                                                                                          '削除フラグ
            ' Processing class '01' and status '1' are fixed for every row; of these three columns
            ' only the modification count varies, taken from iModifyNo.
            stb.AppendLine(" ,'01' ")                                                                                      '処理区分
            stb.AppendLine(" ,'" & iModifyNo.ToString() & "' ")                                                           '修正回数
            stb.AppendLine(" ,'1' ")                                                                                      'ステータス
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(strCSVFileName) & "'")                                              '申請CSVファイル名
            ' datetime('now','localtime') is an SQLite expression evaluated when the statement
            ' runs, not when this string is built, so the timestamps reflect execution time in
            ' local time.
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                          '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                        '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                          '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                        '更新ユーザID
            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds one T_SHINSEIINFO insert for the applicant in dtRow with APPLY_KUBUN '01'.
    ''' SERIAL_NUMBER comes from iSerialNo, while SCHOOL_SERIAL_NUMBER is the form's iSinseiNo, the
    ''' same number CreateSQL_InsertSt writes as T_STATE_MANAGE.SERIAL_NUMBER, which ties the rows
    ''' of the two tables together.
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoSk(dtRow As DataRow, iSerialNo As Integer) As String

        Dim strSQL As String

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")           '受給資格ID
            stb.AppendLine(" ,SERIAL_NUMBER ")              '連番
            stb.AppendLine(" ,DELETE_FLG ")                 '削除フラグ
            stb.AppendLine(" ,APPLY_KUBUN ")                'データ適用区分
            stb.AppendLine(" ,START_YM ")                   '開始年月
            stb.AppendLine(" ,APPLY_DAY ")                  '適用年月日
            stb.AppendLine(" ,STATUS ")                     'ステータス
            stb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")       '次年度引き継ぎ元連番
            stb.AppendLine(" , CREATE_DATE ")               '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")            '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")               '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")            '更新ユーザID
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                                       '受給資格ID
            stb.AppendLine(" , " & iSerialNo)                                                                               '連番
            stb.AppendLine(" ,0 ")                                                                                          '削除フラグ
            stb.AppendLine(" ,'01' ")                                                                                       'データ適用区分
            ' START_YM is derived from the row's APPLY_DAY: its text is parsed with CDate, passed
            ' through funcStMonthFirst and then funcCnvDateToDBDate, and appended without quotes.
            ' An empty or unparseable APPLY_DAY makes CDate raise InvalidCastException, which is
            ' rethrown.
            stb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString()))))   '開始年月
            ' APPLY_DAY comes from dtpCertificateDay.Text rather than from dtRow, so every row
            ' built while the control holds the same text gets the same date; the text is parsed
            ' with CDate and reformatted as yyyy/MM/dd before conversion.
            stb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))   '適用年月日
            stb.AppendLine(" ,'1' ")                                                                                        'ステータス
            ' Concatenating the integer iSinseiNo here relies on VB string conversion of the
            ' number.
            stb.AppendLine(" , " & iSinseiNo)                                                                               '次年度引き継ぎ元連番
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                            '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                          '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                            '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                          '更新ユーザID
            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try
        Return strSQL

    End Function

    ''' <summary>
    ''' Works like CreateSQL_InsertSinseiInfoSk except that APPLY_KUBUN is '04' and SETVALUE5 is set
    ''' to '1'. Its column order also differs: SETVALUE5 comes before SCHOOL_SERIAL_NUMBER and
    ''' APPLY_DAY comes last. The VALUES list follows that order, so edits must keep both lists
    ''' aligned position by position.
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoSy(dtRow As DataRow, iSerialNo As Integer) As String

        Dim strSQL As String

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")           '受給資格ID
            stb.AppendLine(" ,SERIAL_NUMBER ")              '連番
            stb.AppendLine(" ,DELETE_FLG ")                 '削除フラグ
            stb.AppendLine(" ,APPLY_KUBUN ")                'データ適用区分
            stb.AppendLine(" ,START_YM ")                   '開始年月
            stb.AppendLine(" ,STATUS ")                     'ステータス
            stb.AppendLine(" , SETVALUE5 ")
            stb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")       '次年度引き継ぎ元連番
            stb.AppendLine(" ,APPLY_DAY ")                  '適用年月日
            stb.AppendLine(" , CREATE_DATE ")               '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")            '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")               '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")            '更新ユーザID
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                                       '受給資格ID
            stb.AppendLine(" , " & iSerialNo)                                                                               '連番
            stb.AppendLine(" ,0 ")                                                                                          '削除フラグ
            stb.AppendLine(" ,'04' ")                                  'データ適用区分
            stb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString()))))   '開始年月
            stb.AppendLine(" ,'1' ")                                                                                        'ステータス
            ' The value for SETVALUE5, a column the Sk variant does not include in its insert.
            stb.AppendLine(" , '1' ")
            stb.AppendLine(" , " & iSinseiNo)                                                                               '次年度引き継ぎ元連番
            ' Same picker-based date as the Sk variant, placed last here to match APPLY_DAY's
            ' position in this column list.
            stb.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))      '適用年月日
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                            '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                          '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                            '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                                          '更新ユーザID
            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try
        Return strSQL

    End Function

    ''' <summary>
    ''' Builds a T_JKSDAITYO_SYUNYU insert copying the income fields of dtRow, with iSerialNo as
    ''' SERIAL_NUMBER. All eighteen values, incomes and serial number included, are written as
    ''' quoted text. The user and timestamp columns sit in the middle of the list, before
    ''' SHINSEI_SHINAI_FLG and the two _2 income columns, and VALUES follows the same order.
    ''' </summary>
    Private Function CreateSQL_InsertSyunyu(dtRow As DataRow, iSerialNo As Integer) As String

        Dim strSQL As String

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            stb.AppendLine("(")
            stb.AppendLine("  CERTIFICATION_ID ")        '受給資格ID
            stb.AppendLine(" ,SERIAL_NUMBER ")           '連番
            stb.AppendLine(" ,DELETE_FLG ")              '削除フラグ
            stb.AppendLine(" ,KIKAN_KBN ")               '基準年度
            stb.AppendLine(" ,GUARDIAN_1_KAKUNIN ")      '保護者1_確認済
            stb.AppendLine(" ,GUARDIAN_1_INCOME ")       '保護者1_収入
            stb.AppendLine(" ,GUARDIAN_2_KAKUNIN ")      '保護者2_確認済
            stb.AppendLine(" ,GUARDIAN_2_INCOME ")       '保護者2_収入
            stb.AppendLine(" ,KASAN_KBN ")               '加算区分
            stb.AppendLine(" ,TARGET_YEAR ")             '対象年度
            stb.AppendLine(" ,INCOME_KIKAN ")            '基準年度期間
            stb.AppendLine(" ,CREATE_DATE ")             '作成日時
            stb.AppendLine(" ,CREATE_USER_ID ")          '作成ユーザID
            stb.AppendLine(" ,UPDATE_DATE ")             '更新日時
            stb.AppendLine(" ,UPDATE_USER_ID ")          '更新ユーザID
            stb.AppendLine(" ,SHINSEI_SHINAI_FLG ")      '自動連携フラグ
            stb.AppendLine(" ,GUARDIAN_1_INCOME_2 ")     '保護者1_収入
            stb.AppendLine(" ,GUARDIAN_2_INCOME_2 ")     '保護者2_収入
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")                 '受給資格ID
            ' Unlike the other builders, the integer serial number is passed through RpKg and
            ' quoted, so it reaches the database as a text literal.
            stb.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")                                 '連番
            stb.AppendLine(" , 0 ")                                                                     '削除フラグ
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")                        '基準年度
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")               '保護者1_確認済
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")                '保護者1_収入
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")               '保護者2_確認済
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")                '保護者2_収入
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")                        '加算区分
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")                      '対象年度
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")                     '基準年度期間
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                      '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                        '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                      '更新ユーザID
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")               '自動連携フラグ
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")              '保護者1_収入
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")              '保護者2_収入
            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_BASE insert for one applicant from dtRow values, the clsDefine school
    ''' settings and fixed flags. The KASAN_KBN needed for the amount columns is not read from dtRow
    ''' but from dstData's income table, so that table must already hold a row for this
    ''' certification ID before the call.
    ''' </summary>
    Private Function CreateSQL_InsertDaityouBase(dtRow As DataRow) As String

        Dim strSQL As String

        Try

            Dim stb As System.Text.StringBuilder
            Dim drCnt() As DataRow
            Dim strKasan As String

            ' DataTable.Select filters the in-memory income table by certification ID; quotes are
            ' doubled so an ID containing ' still forms a valid filter expression.
            drCnt = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & Replace(dtRow("CERTIFICATION_ID").ToString, "'", "''") & "'")

            ' With no matching row, drCnt(0) raises IndexOutOfRangeException, which is rethrown
            ' below; with several matches only the first row's KASAN_KBN is used.
            strKasan = drCnt(0)("KASAN_KBN").ToString

            stb = New System.Text.StringBuilder

            stb.AppendLine("INSERT INTO T_JKSDAITYO_BASE")
            stb.AppendLine("(")
            stb.AppendLine(" CERTIFICATION_ID ")                    '受給資格ID
            stb.AppendLine(" ,NAME ")                               '名前
            stb.AppendLine(" ,NAME_KANA ")                          '名前（フリガナ）
            stb.AppendLine(" ,BIRTHDAY ")                           '生年月日
            stb.AppendLine(" ,ADDRESS ")                            '住所
            stb.AppendLine(" ,COURSE ")                             '学科・コース
            stb.AppendLine(" ,APPLY_DAY ")                          '他制度在籍期間End（申請日(1年次)）
            stb.AppendLine(" ,CREDIT_UNIT_FEES ")                   '単位数単価
            stb.AppendLine(" ,CREDIT_REDUCE_FEES ")                 '一単位軽減単価
            stb.AppendLine(" ,CREDIT_REGISTER_KIKAN ")              '登録受給資格 期間
            stb.AppendLine(" ,CREDIT_REGISTER_UNITS ")              '登録受給資格 単位数
            stb.AppendLine(" ,FEES ")                               '授業料
            stb.AppendLine(" ,REDUCE_AMOUNT ")                      '軽減額
            stb.AppendLine(" ,PLAN_PAY_AMOUNT ")                    '就学支援金（予定）
            stb.AppendLine(" ,ZANKIKAN ")                           '残期間
            stb.AppendLine(" ,BIKOU ")                              '備考
            stb.AppendLine(" ,SCHOOL_SYU ")                         '校種
            stb.AppendLine(" ,SCHOOL_ID ")                          '学校コード
            stb.AppendLine(" ,DELETE_FLG ")                         '削除フラグ
            stb.AppendLine(" ,CREDIT_FLAG ")                        '単位制フラグ
            stb.AppendLine(" ,REGISTER_ID ")                        '登録番号
            stb.AppendLine(" ,CERTIFICATE_STATUS ")                 '受給資格ステータス
            stb.AppendLine(" , CREATE_DATE ")                       '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")                    '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")                       '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")                    '更新ユーザID
            stb.AppendLine(" , PLAN_BASE_AMOUNT ")                  '就学支援金（予定）の基本額
            stb.AppendLine(" , PLAN_ADD_AMOUNT ")                   '就学支援金（予定）の加算額
            stb.AppendLine(" , START_DT ")                          '申請日
            stb.AppendLine(" , CERTIFICATION_ID_FLG ")              '受給資格メンテフラグ
            stb.AppendLine(" , YEAR_UNITS_KIKANSTART ")             '登録期間開始年月
            stb.AppendLine(" , YEAR_UNITS_KIKANEND ")               '登録期間終了年月
            stb.AppendLine(" , RUISEKI_UNITS ")                     '年度累計単位
            stb.AppendLine(" , ALL_UNITS ")                         '全体累計単位
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")              '受給資格ID
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")                          '名前
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")                     '名前（フリガナ）
            ' Date columns go through funcCnvDateToDBDate and numeric ones through funcCnvToDBData
            ' and are appended without surrounding quotes, so any quoting for these values comes
            ' from those helpers; only text columns are quoted here.
            stb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString()))      '生年月日
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")                       '住所
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")                        '学科・コース
            stb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString()))     '他制度在籍期間End（申請日(1年次)）
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_UNIT_FEES")))             '単位数単価
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REDUCE_FEES")))           '一単位軽減単価
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_KIKAN")))        '登録受給資格 期間
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")))        '登録受給資格 単位数
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("FEES")))                         '授業料
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")))                '軽減額
            ' PLAN_PAY_AMOUNT and PLAN_BASE_AMOUNT pass through ConvAllowDBData with strKasan and
            ' 0, PLAN_ADD_AMOUNT with strKasan and 1, so all three depend on the KASAN_KBN looked
            ' up above.
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString(), strKasan, 0, "")))          '就学支援金（予定）
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")))                     '残期間
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")                         '備考
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                '校種
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                                 '学校コード
            ' Delete flag 0, CREDIT_FLAG 1 and CERTIFICATE_STATUS 1 are fixed for every row this
            ' builder creates.
            stb.AppendLine(" ,0 ")                                                                  '削除フラグ
            stb.AppendLine(" ,1 ")                                                                  '単位制フラグ
            stb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID")) & "' ")                   '登録番号
            stb.AppendLine(" ,1 ")                                                                  '受給資格ステータス
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                    '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                  '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                                    '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                  '更新ユーザID
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString(), strKasan, 0, "")))      '就学支援金（予定）の基本額
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString(), strKasan, 1, "")))       '就学支援金（予定）の加算額
            ' Unlike BIRTHDAY and APPLY_DAY, START_DT is parsed with CDate and run through
            ' funcStMonthFirst before conversion, so an empty or unparseable START_DT raises
            ' InvalidCastException.
            stb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("START_DT").ToString()))))   '申請日
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CERTIFICATION_ID_FLG").ToString()))                      '受給資格メンテフラグ
            stb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString()))                 '登録期間開始年月
            stb.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString()))                   '登録期間終了年月
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")))                                        '年度累計単位
            stb.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ALL_UNITS")))                                            '全体累計単位
            stb.AppendLine(" ) ")

            strSQL = stb.ToString()
        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds the T_JKSDAITYO_STATE insert for dtRow's certification ID and TARGET_YEAR, with
    ''' twelve monthly columns produced by a loop. Seven fixed names plus twelve make nineteen
    ''' columns. VALUES adds seven fixed values and then twelve from a matching loop, so counts and
    ''' order line up as long as both loops keep the range 1 To 12.
    ''' </summary>
    Private Function CreateSQL_IncJyuState(ByVal dtRow As DataRow) As String
        Dim strSQL As String = "" '作成するSQL文

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            stb.AppendLine("(")
            stb.AppendLine("   CERTIFICATION_ID ")         '受給資格ID
            stb.AppendLine(" , TARGET_YEAR ")                   '対象年度
            stb.AppendLine(" , CREATE_DATE ")           '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")        '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")           '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")        '更新ユーザID
            stb.AppendLine(" , DELETE_FLG ")        '削除フラグ

            ' For i from 1 to 12 this appends JUKYU_STATE_1 through JUKYU_STATE_12, one column per
            ' month slot.
            For i As Integer = 1 To 12
                stb.AppendLine(" , JUKYU_STATE_" & i.ToString)    '◯月受給状況
            Next

            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & Replace(dtRow("CERTIFICATION_ID").ToString, "'", "''") & "' ")      '受給資格ID
            ' TARGET_YEAR is taken from dtRow here, not from clsDefine._intShoriNendo as in the
            ' state-management builders.
            stb.AppendLine(" , '" & Replace(dtRow("TARGET_YEAR").ToString, "'", "''") & "' ")           '処理年度
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                  '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                 '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                  '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                 '更新ユーザID
            stb.AppendLine(" , 0 ")                                               '削除フラグ

            For i As Integer = 1 To 12
                ' Reads the same-named column from dtRow, so dtRow must carry all twelve; a
                ' missing one makes the DataRow indexer raise ArgumentException. DBNull turns into
                ' an empty string through ToString, so an unset month is stored as '' rather than
                ' NULL.
                stb.AppendLine(" , '" & Replace(dtRow("JUKYU_STATE_" & i.ToString).ToString, "'", "''") & "' ")
            Next

            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Mirrors CreateSQL_IncJyuState for T_JKSDAITYO_KASAN, with twelve KASAN_KBN_ columns in place
    ''' of JUKYU_STATE_; the same nineteen-column, nineteen-value alignment applies.
    ''' </summary>
    Private Function CreateSQL_IncJyuKasan(ByVal dtRow As DataRow) As String
        Dim strSQL As String = "" '作成するSQL文

        Try

            Dim stb As New System.Text.StringBuilder

            stb.AppendLine("")
            stb.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            stb.AppendLine("(")
            stb.AppendLine("   CERTIFICATION_ID ")         '受給資格ID
            stb.AppendLine(" , TARGET_YEAR ")                   '対象年度
            stb.AppendLine(" , CREATE_DATE ")           '作成日時
            stb.AppendLine(" , CREATE_USER_ID ")        '作成ユーザID
            stb.AppendLine(" , UPDATE_DATE ")           '更新日時
            stb.AppendLine(" , UPDATE_USER_ID ")        '更新ユーザID
            stb.AppendLine(" , DELETE_FLG ")        '削除フラグ

            For i As Integer = 1 To 12
                stb.AppendLine(" , KASAN_KBN_" & i.ToString)    '◯月加算減算区分
            Next

            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & Replace(dtRow("CERTIFICATION_ID").ToString, "'", "''") & "' ")      '受給資格ID
            stb.AppendLine(" , '" & Replace(dtRow("TARGET_YEAR").ToString, "'", "''") & "' ")           '処理年度
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                  '作成日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                 '作成ユーザID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")                  '更新日時
            stb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                 '更新ユーザID
            stb.AppendLine(" ,0 ")                                                '削除フラグ

            For i As Integer = 1 To 12
                ' Each monthly value is quote-doubled and quoted, so every KASAN_KBN_n is stored
                ' as text and a DBNull month becomes ''.
                stb.AppendLine(" , '" & Replace(dtRow("KASAN_KBN_" & i.ToString).ToString, "'", "''") & "' ")
            Next

            stb.AppendLine(" ) ")

            strSQL = stb.ToString()

        Catch oExcept As Exception
            Throw oExcept

        End Try

        Return strSQL

    End Function


#End Region

End Class
