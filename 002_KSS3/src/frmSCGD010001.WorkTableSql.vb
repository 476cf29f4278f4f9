' Builds SQL statements as plain strings for the new-registration work tables in SQLite. These
' tables hold application, personal payment, payment, prior-year claim, confirmed-record and
' state-management rows, and the statements clear, fill and read them back. None of these
' functions opens a connection or runs anything; each returns text for other form code to execute.
' Key values come from the shared clsDefine fields (prefecture, school type, school, course,
' processing year, user) and from the form's apply-day picker and document-number box, all read
' when a string is built, so they must be set before any builder is called. Deletes filter on the
' same key columns their matching inserts write, so a delete run first with the same arguments
' clears earlier work rows for that key.
Option Explicit On


Imports System.Text

Imports KSS3.clsCommon
Imports System.Data.SQLite


Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form


#Region "SQL文生成処理"
    '新規登録時にWORK領域を検索するSQL文生成処理
    Private Function createSQL_SelectWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String
        ' Returns every column of the application work rows tied to one school serial number. The
        ' integer is concatenated between quotes, so 5 becomes SCHOOL_SERIAL_NUMBER = '5', the
        ' same quoted form that CreateSQL_InsertWorkShinseiInfo stores in that column.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT * FROM ")
            strSQL.AppendLine("  W_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return strSQL.ToString

        Catch ex As Exception
            ' The exception is rethrown to the caller, so no statement is returned when building
            ' fails; every builder below handles errors the same way.
            Throw ex
        End Try
    End Function

    '新規登録時にWORK領域を削除するSQL文生成処理
    Private Function createSQL_DeleteWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String
        ' Removes exactly the row set that createSQL_SelectWorkShinseiInfo reads for this serial
        ' number. Nothing else is filtered, so rows of every certification ID under that school
        ' serial number are removed together.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  W_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '新規登録時に確定レコード管理のWORK領域を削除するSQL文生成処理
    Private Function createSQL_DeleteWorkKakuteiRecord() As String
        ' Clears confirmed-record work rows for the current school type, school and course in the
        ' processing year. The fixed '08' matches the APPLY_KUBUN written by
        ' CreateSQL_InsertWorkKakuteiRecord. Neither apply times nor certification ID is filtered,
        ' so all rounds and all people for that school and year are removed at once.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  W_KAKUTEIRECORD")
            strSQL.AppendLine("WHERE ")
            ' Each text value from clsDefine passes through clsDBCommon.RpKg before being wrapped
            ' in quotes. The processing year on the last condition is an integer concatenated
            ' straight into the quotes without that step.
            strSQL.AppendLine("     SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "'")
            strSQL.AppendLine(" AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "'")
            strSQL.AppendLine(" AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "'")
            strSQL.AppendLine(" AND APPLY_KUBUN = '08'")
            strSQL.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '新規登録時に個人更新情報のWORK領域を削除するSQL文生成処理
    Private Function createSQL_DeleteWorkKojinKoufuInfo(ByVal pStrCertificationId As String, _
                                                        ByVal pStrTargetYear As String, _
                                                        ByVal pIntApplyTimes As Integer) As String
        ' Targets personal payment work rows by the same three keys that
        ' createSQL_InsertWorkKojinKoufuInfo writes first: certification ID, target year and apply
        ' times. Target year arrives here as a string. Apply times is written bare, so 3 gives
        ' APPLY_TIMES = 3, while the insert stores that column quoted.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("  CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            strSQL.AppendLine("  AND TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            strSQL.AppendLine("  AND APPLY_TIMES = " & pIntApplyTimes & " ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '新規登録時に交付情報のWORK領域を削除するSQL文生成処理
    Private Function createSQL_DeleteWorkKoufuInfo(ByVal pIntApplyTimes As Integer) As String
        ' Deletes payment work rows for the current prefecture, school type, school, course and
        ' processing year in one apply round. These six conditions are the first six columns that
        ' createSQL_InsertWorkKoufuInfo fills, so running this first with the same pIntApplyTimes
        ' leaves only the newly inserted row for that key.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  W_KOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine("     AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            strSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("     AND APPLY_TIMES = " & pIntApplyTimes)

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    '新規登録時に還付請求情報のWORK領域を削除するSQL文生成処理
    Private Function createSQL_DeleteWorkKanendoSikyuInfo(ByVal pIntApplyTimes As Integer) As String
        ' Uses the same six-key shape as createSQL_DeleteWorkKoufuInfo, applied to the prior-year
        ' claim work table and paired with createSQL_InsertWorkKanendoSikyuInfo. If a key column
        ' is added, keep the two WHERE clauses and the two inserts' key columns in step.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("DELETE FROM ")
            strSQL.AppendLine("  W_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine("     AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine("     AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine("     AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            strSQL.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("     AND APPLY_TIMES = " & pIntApplyTimes)

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '新規保存時に状態管理テーブル登録用SQLを作成する
    Private Function createSQL_InsertWorkStateMng(ByVal pIntShoolSerialNo As Integer) As String
        ' Builds one state-management work row for the current school and year under the given
        ' school serial number. The column list and VALUES list are matched by position, fourteen
        ' entries each, so any column added or moved must change at the same place in both lists.
        Try
            Dim strSQL As New StringBuilder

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
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo.ToString & "' ")
            ' The school serial number is appended bare into SERIAL_NUMBER here, whereas the
            ' application work table stores the same value quoted in SCHOOL_SERIAL_NUMBER.
            strSQL.AppendLine(" ,  " & pIntShoolSerialNo)
            ' SQLite evaluates datetime('now', 'localtime') when the statement runs, so creation
            ' and update stamps come from the database engine's clock in local time, not from a
            ' value computed in this code.
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") 'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ") '// DELETE_FLG
            strSQL.AppendLine(" , '08' ") '// SYORI_KBN
            strSQL.AppendLine(" , 1 ") '// MODIFY_TIMES
            strSQL.AppendLine(" , '1' ") '// STATUS
            strSQL.AppendLine(" ) ")


            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '個人更新情報(w_Shinseiinfo)のWORK領域に保存する挿入SQL文生成処理

    Private Function CreateSQL_InsertWorkShinseiInfo(ByVal pStrCertificationId As String, _
                                                     ByVal pIntSerialNo As Integer, _
                                                     ByVal pIntShoolSerialNo As Integer) As String
        ' Inserts one application work row for a certification ID. START_YM takes
        ' clsCommon.funcStartDay for the processing year, cut to year and month only. The apply
        ' day comes from the form's date picker as year, month and day. Both go through
        ' clsCommon.funcCnvDateToDBDate and are appended without quotes, so that function's text
        ' enters the statement as is.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("INSERT INTO W_SHINSEIINFO ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , DELETE_FLG ")
            strSQL.AppendLine(" , APPLY_KUBUN ")
            strSQL.AppendLine(" , START_YM ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            ' pIntSerialNo becomes SERIAL_NUMBER. createSQL_SelectWorkKojinKoufuInfo joins
            ' personal rows on APPLY_TIMES = SERIAL_NUMBER, so this number must equal the apply
            ' times given to createSQL_InsertWorkKojinKoufuInfo for the same certification, or the
            ' check query will not return that person.
            strSQL.AppendLine(" ,  " & pIntSerialNo)
            strSQL.AppendLine(" , 0 ")
            strSQL.AppendLine(" , '08' ")
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))
            strSQL.AppendLine(" , '1' ")
            ' This school serial number is the key that createSQL_SelectWorkShinseiInfo,
            ' createSQL_DeleteWorkShinseiInfo and createSQL_SelectWorkKojinKoufuInfo filter on,
            ' and it is written quoted to match their conditions.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(pIntShoolSerialNo) & "' ")
            ' CDate parses the picker's displayed text. If that text cannot be read as a date, an
            ' InvalidCastException is raised and rethrown below, and no statement is returned.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") 'CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// UPDATE_USER_ID
            strSQL.AppendLine(" ) ")


            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 確定レコード管理WORK領域にデータを格納する挿入SQL文を返す
    ''' </summary>
    Private Function CreateSQL_InsertWorkKakuteiRecord(ByVal pIntSeq As Integer, _
                                                       ByVal pStrCertificationId As String, _
                                                       ByVal pIntSerialNo As Integer, _
                                                       ByVal pIntApplyTimes As Integer) As String

        ' SEQ is taken from the caller as is; nothing here generates or checks it. The row gets
        ' '08' in both DECIDE_KUBUN and APPLY_KUBUN, together with the current school type,
        ' school, course and processing year. Those are the values
        ' createSQL_DeleteWorkKakuteiRecord matches when clearing these rows.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("INSERT INTO W_KAKUTEIRECORD ")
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
            strSQL.AppendLine("  " & pIntSeq)
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ") '/ CREATE_DATE
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '/ CREATE_USER_ID
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ") '/ UPDATE_DATE
            strSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '/ UPDATE_USER_ID
            strSQL.AppendLine(" , 0") '/ DELETE_FLG
            strSQL.AppendLine(" , '08' ") '/ DECIDE_KUBUN 
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ") '/ SCHOOL_SYU 
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ") '/ SCHOOL_ID 
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ") '/ COURSE 
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(pStrCertificationId) & "' ") '/ CERTIFICATION_ID 
            strSQL.AppendLine(" , " & pIntSerialNo) '/ SERIAL_NUMBER 
            strSQL.AppendLine(" , '08' ") '/ APPLY_KUBUN 
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ") '/ TARGET_YEAR 
            strSQL.AppendLine(" , " & pIntApplyTimes) '/ APPLY_TIMES 
            strSQL.AppendLine(" , '0' ") '/ DECIDE_FLAG = 未確定(0)
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '個人更新情報作成用SQLを生成する
    Private Function createSQL_InsertWorkKojinKoufuInfo(ByVal dtRow As DataRow, _
                                                        ByVal pIntSerialNo As Integer) As String
        ' Copies one source row into the personal payment work table. Most values are read from
        ' dtRow by column name, so dtRow must carry every named column, including BASE_, ADDA_,
        ' ADDB_ and ADDC_ for slots 1 to 12. A missing name makes DataRow raise an
        ' ArgumentException, which is rethrown.
        Try
            Dim intCnt As Integer
            Dim strSQL As New StringBuilder

            ' The leading empty line only adds a line break before INSERT and does not change the
            ' statement.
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
            ' Column names are generated slot by slot, four per slot, giving 48 names in the order
            ' BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and so on. The VALUES loop below walks the
            ' same order, which it must, because columns and values are matched by position.
            For intCnt = 1 To 12
                strSQL.AppendLine(" , BASE_" & intCnt.ToString)
                strSQL.AppendLine(" , ADDA_" & intCnt.ToString)
                strSQL.AppendLine(" , ADDB_" & intCnt.ToString)
                strSQL.AppendLine(" , ADDC_" & intCnt.ToString)
            Next
            strSQL.AppendLine(" , DECIDE_BASE_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDA_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDB_SUM ")
            strSQL.AppendLine(" , DECIDE_ADDC_SUM ")
            strSQL.AppendLine(" , DECIDE_SUM ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' Text fields go through clsDBCommon.RpKg and are quoted. DELETE_FLG and APPLY_KINGAKU
            ' are also copied from the row as quoted text rather than bare numbers. In all, 68
            ' columns are listed and 68 values follow: 14 fixed, 48 from the loop and 6 trailing.
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            ' APPLY_TIMES comes from pIntSerialNo, not from dtRow, and is quoted, so 2 gives '2'.
            ' TARGET_YEAR just above comes from the row, not from the processing year.
            strSQL.AppendLine(" , '" & pIntSerialNo.ToString & "' ")
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// UPDATE_USER_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DELETE_FLG").ToString) & "' ") '// DELETE_FLG
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_SYU").ToString) & "' ") '// SCHOOL_SYU
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_ID").ToString) & "' ") '// SCHOOL_ID
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("COURSE").ToString) & "' ") '// COURSE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ") '// APPLY_BUNSYO_NO
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ") '// DECIDE_BUNSYO_NO
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ") '// APPLY_KINGAKU
            ' Numeric slots go through clsCommon.funcCnvToDBData and are appended without quotes.
            ' Whatever that function returns for a cell, including an empty one, becomes the
            ' literal in the statement.
            For intCnt = 1 To 12
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & intCnt.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & intCnt.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & intCnt.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & intCnt.ToString)))
            Next
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            ' A DBNull remark turns into an empty string through ToString, so it is stored as ''
            ' rather than left out.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '交付作成用SQLを生成する
    Private Function createSQL_InsertWorkKoufuInfo(ByVal drData As DataRow, _
                                                   ByVal pIntApplyTimes As Integer) As String

        ' Builds the single payment work row for one apply round. Keys come from clsDefine, the
        ' document number from the form's txtCBunSyoNo box and the apply day from dtpApplyDay.
        ' Only TARGET_STUDENT_CNT and APPLY_KINGAKU come from drData. There are eighteen columns
        ' and eighteen values, matched by position.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("INSERT INTO ")
            strSQL.AppendLine("  W_KOUFUINFO")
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
            strSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            strSQL.AppendLine(" , STATUS ")
            strSQL.AppendLine(" , APPLY_DAY ")
            strSQL.AppendLine(" , KIKAN_START ")
            strSQL.AppendLine(" , KIKAN_END ")
            strSQL.AppendLine(" , TARGET_STUDENT_CNT ")
            strSQL.AppendLine(" , APPLY_KINGAKU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine(" , " & pIntApplyTimes)
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '// CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ")  '// DELETE_FLG
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(Me.txtCBunSyoNo.Text) & "' ") '// APPLY_BUNSYO_NO
            strSQL.AppendLine(" , '0' ")    '// STATUS
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))    '// APPLY_DAY
            ' The period runs from clsCommon.funcStartDay to clsCommon.funcEndDay of the
            ' processing year. Unlike the apply day, these are passed to funcCnvDateToDBDate
            ' without a Format call, and unlike START_YM in CreateSQL_InsertWorkShinseiInfo the
            ' start is not cut to year and month.
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo))) '// KIKAN_START
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo))) '// KIKAN_END
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU"))) '// APPLY_KINGAKU
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '還付請求情報を作成するSQL

    Private Function createSQL_InsertWorkKanendoSikyuInfo(ByVal drData As DataRow, _
                                                          ByVal pIntApplyTimes As Integer) As String

        ' Builds the prior-year claim work row for one apply round. It writes the six key columns
        ' as in createSQL_InsertWorkKoufuInfo, then audit columns, then an APPLY_ and DECIDE_
        ' KANENDOGAKU pair for each slot 1 to 12, then totals and a remark: 38 columns in all.
        ' drData must carry all 24 slot columns plus APPLY_KINGAKU, DECIDE_KINGAKU and BIKOU.
        Try
            Dim intCnt As Integer
            Dim strSQL As New StringBuilder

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
            For intCnt = 1 To 12
                strSQL.AppendLine(" , APPLY_KANENDOGAKU_" & intCnt.ToString)
                strSQL.AppendLine(" , DECIDE_KANENDOGAKU_" & intCnt.ToString)
            Next
            strSQL.AppendLine(" , APPLY_KINGAKU ")
            strSQL.AppendLine(" , DECIDE_KINGAKU ")
            strSQL.AppendLine(" , BIKOU ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            strSQL.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            strSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine(" , " & pIntApplyTimes)
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// CREATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")    '// CREATE_USER_ID
            strSQL.AppendLine(" ,      datetime('now' , 'localtime') ") '// UPDATE_DATE
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ") '// UPDATE_USER_ID
            strSQL.AppendLine(" , 0 ")  '// DELETE_FLG
            ' Walks the slots in the same pair order as the column loop above, so slot n's applied
            ' amount lines up with APPLY_KANENDOGAKU_n and its decided amount with
            ' DECIDE_KANENDOGAKU_n.
            For intCnt = 1 To 12
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KANENDOGAKU_" & intCnt.ToString)))
                strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KANENDOGAKU_" & intCnt.ToString)))
            Next
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))      '// APPLY_KINGAKU
            strSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))      '// DECIDE_KINGAKU
            ' BIKOU is the only drData value treated as text: it goes through clsDBCommon.RpKg and
            ' is quoted, while the amounts above go through clsCommon.funcCnvToDBData unquoted.
            strSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")      '// BIKOU
            strSQL.AppendLine(" ) ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '個人更新情報チェック用SQLを生成する
    Private Function createSQL_SelectWorkKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Reads back the personal payment work rows that belong to one school serial number. A
        ' personal row is kept only if an application work row has the same certification ID, a
        ' SERIAL_NUMBER equal to its APPLY_TIMES, and the given school serial number. The row must
        ' also match the current school type, school, course and processing year and have
        ' DELETE_FLG 0. Only personal-table columns are returned, sorted by certification ID.
        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO.* ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO AS W_KOJINKOUFUINFO ")
            ' This is an inner join, so a personal row with no matching application row is left
            ' out rather than returned with empty application fields.
            strSQL.AppendLine("    INNER JOIN ")
            strSQL.AppendLine("      W_SHINSEIINFO ")
            strSQL.AppendLine("    ON ")
            strSQL.AppendLine("          (W_KOJINKOUFUINFO.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("      AND (W_KOJINKOUFUINFO.APPLY_TIMES      = W_SHINSEIINFO.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("       (W_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.COURSE            = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "') ")
            strSQL.AppendLine("   AND (W_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' The school serial number is compared as quoted text, matching how the application
            ' insert and delete write and filter this key.
            strSQL.AppendLine("   AND (W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("  W_KOJINKOUFUINFO.CERTIFICATION_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
