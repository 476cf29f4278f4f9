' Builds SQL text, in SQLite syntax (datetime('now','localtime'), IFNULL), for the form's
' add-processing data; every function only returns a string and none runs it. The data spans a
' per-school state row in T_STATE_MANAGE, application rows in T_SHINSEIINFO, per-person grant rows
' in T_KOJINKOUFUINFO and their totals in T_KOJINKOUFUGOKEIINFO. Values come from the shared
' clsDefine fields (prefecture, school type, school, course, processing year, user), from the form
' fields g_iSchoolSerialNo, g_iModifyNo and g_strCsvFileName, and from the dtpApplyDay picker, so
' these must be set before a builder is called. Application rows carry the school serial in
' SCHOOL_SERIAL_NUMBER. Grant and total rows reach a school only through a join on
' CERTIFICATION_ID with APPLY_TIMES = SERIAL_NUMBER, so a grant or total row must be inserted with
' the serial of its matching application row.
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports
Imports KSS3.clsDefine
Imports System.Text


Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

#Region " メンバ変数宣言 "

#End Region

#Region "データアクセスに関する処理"

#Region "T_STATE_MANAGE (汎用状態管理テーブル)　専用"

    ''' <summary>
    ''' T_STATE_MANAGEテーブルに登録するSQL文の作成処理
    ''' </summary>
    ''' <returns>INSERT文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertSt() As String

        ' The six key columns written here (TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE, TARGET_YEAR,
        ' SERIAL_NUMBER) are the same six that createSQL_DeleteSt matches. While the shared values
        ' are unchanged, that delete removes exactly the rows this insert adds.
        Try
            Dim sb As New StringBuilder()

            'INSERT文作成
            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SYORI_KBN ")
            sb.AppendLine(" , MODIFY_TIMES ")
            sb.AppendLine(" , STATUS ")
            sb.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' RpKg is applied to the prefecture and school type before quoting. School code and
            ' course are placed between quotes as they stand.
            sb.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")                                      '都道府県ID
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                                     '学校種別
            sb.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")                                                      '学校ID
            sb.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")                                                    'コース
            ' The integer year is written as quoted text, the same form the delete and the select
            ' filters compare against.
            sb.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")                                           '処理年度
            ' The serial is written unquoted as a number, and createSQL_DeleteSt compares it the
            ' same unquoted way.
            sb.AppendLine(" , " & g_iSchoolSerialNo.ToString())                                                         'シリアル番号
            ' Both the create and update timestamps are produced by the database at execution
            ' time, as local time in 'YYYY-MM-DD HH:MM:SS' form, so both columns get the same
            ' value within one statement.
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                         '作成日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                        '作成者ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                         '更新日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                        '更新者ID
            sb.AppendLine(" ,0 ")                                                                                       '削除フラグ
            sb.AppendLine(" ,'08' ")                                                                                    '処理区分(追加処理)
            ' MODIFY_TIMES is taken from the form's g_iModifyNo and stored as quoted text rather
            ' than a number.
            sb.AppendLine(" ,'" & g_iModifyNo.ToString() & "' ")                                                        '修正履歴番号
            sb.AppendLine(" ,'1' ")                                                                                     'ステータス(申請データ出力済)
            ' The CSV file name is the only form-level string in this insert that is passed
            ' through RpKg.
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(g_strCsvFileName) & "' ")                                            '申請データCSVファイル名
            sb.AppendLine(" ) ")

            'SQL設定
            createSQL_InsertSt = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' T_STATE_MANAGEテーブルから削除するSQL文の作成処理
    ''' </summary>
    ''' <returns>DELETE文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteSt() As String

        ' This is a physical delete with no DELETE_FLG condition, so a matching row is removed
        ' whether or not it is flagged as deleted.
        Try
            Dim sb As New StringBuilder()

            'DELETE文作成
            sb.AppendLine("DELETE FROM")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("WHERE")
            sb.AppendLine("( ")
            sb.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine("  AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("  AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            ' Compared unquoted, matching the numeric value written by createSQL_InsertSt.
            sb.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString())
            sb.AppendLine(") ")

            'SQL設定
            createSQL_DeleteSt = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "T_SHINSEIINFO 関連"

    ''' <summary>
    ''' 指定されたSCHOOL_SERIAL_NUMBER(学校シリアルNo)のデータ(認定IDのリスト)を取得するSQLを作成
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校シリアルNo</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String

        ' Returns every live add-processing application row for one school serial. The rows are
        ' ordered by CERTIFICATION_ID, the same order the grant and total selects use, so results
        ' of the three queries line up row by row by certification ID.
        Try
            Dim sb As New StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_SHINSEIINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")

            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The parameter is compared as quoted text, the same form createSQL_InsertShinseiInfo
            ' writes. That insert takes its value from g_iSchoolSerialNo, not from this parameter,
            ' so the two must agree for new rows to be found.
            sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            ' '08' is the value createSQL_InsertShinseiInfo writes to APPLY_KUBUN. Application
            ' rows stored under any other kubun value are not returned.
            sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")                       '処理区分(追加処理)
            sb.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")                          '削除フラグ
            sb.AppendLine("  ) ")

            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            createSQL_SelectShinseiInfoBySchoolSerialNo = sb.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 指定された認定IDの最大シリアルNoを持つメインデータ取得するSQLを作成
    ''' </summary>
    ''' <param name="strCerId">認定ID</param>
    ''' <returns>SQL(メインデータ 最大シリアルNo)</returns>
    ''' <remarks></remarks>
    Private Function createSQL_ShinseiInfoMaxGet(ByVal strCerId As String) As String

        ' Yields one row with one column, SERIAL_NUMBER. MAX over no rows is NULL, and IFNULL
        ' turns it into 0. Example: a certification ID with no live rows gives 0, and one with
        ' live serials 1 and 3 gives 3.
        Try

            Dim sb As New StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")                    'シリアルNo
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO")

            ' When strCerId does not pass clsCommon.CheckSetValue, no WHERE clause is added. The
            ' maximum then spans every row of the table, including rows flagged as deleted.
            If clsCommon.CheckSetValue(strCerId) Then
                sb.AppendLine("WHERE  ")
                sb.AppendLine("( ")
                sb.AppendLine("       (T_SHINSEIINFO.CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
                sb.AppendLine("   AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
                sb.AppendLine(") ")
            End If

            'SQL設定
            createSQL_ShinseiInfoMaxGet = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報のInsert文作成処理
    ''' </summary>
    ''' <param name="drRow">値を取得するデータテーブルのRow</param>
    ''' <param name="iSerialNo">シリアルNo</param>
    ''' <returns>Insert文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As integer) As String

        ' Only CERTIFICATION_ID and BIKOU come from drRow. The serial comes from the caller, and
        ' every other column comes from shared state, the form, or fixed values.
        Try

            Dim sb As New StringBuilder()

            sb.AppendLine("INSERT INTO T_SHINSEIINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , APPLY_DAY ")
            sb.AppendLine(" , APPLY_KUBUN ")
            sb.AppendLine(" , START_YM ")
            sb.AppendLine(" , STATUS ")
            sb.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")

            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ")     '認定ID
            ' The serial is concatenated unquoted, so it is stored and later compared as a number
            ' by createSQL_DeleteShinseiInfo.
            sb.AppendLine(" , " & iSerialNo)                                             'シリアルNo
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                          '作成日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                         '作成者ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                          '更新日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                         '更新者ID
            sb.AppendLine(" ,0 ")                                                        '削除フラグ
            ' CDate parses the picker's text, Format normalises it to yyyy/MM/dd, and
            ' funcCnvDateToDBDate turns it into the literal. Text that CDate cannot parse raises
            ' an exception that leaves through the Catch, so no SQL is returned.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))       '申請日付
            sb.AppendLine(" , '08' ")                                                    '申請区分(08:追加処理)
            ' The start month is derived from the processing year through funcStartDay. Only year
            ' and month (yyyy/MM) are kept before the same DB-date conversion.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))            '開始年月
            sb.AppendLine(" , '1' ")                                                     'ステータス(1:確定)
            ' Stored as quoted text taken from g_iSchoolSerialNo. This is the value the select
            ' builders match against T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER.
            sb.AppendLine(" , '" & g_iSchoolSerialNo.ToString() & "' ")                  '学校シリアルNo
            ' ToString turns a DBNull remark into an empty string before RpKg, so a null BIKOU is
            ' inserted as ''.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString) & "' ")     '備考
            sb.AppendLine(" ) ")

            'SQL返す
            createSQL_InsertShinseiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' メインデータのDelete文作成
    ''' </summary>
    ''' <param name="strCerId">認定ID</param>
    ''' <param name="iSerialNo">シリアルNo</param>
    ''' <returns>Delete文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String

        ' Physically removes the single application row for one certification ID and serial,
        ' regardless of DELETE_FLG. The serial is compared unquoted, as
        ' createSQL_InsertShinseiInfo writes it.
        Try

            Dim sb As New StringBuilder()

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_SHINSEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")
            sb.AppendLine("  ) ")

            'Delete文返す
            createSQL_DeleteShinseiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "T_KOJINKOUFUINFO メインデータ処理(以下)"
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' T_KOJINKOUFUINFO メインデータ処理(以下)
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■

    ''' <summary>
    ''' 個人交付金情報を取得するSELECT文作成(T_SHINSEIINFOと結合し、対象学校のみのレコードを抽出する)
    ''' </summary>
    ''' <param name="iSchoolSerialNo">取得したい学校シリアルNo</param>
    ''' <returns>取得するSQL文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String

        ' A grant row is returned only if an application row exists with the same certification ID
        ' and a SERIAL_NUMBER equal to the grant's APPLY_TIMES, and that application row carries
        ' the given school serial.
        Try

            Dim sb As New StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")

            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            ' Example: grant row (A, APPLY_TIMES 2) with application rows (A, 1, school serial 5)
            ' and (A, 2, school serial 7). The grant row is returned for school serial 7 and not
            ' for 5.
            sb.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")

            ' The shared year, school type, school code and course further limit the rows to the
            ' current school. Only the grant row's DELETE_FLG is tested; the joined application
            ' row is matched by school serial alone.
            sb.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")

            sb.AppendLine("  ) ")

            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            createSQL_SelectKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人別交付情報Insert文作成処理
    ''' </summary>
    ''' <param name="dtRow">メインデータ行</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>個人別交付情報Insert文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Copies one grant row into a new row. Certification ID, year, school fields, document
        ' numbers and all amounts are kept; only APPLY_TIMES is replaced by iApplyTimes, and the
        ' audit columns and delete flag are reset. The column list and the value list are built by
        ' two loops in the same BASE, ADDA, ADDB, ADDC order, and these must stay in step or
        ' amounts land in the wrong columns.
        Try
            Dim i As Integer

            Dim sb As New StringBuilder()

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KOJINKOUFUINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , APPLY_BUNSYO_NO ")
            sb.AppendLine(" , DECIDE_BUNSYO_NO ")
            sb.AppendLine(" , APPLY_KINGAKU ")
            ' Twelve months of four columns each gives 48 columns, in the order BASE_1, ADDA_1,
            ' ADDB_1, ADDC_1, BASE_2 and so on up to ADDC_12.
            For i = 1 To 12
                sb.AppendLine(" , BASE_" & i.ToString)
                sb.AppendLine(" , ADDA_" & i.ToString)
                sb.AppendLine(" , ADDB_" & i.ToString)
                sb.AppendLine(" , ADDC_" & i.ToString)
            Next
            sb.AppendLine(" , DECIDE_BASE_SUM ")
            sb.AppendLine(" , DECIDE_ADDA_SUM ")
            sb.AppendLine(" , DECIDE_ADDB_SUM ")
            sb.AppendLine(" , DECIDE_ADDC_SUM ")
            sb.AppendLine(" , DECIDE_SUM ")
            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")                                    '認定ID
            ' TARGET_YEAR is copied from the source row, while createSQL_DeleteKojinKoufuInfo
            ' filters by clsDefine._intShoriNendo. A copied row is matched by that delete only
            ' when the source row's year equals the processing year.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")                                        '対象年度
            sb.AppendLine(" , " & iApplyTimes)                                                                  '申請回数
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                 '作成日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                '作成者ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                                 '更新日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                                '更新者ID
            sb.AppendLine(" , '0' ")                                                                            '削除フラグ
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_SYU").ToString) & "' ")                                         '学校種別
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_ID").ToString) & "' ")                                          '学校ID
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("COURSE").ToString) & "' ")                                             'コース
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")                  '申請時文書No
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")                 '決定時文書No
            ' APPLY_KINGAKU goes in as quoted text through RpKg. The monthly and total amounts
            ' below are built by funcCnvToDBData and are not quoted here.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ")                                      '申請金額
            For i = 1 To 12
                ' The raw field object, without ToString, is handed to funcCnvToDBData. How a
                ' DBNull amount is written is therefore decided by that helper.
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("BASE_" & i.ToString)))                   '基本額(休職者の日数を減じたもの)
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & i.ToString)))                   '加算分(ア)
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & i.ToString)))                   '加算分(イ)
                sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & i.ToString)))                   '加算分(ウ)
            Next
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))                          '決定時基本額合計
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))                          '決定時加算分(ア)合計
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))                          '決定時加算分(イ)合計
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))                          '決定時加算分(ウ)合計
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))                               '決定額

            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")              '備考

            sb.AppendLine(" ) ")

            createSQL_InsertKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人別交付金情報のレコード物理削除SQL文作成
    ''' </summary>
    ''' <param name="strCerId">認定ID</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>個人別交付金情報のレコード物理削除SQL文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        ' A physical delete keyed on certification ID, the shared processing year and the apply
        ' count. It ignores DELETE_FLG and every school column.
        Try

            Dim sb As New StringBuilder()

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")
            createSQL_DeleteKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "T_KOJINKOUFUGOKEIINFO 合計データ処理(以下)"
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■
    ' T_KOJINKOUFUGOKEIINFO 合計データ処理(以下)
    '■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■■

    ''' <summary>
    ''' 個人別交付情報合計データを取得するSELECT文作成(T_SHINSEIINFOと結合し、対象学校のみのレコードを抽出する)
    ''' </summary>
    ''' <param name="iSchoolSerialNo">取得したい学校シリアルNo</param>
    ''' <returns>取得する文字列</returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String

        ' Uses the same join as createSQL_SelectKojinKoufuInfo, so a total row appears only when
        ' an application row with SERIAL_NUMBER = APPLY_TIMES carries the given school serial. No
        ' school type, code or course filter is applied; the school is chosen only through that
        ' join and the year.
        Try

            Dim sb As New StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")

            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            ' Pairs each total with the application row of the same submission, as the grant-row
            ' select does.
            sb.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sb.AppendLine("  ) ")

            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            createSQL_SelectKojinKoufuGokeiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人別交付合計Insert文作成処理
    ''' </summary>
    ''' <param name="dtRow">交付金情報行</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>個人別交付情報Insert文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Copies a totals row into a new row with a new APPLY_TIMES, keeping its year and amounts.
        ' The twelve monthly SUM columns are listed one by one rather than in a loop.
        Try
            Dim sb As New StringBuilder()

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SUM_1 ")
            sb.AppendLine(" , SUM_2 ")
            sb.AppendLine(" , SUM_3 ")
            sb.AppendLine(" , SUM_4 ")
            sb.AppendLine(" , SUM_5 ")
            sb.AppendLine(" , SUM_6 ")
            sb.AppendLine(" , SUM_7 ")
            sb.AppendLine(" , SUM_8 ")
            sb.AppendLine(" , SUM_9 ")
            sb.AppendLine(" , SUM_10 ")
            sb.AppendLine(" , SUM_11 ")
            sb.AppendLine(" , SUM_12 ")
            sb.AppendLine(" , DECIDE_SUM ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' Year is copied from the source row, so the same year caveat as for grant rows
            ' applies to createSQL_DeleteKojinKoufuGokeiInfo.
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")                        '認定ID
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")                            '対象年度
            sb.AppendLine(" , " & iApplyTimes)                                                      '申請回数
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                     '作成日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                    '作成者ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")                                     '更新日付
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")                                    '更新者ID
            sb.AppendLine(" , '0' ")                                                                '削除フラグ
            ' The values pair with the column list by position only. SUM_1 to SUM_12 here must
            ' stay in the same order as in the column list above.
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))                   '決定額
            sb.AppendLine(" ) ")

            createSQL_InsertKojinKoufuGokeiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人別交付情報のレコード物理削除SQL文作成
    ''' </summary>
    ''' <param name="strCerId">認定ID</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>個人別交付情報のレコード物理削除SQL文</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        ' Uses the same three keys as createSQL_DeleteKojinKoufuInfo. Building both with the same
        ' certification ID and iApplyTimes removes a grant row together with its totals row for
        ' the processing year.
        Try

            Dim sb As New StringBuilder()

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")

            createSQL_DeleteKojinKoufuGokeiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#End Region

End Class
