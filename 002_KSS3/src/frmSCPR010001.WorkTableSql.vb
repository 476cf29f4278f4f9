' Builds SQL text for the school form: INSERT statements for the W_ work tables, plus SELECT
' statements that read work and ledger rows back. Each method returns a string and does not run
' it. School kind, code, course, prefecture code, processing year and user ID come from shared
' clsDefine fields, so these must be set before any builder is called; the inserts and the later
' selects only line up because they use the same values. The W_KOJINKOUFUINFO select joins through
' W_SHINSEIINFO, so the matching W_SHINSEIINFO rows must be written before individual rows can be
' read back. SQLite fills every timestamp when the statement runs.
Imports GrapeCity.ActiveReports

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

#Region "データ登録用"

    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (State_Manageデータ用) 
    '説明：登録用のSQL(State_Manageテーブル) を作成する
    '引数：pIntShoolSerialNo - 学校単位のシリアル番号
    '返値：作成した登録用SQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_InsertWorkStateManage(ByVal pIntShoolSerialNo As Integer) As String

        ' The column list and the VALUES list have fourteen entries each, in the same order.
        ' Adding a column means adding it at the same position in both lists.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  W_STATE_MANAGE ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , SYORI_KBN ")
            strSQL.AppendLine(" , MODIFY_TIMES ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Text values go through clsDBCommon.RpKg and are wrapped in single quotes, while
            ' numeric values such as the serial number are appended bare.
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")                  'TDFK_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                 'SCHOOL_SYU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                'SCHOOL_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")              'COURSE
            ' The processing year is an integer but is written as quoted text, so 3 becomes '3'.
            ' The selects in this file compare TARGET_YEAR against the same quoted form.
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo.ToString & "' ")                         'TARGET_YEAR
            ' Concatenating an integer always yields plain digits, so no quoting is applied; a
            ' value of 7 gives the fragment " ,  7".
            strSQL.AppendLine(" ,  " & pIntShoolSerialNo)                                                'SERIAL_NUMBER
            ' SQLite evaluates datetime('now','localtime') when the statement executes, so the
            ' stored creation and update times reflect execution, not the moment this string was
            ' built.
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'UPDATE_USER_ID
            ' New rows start with DELETE_FLG 0, MODIFY_TIMES 1 and the fixed codes '10' and '1'.
            ' None of these depend on the argument.
            strSQL.AppendLine(" , 0 ")                                                                   'DELETE_FLG
            strSQL.AppendLine(" , '10' ")                                                                'SYORI_KBN
            strSQL.AppendLine(" , 1 ")                                                                   'MODIFY_TIMES
            strSQL.AppendLine(" , '1' ")                                                                 'STATUS
            strSQL.AppendLine(" ) ")
            Return strSQL.ToString

        Catch ex As Exception
            ' The catch only rethrows, so a caller gets the exception and no partial SQL string.
            Throw ex
        End Try

    End Function
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_SHINSEIINFOデータ用) 
    '説明：登録用のSQL(W_SHINSEIINFOテーブル) を作成する
    '引数：pStrCertificationId - 認定番号
    '      pIntSerialNo        - シリアル番号
    '      pIntShoolSerialNo   - 学校単位のシリアル番号
    '返値：作成した登録用SQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_InsertWorkShinseiInfo(ByVal pStrCertificationId As String, ByVal pIntSerialNo As Integer, ByVal pIntShoolSerialNo As Integer) As String

        ' CreateSQL_SelectWorkKojinKoufuInfo joins on CERTIFICATION_ID and SERIAL_NUMBER and
        ' filters on SCHOOL_SERIAL_NUMBER. The three arguments here therefore decide which
        ' individual rows that select can return.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("INSERT INTO W_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")                                 'CERTIFICATION_ID
            strSQL.AppendLine(" ,  " & pIntSerialNo)                                                                    'SERIAL_NUMBER
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                                 'CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                   'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                                 'UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                                   'UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ")                                                                                  'DELETE_FLG
            ' dtpReportDay.Text is parsed with CDate and reformatted as yyyy/MM/dd before
            ' conversion. Text that CDate cannot parse raises InvalidCastException, which the
            ' catch rethrows. The converted value is appended without surrounding quotes.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpReportDay.Text), "yyyy/MM/dd")))  'APPLY_DAY 
            strSQL.AppendLine(" , '10' ")                                                                               'APPLY_KUBUN
            ' Only the year and month of the day returned by clsCommon.funcStartDay for the
            ' processing year reach funcCnvDateToDBDate; the day part is dropped by the yyyy/MM
            ' format.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))   'START_YM
            strSQL.AppendLine(" , '1' ")                                                                                'STATUS
            ' The integer school serial number goes through RpKg and is quoted, so it is written
            ' as text, for example 12 becomes '12'. CreateSQL_SelectWorkKojinKoufuInfo compares
            ' against the same quoted form.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(pIntShoolSerialNo) & "' ")                                      'SCHOOL_SERIAL_NUMBER
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_KAKUTEIRECORDデータ用) 
    '説明：登録用のSQL(W_KAKUTEIRECORDテーブル) を作成する
    '引数：pIntSeq             - SEQ
    '      pStrCertificationId - 認定番号
    '      pIntSerialNo        - シリアル番号
    '返値：作成した登録用SQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_InsertWorkKakuteiRecord(ByVal pIntSeq As Integer, ByVal pStrCertificationId As String, ByVal pIntSerialNo As Integer) As String

        ' Builds one W_KAKUTEIRECORD row for a certification under the current school, course and
        ' year. No SEQ is generated here; the caller's value is written as given.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine(" W_KAKUTEIRECORD ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   SEQ ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , DECIDE_KUBUN ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , DECIDE_FLAG ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' The first five values carry no labels. They are SEQ, then creation time and user,
            ' then update time and user, matching the column order above.
            strSQL.AppendLine("  " & pIntSeq)
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" , 0")                                                                           'DELETE_FLG
            ' DECIDE_KUBUN and APPLY_KUBUN are fixed at '10', APPLY_TIMES at 0 and DECIDE_FLAG at
            ' '0' as text, whatever the arguments are.
            strSQL.AppendLine(" , '10' ")                                                                       'DECIDE_KUBUN
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                        'SCHOOL_SYU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                       'SCHOOL_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")                     'COURSE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")                            'CERTIFICATION_ID
            strSQL.AppendLine(" , " & pIntSerialNo)                                                             'SERIAL_NUMBER
            strSQL.AppendLine(" , '10' ")                                                                       'APPLY_KUBUN
            ' The year is quoted here just as in the other inserts, so the TARGET_YEAR comparisons
            ' in this file treat every table the same way.
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")                                         'TARGET_YEAR
            strSQL.AppendLine(" , 0")                                                                           'APPLY_TIMES
            strSQL.AppendLine(" , '0' ")                                                                        'DECIDE_FLAG
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_KOJINKOUFUINFOデータ用) 
    '説明：登録用のSQL(W_KOJINKOUFUINFOテーブル) を作成する
    '引数：dtRow       - 登録するデータ行
    '      iApplyTimes - 申請回数
    '返値：作成した登録用SQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_InsertWorkKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Copies one DataRow into W_KOJINKOUFUINFO. The row's audit fields are replaced with the
        ' current time and user, and its apply count with iApplyTimes. Every column named below
        ' must exist in dtRow's table, because indexing a missing column throws ArgumentException.
        ' A Nothing row raises NullReferenceException. The catch rethrows both.
        Try
            Dim strSQL As New System.Text.StringBuilder

            Dim iCntColNum As Integer

            strSQL.AppendLine("")
            strSQL.AppendLine("INSERT INTO W_KOJINKOUFUINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            strSQL.AppendLine(" , DECIDE_BUNSYO_NO ")
            strSQL.AppendLine(" , APPLY_KINGAKU ")

            ' Appends 48 monthly column names for n = 1 to 12, in the order BASE_n, ADDA_n,
            ' ADDB_n, ADDC_n, which gives BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and so on. The
            ' value loop below must keep exactly this order, or amounts land in the wrong columns.
            For iCntColNum = 1 To 12
                strSQL.AppendLine(" , BASE_" & iCntColNum.ToString)
                strSQL.AppendLine(" , ADDA_" & iCntColNum.ToString)
                strSQL.AppendLine(" , ADDB_" & iCntColNum.ToString)
                strSQL.AppendLine(" , ADDC_" & iCntColNum.ToString)
            Next

            ' The five totals and the remark close the list, giving 14 + 48 + 6 = 68 columns. The
            ' VALUES list below also has 68 entries.
            strSQL.AppendLine(" , DECIDE_BASE_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDA_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDB_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDC_SUM ")
            strSQL.AppendLine(" , DECIDE_SUM ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")

            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Text fields are read with ToString, so a DBNull field reaches RpKg as an empty
            ' string rather than as NULL.
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            ' APPLY_TIMES comes from iApplyTimes, not from dtRow.
            ' CreateSQL_SelectWorkKojinKoufuInfo joins this column to W_SHINSEIINFO.SERIAL_NUMBER,
            ' so the row is found again only through a W_SHINSEIINFO row with that serial number
            ' and the same certification ID.
            strSQL.AppendLine(" , " & iApplyTimes)
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            ' DELETE_FLG is copied from dtRow as quoted text rather than fixed at 0. The
            ' work-table select keeps only rows whose flag equals 0, so a copied row with another
            ' flag is written but not read back.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DELETE_FLG").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_SYU").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_ID").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("COURSE").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ")

            ' Uses the same 48 columns in the same order as the name loop. Each raw field, which
            ' may be DBNull, is passed to clsCommon.funcCnvToDBData, and the result is appended
            ' unquoted.
            For iCntColNum = 1 To 12
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & iCntColNum.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & iCntColNum.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & iCntColNum.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & iCntColNum.ToString)))
            Next

            ' The totals are converted the same way as the monthly amounts. BIKOU, the remark, is
            ' quoted text like the leading fields.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '2013/03/23 ⑭ ADD START↓↓↓
    '機能：学校票用SQL作成関数 (W_JISSEIKIINFOデータ用)
    '説明：登録用のSQL(W_JISSEIKIINFOテーブル) を作成する
    '引数：drData - 登録するデータ行
    '返値：作成した登録用SQL
    '備考：なし
    Private Function CreateSQL_InsertWorkJissekiInfo(ByVal drData As DataRow) As String
        ' Writes one W_JISSEIKIINFO row keyed by the shared prefecture, school, course and year,
        ' taking only the student count and amount from drData. CreateSQL_SelectWorkJissekiInfo
        ' filters on the same five keys, so it reads back rows written here.
        Try

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  W_JISSEIKIINFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , STUDENT_CNT ")
            strSQL.AppendLine(" , JISSEIKI_AMOUNT ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")    'TDFK_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")    'SCHOOL_SYU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")    'SCHOOL_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")    'COURSE
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")    'TARGET_YEAR
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ")    'DELETE_FLG
            ' New rows get DELETE_FLG 0 and STATUS '0', whereas W_STATE_MANAGE and W_SHINSEIINFO
            ' rows are written with STATUS '1'.
            strSQL.AppendLine(" , '0' ")    'STATUS
            ' STUDENT_CNT and JISSEIKI_AMOUNT must be columns of drData's table, or indexing
            ' throws. Their values go through funcCnvToDBData and are appended unquoted.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("STUDENT_CNT")))    'STUDENT_CNT
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("JISSEIKI_AMOUNT")))    'JISSEIKI_AMOUNT
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    '2013/03/23 ⑭ ADD END↑↑↑
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_KANENDO_SIKYU_INFOデータ用) 
    '説明：登録用のSQL(W_KANENDO_SIKYU_INFOテーブル) を作成する
    '引数：drData - 登録するデータ行
    '返値：作成した登録用SQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_InsertWorkKanendoSikyuInfo(ByVal drData As DataRow) As String

        ' Writes one W_KANENDO_SIKYU_INFO row for the current school and year. Amounts and remark
        ' come from drData, while every key and audit value comes from clsDefine or is fixed.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  W_KANENDO_SIKYU_INFO")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   TDFK_ID ")
            strSQL.AppendLine(" , SCHOOL_SYU ")
            strSQL.AppendLine(" , SCHOOL_ID ")
            strSQL.AppendLine(" , COURSE ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , APPLY_TIMES ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_KINGAKU ")
            strSQL.AppendLine(" , DECIDE_KINGAKU ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")                  'TDFK_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")                 'SCHOOL_SYU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")                'SCHOOL_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")              'COURSE
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")                                  'TARGET_YEAR
            ' APPLY_TIMES is always 0 here. CreateSQL_SelectWorkKanendoSikyuInfo filters on the
            ' apply count it is given, so only a call with 0 matches rows written by this method.
            strSQL.AppendLine(" , 0")                                                                    'APPLY_TIMES
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ")                                  'UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")                    'UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ")                                                                   'DELETE_FLG
            ' The amounts go through funcCnvToDBData unquoted, while BIKOU is read with ToString
            ' and quoted. A DBNull remark therefore reaches RpKg as an empty string.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))               'APPLY_KINGAKU
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))              'DECIDE_KINGAKU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")                'BIKOU
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "管理用"

    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (T_JKSDAITYO_TEISHIデータ用) 
    '説明：取得用のSQL(T_JKSDAITYO_TEISHIテーブル) を作成する
    '引数：なし
    '返値：作成したSQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_TeishiInfo() As String

        ' Returns the T_JKSDAITYO_TEISHI rows for every certification registered to the current
        ' school kind, code and course, ordered by certification ID. Prefecture and year are not
        ' part of the filter.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  T_JKSDAITYO_TEISHI.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  T_JKSDAITYO_BASE")
            ' The LEFT JOIN keeps every base row of the school. Because only T_JKSDAITYO_TEISHI.*
            ' is selected, a base row with no matching row yields a result row whose columns are
            ' all NULL, including CERTIFICATION_ID.
            strSQL.AppendLine("    LEFT JOIN T_JKSDAITYO_TEISHI")
            strSQL.AppendLine("      ON ")
            strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  ( ")
            strSQL.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "') ")      'SCHOOL_SYU
            strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "') ")      'SCHOOL_ID
            strSQL.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "') ")      'COURSE
            strSQL.AppendLine("  ) ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_KOJINKOUFUINFOデータ用) 
    '説明：取得用のSQL(W_KOJINKOUFUINFOテーブル) を作成する
    '引数：iSchoolSerialNo : 学校単位のシリアル番号
    '返値：作成したSQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_SelectWorkKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String

        ' Reads back the individual rows of the current school, course and year that belong to one
        ' school serial number, ordered by certification ID.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO AS W_KOJINKOUFUINFO ")
            strSQL.AppendLine("    INNER JOIN ")
            strSQL.AppendLine("      W_SHINSEIINFO ")
            strSQL.AppendLine("    ON ")
            ' Each individual row is paired with the W_SHINSEIINFO row that has the same
            ' certification ID and a SERIAL_NUMBER equal to its APPLY_TIMES. The INNER JOIN drops
            ' a row with no such partner, and a row with two matching partners appears twice.
            strSQL.AppendLine("          (W_KOJINKOUFUINFO.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("      AND (W_KOJINKOUFUINFO.APPLY_TIMES      = W_SHINSEIINFO.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("       (W_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.COURSE            = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "') ")
            ' Only rows with flag 0 are read. DELETE_FLG here is whatever
            ' CreateSQL_InsertWorkKojinKoufuInfo copied from its source row.
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' The serial number is quoted to match the text form written by
            ' CreateSQL_InsertWorkShinseiInfo, so 3 produces SCHOOL_SERIAL_NUMBER = '3'.
            strSQL.AppendLine("   AND (W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO.CERTIFICATION_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '2013/03/23 ⑭ ADD START↓↓↓
    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_JISSEIKIINFOデータ用) 
    '説明：管理用の取得SQL(W_JISSEIKIINFOテーブル) を作成する
    '引数：なし
    '返値：作成したSQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_SelectWorkJissekiInfo() As String

        ' Reads the W_JISSEIKIINFO rows for the shared prefecture, school, course and year. There
        ' is no ORDER BY and no DELETE_FLG or STATUS condition, so several rows come back in
        ' whatever order SQLite returns.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  W_JISSEIKIINFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  W_JISSEIKIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("     W_JISSEIKIINFO.TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "'")        'TDFK_ID
            strSQL.AppendLine(" AND W_JISSEIKIINFO.SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")          'SCHOOL_SYU
            strSQL.AppendLine(" AND W_JISSEIKIINFO.SCHOOL_ID   = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")          'SCHOOL_ID
            strSQL.AppendLine(" AND W_JISSEIKIINFO.COURSE      = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")        'COURSE
            ' The year is quoted exactly as in CreateSQL_InsertWorkJissekiInfo, so the comparison
            ' matches the rows that method writes.
            strSQL.AppendLine(" AND W_JISSEIKIINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")                            'TARGET_YEAR

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    '2013/03/23 ⑭ ADD END↑↑↑

#End Region


    '------------------------------------------------------
    '機能：学校票用SQL作成関数 (W_KANENDO_SIKYU_INFOデータ用) 
    '説明：整理用学校算定用の取得SQL(W_KANENDO_SIKYU_INFOテーブル) を作成する
    '引数：iApplyTimes - 申請回数
    '返値：作成したSQL
    '備考：なし
    '------------------------------------------------------
    Private Function CreateSQL_SelectWorkKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String

        ' Selects W_KANENDO_SIKYU_INFO rows for the current prefecture, school, course and year
        ' with the given apply count, without ordering.
        Try
            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  W_KANENDO_SIKYU_INFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  W_KANENDO_SIKYU_INFO AS W_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("       (W_KANENDO_SIKYU_INFO.TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "') ")
            strSQL.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            strSQL.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_ID   = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            strSQL.AppendLine("   AND (W_KANENDO_SIKYU_INFO.COURSE      = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            strSQL.AppendLine("   AND (W_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            ' The apply count is appended bare as a number, unlike the quoted TARGET_YEAR above;
            ' an iApplyTimes of 0 produces APPLY_TIMES = 0.
            strSQL.AppendLine("   AND (W_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            strSQL.AppendLine(") ")
            Return strSQL.ToString

        Catch ex As Exception
            ' As in every builder here, the catch only rethrows, so the caller receives the
            ' exception instead of a string.
            Throw ex
        End Try
    End Function

End Class
