' Builds the SQL text this form uses to delete, insert and read rows in the W_ work tables
' (W_KANENDO_SIKYU_INFO, W_STATE_MANAGE, W_SHINSEIINFO, W_KAKUTEIRECORD, W_KOJINKOUFUINFO,
' W_KOUFUINFO) and returns it as a string for the caller to run. Key columns come from form fields
' shared by all the builders: _strTDFKCode, _strSchoolShu, _strSchoolCode, _strSchoolCource,
' _intShoriNendo and _strUserID, plus the controls dtpApplyDay and txtCBunSyoNo, so these must
' hold the current selection before any builder is called. String values are passed through RpKg
' and wrapped in single quotes. Amounts go through funcCnvToDBData and dates through
' funcCnvDateToDBDate, and both results are appended unquoted. Audit timestamps use SQLite's
' datetime('now', 'localtime'). The select builders read back rows by the same key columns that
' the insert builders write.
Option Explicit On

Imports KSS3.clsCommon
Imports KSS3.clsDefine
Imports KSS3.clsDBCommon
Imports System.Text

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region " SQL文 実処理 "

    ''' <summary>
    ''' 【W_KANENDO_SIKYU_INFOテーブル】削除用SQL文を生成します
    ''' </summary>
    ''' <param name="pIntApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteWorkKanendoSikyuInfo(ByVal pIntApplyTimes As Integer) As String
        ' Deletes the W_KANENDO_SIKYU_INFO rows for the current prefecture, school kind, school,
        ' course, processing year and given apply count. There is no DELETE_FLG condition, so
        ' logically deleted rows are removed as well. createSQL_InsertWorkKanendoSikyuInfo writes
        ' the same six key columns, so running this first with the same pIntApplyTimes clears the
        ' slot the insert fills.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder

            ' SQL文編集
            wStrbSQLBuf.AppendLine("DELETE FROM ")
            wStrbSQLBuf.AppendLine("  W_KANENDO_SIKYU_INFO ")
            wStrbSQLBuf.AppendLine("WHERE ")
            ' Each condition line ends with a space and AppendLine adds a newline, so the
            ' concatenated fragments stay separate SQL tokens.
            wStrbSQLBuf.AppendLine("     TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            wStrbSQLBuf.AppendLine("     AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            wStrbSQLBuf.AppendLine("     AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            wStrbSQLBuf.AppendLine("     AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            ' TARGET_YEAR is compared as text: the integer _intShoriNendo is turned into its
            ' decimal digits and quoted. The inserts below store it the same quoted way, so the
            ' match works on the same text form.
            wStrbSQLBuf.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            ' APPLY_TIMES is numeric and goes in unquoted. Because pIntApplyTimes is an Integer,
            ' only digits and an optional minus sign can appear here.
            wStrbSQLBuf.AppendLine("     AND APPLY_TIMES = " & pIntApplyTimes)

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            ' The handler only rethrows, so a failure goes to the caller and no SQL text is
            ' returned.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_STATE_MANAGEテーブル】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="pIntShoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertWorkStateMng(ByVal pIntShoolSerialNo As Integer) As String
        ' Inserts one W_STATE_MANAGE row for the current school scope and year, with
        ' pIntShoolSerialNo as SERIAL_NUMBER. The other non-key columns are fixed: DELETE_FLG 0,
        ' SYORI_KBN '09', MODIFY_TIMES 1 and STATUS '1'.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder

            ' SQL文編集
            wStrbSQLBuf.AppendLine("INSERT INTO ")
            wStrbSQLBuf.AppendLine("  W_STATE_MANAGE ")
            ' There are 14 columns in this list and 14 values below, matched by position. Adding
            ' or moving a column means changing both lists in the same order.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   TDFK_ID ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SYU ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_ID ")
            wStrbSQLBuf.AppendLine(" , COURSE ")
            wStrbSQLBuf.AppendLine(" , TARGET_YEAR ")
            wStrbSQLBuf.AppendLine(" , SERIAL_NUMBER ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            wStrbSQLBuf.AppendLine(" , SYORI_KBN ")
            wStrbSQLBuf.AppendLine(" , MODIFY_TIMES ")
            wStrbSQLBuf.AppendLine(" , STATUS ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            wStrbSQLBuf.AppendLine("   '" & RpKg(_strTDFKCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            ' The explicit ToString gives the same text as the implicit conversion the other
            ' builders use, so TARGET_YEAR is stored in the form the selects compare against.
            wStrbSQLBuf.AppendLine(" , '" & _intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is numeric and unquoted, unlike the key text columns above it.
            wStrbSQLBuf.AppendLine(" ,  " & pIntShoolSerialNo)
            ' The database evaluates the timestamp when the statement runs, so CREATE_DATE and
            ' UPDATE_DATE get that moment in local time and not the client's clock value.
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" , 0 ")
            wStrbSQLBuf.AppendLine(" , '09' ")
            wStrbSQLBuf.AppendLine(" , 1 ")
            wStrbSQLBuf.AppendLine(" , '1' ")
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_SHINSEIINFO】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="pStrCertificationId"></param>
    ''' <param name="pIntSerialNo"></param>
    ''' <param name="pIntShoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkShinseiInfo(ByVal pStrCertificationId As String, _
                                                     ByVal pIntSerialNo As Integer, _
                                                     ByVal pIntShoolSerialNo As Integer) As String
        ' Inserts one W_SHINSEIINFO row keyed by certification id and pIntSerialNo, linked to the
        ' school through SCHOOL_SERIAL_NUMBER. createSQL_SelectWorkKojinKoufuInfo later joins on
        ' that SERIAL_NUMBER and filters on that SCHOOL_SERIAL_NUMBER. APPLY_KUBUN is fixed at
        ' '09' and STATUS at '1'.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder

            ' SQL文編集
            wStrbSQLBuf.AppendLine("INSERT INTO W_SHINSEIINFO ")
            ' There are 12 columns here and 12 values below, matched by position.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   CERTIFICATION_ID ")
            wStrbSQLBuf.AppendLine(" , SERIAL_NUMBER ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            wStrbSQLBuf.AppendLine(" , APPLY_KUBUN ")
            wStrbSQLBuf.AppendLine(" , START_YM ")
            wStrbSQLBuf.AppendLine(" , STATUS ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            wStrbSQLBuf.AppendLine(" , APPLY_DAY ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            wStrbSQLBuf.AppendLine("   '" & RpKg(pStrCertificationId) & "' ")
            wStrbSQLBuf.AppendLine(" ,  " & pIntSerialNo)
            wStrbSQLBuf.AppendLine(" , 0 ")
            wStrbSQLBuf.AppendLine(" , '09' ")
            ' START_YM comes from the start day of the processing year, cut to year and month with
            ' the yyyy/MM format before conversion. The converted text is appended without quotes,
            ' so funcCnvDateToDBDate's output must already be a complete SQL literal.
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvDateToDBDate(Format(funcStartDay(_intShoriNendo), "yyyy/MM")))
            wStrbSQLBuf.AppendLine(" , '1' ")
            ' The integer pIntShoolSerialNo is passed to RpKg, relying on implicit conversion, and
            ' is stored quoted. createSQL_SelectWorkKojinKoufuInfo compares SCHOOL_SERIAL_NUMBER
            ' against the same quoted text.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(pIntShoolSerialNo) & "' ")
            ' CDate parses the date picker's displayed text using the current culture. If the text
            ' cannot be parsed it throws, and that exception reaches the caller through the
            ' rethrow.
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KAKUTEIRECORD】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="pIntSeq"></param>
    ''' <param name="pStrCertificationId"></param>
    ''' <param name="pIntSerialNo"></param>
    ''' <param name="pIntApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkKakuteiRecord(ByVal pIntSeq As Integer, _
                                                       ByVal pStrCertificationId As String, _
                                                       ByVal pIntSerialNo As Integer, _
                                                       ByVal pIntApplyTimes As Integer) As String
        ' Inserts one W_KAKUTEIRECORD row. SEQ is supplied by the caller, and the row is scoped by
        ' school kind, school and course but, unlike the other tables, has no TDFK_ID column.
        ' DECIDE_KUBUN and APPLY_KUBUN are both '09', and DECIDE_FLAG starts as '0'.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder

            ' SQL文編集
            wStrbSQLBuf.AppendLine("INSERT INTO W_KAKUTEIRECORD ")
            ' There are 16 columns here and 16 values below, matched by position.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   SEQ ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            wStrbSQLBuf.AppendLine(" , DECIDE_KUBUN ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SYU ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_ID ")
            wStrbSQLBuf.AppendLine(" , COURSE ")
            wStrbSQLBuf.AppendLine(" , CERTIFICATION_ID ")
            wStrbSQLBuf.AppendLine(" , SERIAL_NUMBER ")
            wStrbSQLBuf.AppendLine(" , APPLY_KUBUN ")
            wStrbSQLBuf.AppendLine(" , TARGET_YEAR ")
            wStrbSQLBuf.AppendLine(" , APPLY_TIMES ")
            wStrbSQLBuf.AppendLine(" , DECIDE_FLAG ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            ' SEQ is unquoted and has no trailing space. The newline from AppendLine separates it
            ' from the next comma.
            wStrbSQLBuf.AppendLine("  " & pIntSeq)
            wStrbSQLBuf.AppendLine(" ,  datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,  datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" ,  '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" , 0")
            wStrbSQLBuf.AppendLine(" , '09' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(pStrCertificationId) & "' ")
            ' SERIAL_NUMBER receives pIntSerialNo as a number. APPLY_TIMES further down receives
            ' pIntApplyTimes, so the two stay distinct even when a caller passes equal values.
            wStrbSQLBuf.AppendLine(" , " & pIntSerialNo)
            wStrbSQLBuf.AppendLine(" , '09' ")
            wStrbSQLBuf.AppendLine(" , '" & _intShoriNendo & "' ")
            wStrbSQLBuf.AppendLine(" , " & pIntApplyTimes)
            wStrbSQLBuf.AppendLine(" , '0' ")
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KOJINKOUFUINFO】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <param name="pIntSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertWorkKojinKoufuInfo(ByVal dtRow As DataRow, ByVal pIntSerialNo As Integer) As String
        ' Copies one source DataRow into W_KOJINKOUFUINFO, replacing APPLY_TIMES with pIntSerialNo
        ' and the create/update time and user with the current ones. dtRow must contain every
        ' column read here. A missing name makes the DataRow indexer throw, and that exception
        ' reaches the caller.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder
            Dim intloop As Integer

            ' SQL文編集
            wStrbSQLBuf.AppendLine("")
            wStrbSQLBuf.AppendLine("INSERT INTO W_KOJINKOUFUINFO ")
            ' There are 68 columns in total: 14 fixed ones, 48 monthly ones from the loop, 5 sums
            ' and BIKOU. The VALUES part is built in the same order.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   CERTIFICATION_ID ")
            wStrbSQLBuf.AppendLine(" , TARGET_YEAR ")
            wStrbSQLBuf.AppendLine(" , APPLY_TIMES ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SYU ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_ID ")
            wStrbSQLBuf.AppendLine(" , COURSE ")
            wStrbSQLBuf.AppendLine(" , APPLY_BUNSYO_NO ")
            wStrbSQLBuf.AppendLine(" , DECIDE_BUNSYO_NO ")
            wStrbSQLBuf.AppendLine(" , APPLY_KINGAKU ")
            ' For each month, four columns are generated in the order BASE, ADDA, ADDB, ADDC. For
            ' example, month 3 adds BASE_3, ADDA_3, ADDB_3, ADDC_3. The value loop below must keep
            ' this exact order or amounts land in the wrong columns.
            For intloop = 1 To 12
                wStrbSQLBuf.AppendLine(" , BASE_" & intloop.ToString)
                wStrbSQLBuf.AppendLine(" , ADDA_" & intloop.ToString)
                wStrbSQLBuf.AppendLine(" , ADDB_" & intloop.ToString)
                wStrbSQLBuf.AppendLine(" , ADDC_" & intloop.ToString)
            Next
            wStrbSQLBuf.AppendLine(" , DECIDE_BASE_SUM ")
            wStrbSQLBuf.AppendLine(" , DECIDE_ADDA_SUM ")
            wStrbSQLBuf.AppendLine(" , DECIDE_ADDB_SUM ")
            wStrbSQLBuf.AppendLine(" , DECIDE_ADDC_SUM ")
            wStrbSQLBuf.AppendLine(" , DECIDE_SUM ")
            wStrbSQLBuf.AppendLine(" , BIKOU ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            ' ToString on a DBNull cell yields an empty string, so null text fields are written as
            ' '' and not as NULL.
            wStrbSQLBuf.AppendLine("   '" & RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            ' APPLY_TIMES takes pIntSerialNo as quoted text. createSQL_SelectWorkKojinKoufuInfo
            ' joins it to W_SHINSEIINFO.SERIAL_NUMBER, which CreateSQL_InsertWorkShinseiInfo fills
            ' from its own pIntSerialNo.
            wStrbSQLBuf.AppendLine(" , '" & pIntSerialNo.ToString & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            ' DELETE_FLG is copied from the source row as quoted text. The select builder keeps
            ' only rows whose flag compares equal to 0.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("DELETE_FLG").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("SCHOOL_SYU").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("SCHOOL_ID").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("COURSE").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")
            ' APPLY_KINGAKU is written as a quoted copy of the row's text, while the monthly
            ' amounts and sums go through funcCnvToDBData unquoted.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ")
            ' The loop mirrors the column loop above, so the value for month n, kind K lines up
            ' with column K_n.
            For intloop = 1 To 12
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("BASE_" & intloop.ToString)))
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDA_" & intloop.ToString)))
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDB_" & intloop.ToString)))
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDC_" & intloop.ToString)))
            Next
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_SUM")))
            ' BIKOU is free text from the row and is quoted after passing through RpKg like the
            ' other text columns.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(dtRow("BIKOU").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KOUFUINFO】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <param name="pIntApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertWorkKoufuInfo(ByVal drData As DataRow, _
                                                   ByVal pIntApplyTimes As Integer) As String
        ' Inserts one W_KOUFUINFO row for the current school scope, year and pIntApplyTimes. Only
        ' TARGET_STUDENT_CNT and APPLY_KINGAKU come from drData. The document number and apply day
        ' come from form controls, and the period comes from the processing year.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder

            ' SQL文編集
            wStrbSQLBuf.AppendLine("INSERT INTO ")
            wStrbSQLBuf.AppendLine("  W_KOUFUINFO")
            ' There are 18 columns here and 18 values below, matched by position.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   TDFK_ID ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SYU ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_ID ")
            wStrbSQLBuf.AppendLine(" , COURSE ")
            wStrbSQLBuf.AppendLine(" , TARGET_YEAR ")
            wStrbSQLBuf.AppendLine(" , APPLY_TIMES ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            wStrbSQLBuf.AppendLine(" , APPLY_BUNSYO_NO ")
            wStrbSQLBuf.AppendLine(" , STATUS ")
            wStrbSQLBuf.AppendLine(" , APPLY_DAY ")
            wStrbSQLBuf.AppendLine(" , KIKAN_START ")
            wStrbSQLBuf.AppendLine(" , KIKAN_END ")
            wStrbSQLBuf.AppendLine(" , TARGET_STUDENT_CNT ")
            wStrbSQLBuf.AppendLine(" , APPLY_KINGAKU ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            wStrbSQLBuf.AppendLine("   '" & RpKg(_strTDFKCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & _intShoriNendo & "' ")
            wStrbSQLBuf.AppendLine(" , " & pIntApplyTimes)
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" , 0 ")
            ' APPLY_BUNSYO_NO is taken from the text box as typed, after RpKg.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(txtCBunSyoNo.Text) & "' ")
            ' STATUS starts as '0' here, whereas the W_STATE_MANAGE and W_SHINSEIINFO inserts use
            ' '1'.
            wStrbSQLBuf.AppendLine(" , '0' ")
            ' Same parsing as the W_SHINSEIINFO apply day: CDate on the picker text, then
            ' yyyy/MM/dd, so both tables get the same date text for one run.
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))
            ' KIKAN_START and KIKAN_END pass the funcStartDay and funcEndDay results straight to
            ' funcCnvDateToDBDate, without the Format step used for the other dates.
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvDateToDBDate(funcStartDay(_intShoriNendo)))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvDateToDBDate(funcEndDay(_intShoriNendo)))
            ' Counts and amounts go through funcCnvToDBData and are appended unquoted, so its
            ' result must be a valid SQL literal on its own.
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("TARGET_STUDENT_CNT")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("APPLY_KINGAKU")))
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KANENDO_SIKYU_INFO】生成用SQL文を生成します
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <param name="pIntApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertWorkKanendoSikyuInfo(ByVal drData As DataRow, _
                                                          ByVal pIntApplyTimes As Integer) As String
        ' Inserts one W_KANENDO_SIKYU_INFO row with the same six key columns that
        ' createSQL_DeleteWorkKanendoSikyuInfo and createSQL_SelectWorkKanendoSikyuInfo filter on.
        ' Monthly applied and decided amounts, totals and BIKOU are copied from drData.
        Try
            ' SQL文格納変数
            Dim wStrbSQLBuf As New StringBuilder
            Dim wIntCnt As Integer

            ' SQL文編集
            wStrbSQLBuf.AppendLine("INSERT INTO ")
            wStrbSQLBuf.AppendLine("  W_KANENDO_SIKYU_INFO")
            ' There are 38 columns in total: 11 fixed ones, 24 monthly ones and 3 trailing ones.
            ' The VALUES part follows the same order.
            wStrbSQLBuf.AppendLine("(")
            wStrbSQLBuf.AppendLine("   TDFK_ID ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_SYU ")
            wStrbSQLBuf.AppendLine(" , SCHOOL_ID ")
            wStrbSQLBuf.AppendLine(" , COURSE ")
            wStrbSQLBuf.AppendLine(" , TARGET_YEAR ")
            wStrbSQLBuf.AppendLine(" , APPLY_TIMES ")
            wStrbSQLBuf.AppendLine(" , CREATE_DATE ")
            wStrbSQLBuf.AppendLine(" , CREATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , UPDATE_DATE ")
            wStrbSQLBuf.AppendLine(" , UPDATE_USER_ID ")
            wStrbSQLBuf.AppendLine(" , DELETE_FLG ")
            ' For each month, the APPLY and DECIDE columns are added as a pair. For example, month
            ' 12 adds APPLY_KANENDOGAKU_12 then DECIDE_KANENDOGAKU_12.
            For wIntCnt = 1 To 12
                wStrbSQLBuf.AppendLine(" , APPLY_KANENDOGAKU_" & wIntCnt.ToString)
                wStrbSQLBuf.AppendLine(" , DECIDE_KANENDOGAKU_" & wIntCnt.ToString)
            Next
            wStrbSQLBuf.AppendLine(" , APPLY_KINGAKU ")
            wStrbSQLBuf.AppendLine(" , DECIDE_KINGAKU ")
            wStrbSQLBuf.AppendLine(" , BIKOU ")
            wStrbSQLBuf.AppendLine(" ) ")
            wStrbSQLBuf.AppendLine("VALUES ")
            wStrbSQLBuf.AppendLine(" ( ")
            wStrbSQLBuf.AppendLine("   '" & RpKg(_strTDFKCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            wStrbSQLBuf.AppendLine(" , '" & _intShoriNendo & "' ")
            wStrbSQLBuf.AppendLine(" , " & pIntApplyTimes)
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" ,      datetime('now' , 'localtime') ")
            wStrbSQLBuf.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            wStrbSQLBuf.AppendLine(" , 0 ")
            ' This loop reads drData in the same APPLY-then-DECIDE order per month as the column
            ' loop, so the positions match.
            For wIntCnt = 1 To 12
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("APPLY_KANENDOGAKU_" & wIntCnt.ToString)))
                wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("DECIDE_KANENDOGAKU_" & wIntCnt.ToString)))
            Next
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("APPLY_KINGAKU")))
            wStrbSQLBuf.AppendLine(" ,  " & funcCnvToDBData(drData.Item("DECIDE_KINGAKU")))
            ' BIKOU is read with ToString, so a DBNull note becomes ''. The amounts above instead
            ' go through funcCnvToDBData.
            wStrbSQLBuf.AppendLine(" , '" & RpKg(drData.Item("BIKOU").ToString) & "' ")
            wStrbSQLBuf.AppendLine(" ) ")

            Return wStrbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region " SQL文生成関数(JohoSettei) "

    ''' <summary>
    ''' 【W_KOJINKOUFUINFOテーブル】情報取得用のSQL文を生成します
    ''' </summary>
    ''' <param name="iSchoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectWorkKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Reads the non-deleted W_KOJINKOUFUINFO rows for the current school kind, school, course
        ' and year that belong to applications with the given school serial number. The filter
        ' does not include TDFK_ID. Ordering by certification id gives the caller a stable row
        ' order between runs.
        Try
            ' SQL文格納変数
            Dim strbSQLBuf As New StringBuilder

            ' SQL文編集
            strbSQLBuf.AppendLine("SELECT ")
            strbSQLBuf.AppendLine("  W_KOJINKOUFUINFO.* ")
            strbSQLBuf.AppendLine("FROM ")
            strbSQLBuf.AppendLine("  W_KOJINKOUFUINFO AS W_KOJINKOUFUINFO ")
            strbSQLBuf.AppendLine("    INNER JOIN ")
            ' The INNER JOIN drops any W_KOJINKOUFUINFO row that has no W_SHINSEIINFO row with the
            ' same certification id and with SERIAL_NUMBER equal to its APPLY_TIMES.
            strbSQLBuf.AppendLine("      W_SHINSEIINFO ")
            strbSQLBuf.AppendLine("    ON ")
            strbSQLBuf.AppendLine("          (W_KOJINKOUFUINFO.CERTIFICATION_ID = W_SHINSEIINFO.CERTIFICATION_ID) ")
            strbSQLBuf.AppendLine("      AND (W_KOJINKOUFUINFO.APPLY_TIMES      = W_SHINSEIINFO.SERIAL_NUMBER) ")
            strbSQLBuf.AppendLine("WHERE ")
            strbSQLBuf.AppendLine("( ")
            ' The year is compared as quoted text, matching how the insert builders store
            ' TARGET_YEAR.
            strbSQLBuf.AppendLine("       (W_KOJINKOUFUINFO.TARGET_YEAR       = '" & _intShoriNendo & "') ")
            strbSQLBuf.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_SYU        = '" & RpKg(_strSchoolShu) & "') ")
            strbSQLBuf.AppendLine("   AND (W_KOJINKOUFUINFO.SCHOOL_ID         = '" & RpKg(_strSchoolCode) & "') ")
            strbSQLBuf.AppendLine("   AND (W_KOJINKOUFUINFO.COURSE            = '" & RpKg(_strSchoolCource) & "') ")
            strbSQLBuf.AppendLine("   AND (W_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' SCHOOL_SERIAL_NUMBER is compared with quoted text, matching the quoted value written
            ' by CreateSQL_InsertWorkShinseiInfo.
            strbSQLBuf.AppendLine("   AND (W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            strbSQLBuf.AppendLine(") ")
            strbSQLBuf.AppendLine("ORDER BY ")
            strbSQLBuf.AppendLine("  W_KOJINKOUFUINFO.CERTIFICATION_ID ")

            Return strbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KOUFUINFOテーブル】情報取得用のSQL文を生成します
    ''' </summary>
    ''' <param name="iApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectWorkKoufuInfo(ByVal iApplyTimes As Integer) As String
        ' Reads every W_KOUFUINFO row for the current prefecture, school kind, school, course,
        ' year and apply count. There is no DELETE_FLG filter, so flagged rows are returned too.
        Try
            ' SQL文格納変数
            Dim strbSQLBuf As New StringBuilder()

            ' SQL文編集
            strbSQLBuf.AppendLine("SELECT ")
            strbSQLBuf.AppendLine("  W_KOUFUINFO.* ")
            strbSQLBuf.AppendLine("FROM ")
            strbSQLBuf.AppendLine("  W_KOUFUINFO AS W_KOUFUINFO ")
            strbSQLBuf.AppendLine("WHERE ")
            strbSQLBuf.AppendLine("( ")
            strbSQLBuf.AppendLine("       (W_KOUFUINFO.TDFK_ID     = '" & RpKg(_strTDFKCode) & "') ")
            strbSQLBuf.AppendLine("   AND (W_KOUFUINFO.SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "')")
            strbSQLBuf.AppendLine("   AND (W_KOUFUINFO.SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "')")
            strbSQLBuf.AppendLine("   AND (W_KOUFUINFO.COURSE      = '" & RpKg(_strSchoolCource) & "')")
            strbSQLBuf.AppendLine("   AND (W_KOUFUINFO.TARGET_YEAR = '" & _intShoriNendo & "')")
            ' The apply count is unquoted, matching the numeric form used in
            ' createSQL_InsertWorkKoufuInfo.
            strbSQLBuf.AppendLine("   AND (W_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            strbSQLBuf.AppendLine(") ")

            Return strbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 【W_KANENDO_SIKYU_INFOテーブル】情報取得用のSQL文を生成します
    ''' </summary>
    ''' <param name="iApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectWorkKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String
        ' Reads W_KANENDO_SIKYU_INFO using exactly the conditions of
        ' createSQL_DeleteWorkKanendoSikyuInfo. For the same iApplyTimes, it returns the rows that
        ' delete would remove.
        Try
            ' SQL文格納変数
            Dim strbSQLBuf As New StringBuilder()

            ' SQL文編集
            strbSQLBuf.AppendLine("SELECT ")
            strbSQLBuf.AppendLine("  W_KANENDO_SIKYU_INFO.* ")
            strbSQLBuf.AppendLine("FROM ")
            strbSQLBuf.AppendLine("  W_KANENDO_SIKYU_INFO AS W_KANENDO_SIKYU_INFO ")
            strbSQLBuf.AppendLine("WHERE ")
            strbSQLBuf.AppendLine("( ")
            strbSQLBuf.AppendLine("       (W_KANENDO_SIKYU_INFO.TDFK_ID     = '" & RpKg(_strTDFKCode) & "') ")
            strbSQLBuf.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "')")
            strbSQLBuf.AppendLine("   AND (W_KANENDO_SIKYU_INFO.SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "')")
            strbSQLBuf.AppendLine("   AND (W_KANENDO_SIKYU_INFO.COURSE      = '" & RpKg(_strSchoolCource) & "')")
            strbSQLBuf.AppendLine("   AND (W_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & _intShoriNendo & "')")
            ' With no rows for this apply count, the query returns an empty result and not an
            ' error. How that case is handled is up to the caller.
            strbSQLBuf.AppendLine("   AND (W_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            strbSQLBuf.AppendLine(") ")

            Return strbSQLBuf.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
