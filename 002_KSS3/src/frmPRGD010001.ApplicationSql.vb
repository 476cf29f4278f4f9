' Builds SQL text, using datetime('now','localtime') and IFNULL, for a set of school-level
' records. These are one T_STATE_MANAGE row keyed by prefecture, school type, school, course, year
' and serial number, and the T_SHINSEIINFO rows tied to that serial through SCHOOL_SERIAL_NUMBER.
' They also cover the T_KOJINKOUFUINFO and T_KOJINKOUFUGOKEIINFO rows tied to each T_SHINSEIINFO
' row by certification ID and by APPLY_TIMES equal to its SERIAL_NUMBER. No function runs a
' statement; each returns text for the caller to execute, reading shared values from clsDefine and
' the form fields g_iSchoolSerialNo, g_iModifyNo and the two CSV file names, which must be set
' beforehand.
Imports System.Text
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Math

Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form


#Region "①SQL作成関連"

    ''' <summary>
    ''' SQL作成
    ''' </summary>
    Private Function createSQL_InsertSt() As String
        ' Builds a single-row insert for the current school's state record. The column list and
        ' the VALUES list each hold 16 entries in matching order, so adding a column means adding
        ' a value at the same position.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '状態管理テーブルにレコード追加
            '----------------------------
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , SERIAL_NUMBER ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , SYORI_KBN ")
            sbSQL.AppendLine(" , MODIFY_TIMES ")
            sbSQL.AppendLine(" , STATUS ")
            sbSQL.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            sbSQL.AppendLine(" , SHINSA_CSV_FILE_NAME ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' The key values come from clsDefine; here only the prefecture and school type go
            ' through clsDBCommon.RpKg, while the school code and course are concatenated as they
            ' stand.
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            ' TARGET_YEAR is written as quoted text of the processing year, and createSQL_DeleteSt
            ' compares it the same way, so both must keep this form for the delete to find the
            ' row.
            sbSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            ' SERIAL_NUMBER is written unquoted as a number. It is the same g_iSchoolSerialNo that
            ' createSQL_InsertShinseiInfo stores as SCHOOL_SERIAL_NUMBER, which is what links this
            ' state row to its application rows.
            sbSQL.AppendLine(" , " & g_iSchoolSerialNo.ToString())
            ' Creation and update timestamps are taken from the database clock in local time when
            ' the statement runs, not from the client machine.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' DELETE_FLG starts at 0, the value the select functions below filter on.
            sbSQL.AppendLine(" ,0 ")
            ' SYORI_KBN gets the same '08' literal that createSQL_InsertShinseiInfo writes to
            ' APPLY_KUBUN.
            sbSQL.AppendLine(" ,'08' ")
            ' MODIFY_TIMES is the current value of g_iModifyNo, stored as quoted text.
            sbSQL.AppendLine(" ,'" & g_iModifyNo.ToString() & "' ")
            sbSQL.AppendLine(" ,'2' ")
            ' Both CSV file names come from form fields, so they must already hold the names for
            ' the current run when this is called.
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvFileName) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(g_strCsvFileName) & "' ")
            sbSQL.AppendLine(" ) ")

            '結果を返す
            createSQL_InsertSt = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' SQL作成
    ''' </summary>
    Private Function createSQL_DeleteSt() As String
        ' Deletes the state row whose six key columns match the current school and
        ' g_iSchoolSerialNo. The comparisons quote the first five as text and leave SERIAL_NUMBER
        ' as a number, matching createSQL_InsertSt, so a row it inserted with the same field
        ' values is matched. If g_iSchoolSerialNo has changed since then, a different row or none
        ' is removed.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '状態管理テーブルのレコード削除
            '----------------------------
            sbSQL.AppendLine("DELETE FROM")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("WHERE")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("  AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString() & "' ")
            sbSQL.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString)
            sbSQL.AppendLine(") ")

            '結果を返す
            createSQL_DeleteSt = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 状態管理テーブルのシリアルナンバー最大値取得SQL作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function createSQL_JksStateMaxGet() As String
        Try
            Dim sbSQL As New StringBuilder

            ' Returns one row with one column: the highest SERIAL_NUMBER among the school's state
            ' rows in all years, since TARGET_YEAR is not in the WHERE clause.
            sbSQL.AppendLine("SELECT ")
            ' MAX over no rows yields NULL, which IFNULL turns into 0. For a school with no rows
            ' the result is 0; with serials 1, 2 and 5 it is 5.
            sbSQL.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_STATE_MANAGE")
            sbSQL.AppendLine("WHERE  ")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("      TDFK_ID    = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine("  AND COURSE     = '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(") ")

            '結果を返す
            createSQL_JksStateMaxGet = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' T_SHINSEIINFO検索(学校シリアルナンバ検索)
    ''' </summary>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects the given school serial's non-deleted rows whose APPLY_KUBUN is '08', the value
        ' createSQL_InsertShinseiInfo writes, so rows inserted by it are found here. Rows come
        ' back ordered by CERTIFICATION_ID.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_SHINSEIINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            ' SCHOOL_SERIAL_NUMBER is compared as quoted text, matching how the insert stores it;
            ' for iSchoolSerialNo 7 the condition reads SCHOOL_SERIAL_NUMBER = '7'.
            sbSQL.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '08') ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            'SQLを返す
            createSQL_SelectShinseiInfoBySchoolSerialNo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_SHINSEIINFOテーブルインサートSQL作成
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function createSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Copies one application row from drRow under the serial number iSerialNo, stamping the
        ' current user and time and setting DELETE_FLG to 0. drRow must have CERTIFICATION_ID,
        ' APPLY_DAY, START_YM, DECIDE_DAY, SETVALUE9, SETVALUE10 and BIKOU; a missing column
        ' throws from the DataRow indexer and is rethrown to the caller.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '申請情報テーブルにレコード追加
            '----------------------------
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , SERIAL_NUMBER ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_DAY ")
            sbSQL.AppendLine(" , APPLY_KUBUN ")
            sbSQL.AppendLine(" , START_YM ")
            sbSQL.AppendLine(" , STATUS ")
            sbSQL.AppendLine(" , DECIDE_DAY ")
            sbSQL.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine(" , SETVALUE9 ")
            sbSQL.AppendLine(" , SETVALUE10 ")
            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' CERTIFICATION_ID is passed to RpKg as the raw column object, while the other text
            ' columns are converted with ToString first.
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ")
            ' SERIAL_NUMBER is this copy's own number. The child inserts must pass the same value
            ' as their APPLY_TIMES, because the child selects join on APPLY_TIMES = SERIAL_NUMBER.
            sbSQL.AppendLine(" ,  " & CStr(iSerialNo))
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,0 ")
            ' Each date is first formatted with Format into a slash-separated pattern and then
            ' handed to clsCommon.funcCnvDateToDBDate. Its result is placed with no surrounding
            ' quotes, so any quoting has to come from that function.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("APPLY_DAY"), "yyyy/MM/dd")))
            ' APPLY_KUBUN is fixed at '08' and STATUS at '2' whatever drRow holds, so the copy
            ' always passes the '08' filter of createSQL_SelectShinseiInfoBySchoolSerialNo.
            sbSQL.AppendLine(" , '08' ")
            ' START_YM uses a year/month pattern with no day part, unlike the two day columns
            ' around it.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("START_YM"), "yyyy/MM")))
            sbSQL.AppendLine(" , '2' ")
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drRow("DECIDE_DAY"), "yyyy/MM/dd")))
            ' SCHOOL_SERIAL_NUMBER comes from g_iSchoolSerialNo, not from drRow, which places the
            ' copy under the current state record's serial.
            sbSQL.AppendLine(" , '" & g_iSchoolSerialNo.ToString() & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE9").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE10").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString()) & "' ")
            sbSQL.AppendLine(" ) ")

            'SQLを返す
            createSQL_InsertShinseiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_SHINSEIINFOテーブルデリートSQL作成
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerialNo">通番</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String
        ' Removes one application row identified by certification ID and serial number. It leaves
        ' the child rows alone; createSQL_DeleteKojinKoufuInfo and
        ' createSQL_DeleteKojinKoufuGokeiInfo remove those by the same pair of values.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '申請情報テーブルのレコード削除
            '----------------------------
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_SHINSEIINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sbSQL.AppendLine("     AND (SERIAL_NUMBER = " & CStr(iSerialNo) & ") ")
            sbSQL.AppendLine("  ) ")

            'SQLを返す
            createSQL_DeleteShinseiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' T_KOJINKOUFUINFO検索(学校シリアルナンバ検索)
    ''' </summary>
    Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects the personal issue rows for the current processing year, school type, school and
        ' course that are linked through T_SHINSEIINFO to the given school serial.
        Try
            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sbSQL.AppendLine("    INNER JOIN ")
            sbSQL.AppendLine("      T_SHINSEIINFO")
            sbSQL.AppendLine("      ON ")
            ' The inner join keeps only rows whose CERTIFICATION_ID and APPLY_TIMES match a
            ' T_SHINSEIINFO row's CERTIFICATION_ID and SERIAL_NUMBER, so a row with no such
            ' application row is left out.
            sbSQL.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            ' The processing year is concatenated inside quotes, so TARGET_YEAR is compared as
            ' text, the same form the insert below writes.
            sbSQL.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
            ' The delete flag is checked only on T_KOJINKOUFUINFO; the joined T_SHINSEIINFO row is
            ' matched by school serial alone.
            sbSQL.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            'SQLを返す
            createSQL_SelectKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルインサートSQL作成
    ''' </summary>
    ''' <param name="dtRow">DataRow</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        ' Builds the insert for one personal issue row copied from dtRow under APPLY_TIMES
        ' iApplyTimes. The year, school type, school and course come from clsDefine rather than
        ' from dtRow.
        Try
            Dim sbSQL As New StringBuilder
            Dim iLvNum As Integer

            '----------------------------
            '個人交付情報テーブルにレコード追加
            '----------------------------
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            sbSQL.AppendLine(" , DECIDE_BUNSYO_NO ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            ' The loop emits 48 columns in the order BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and so
            ' on up to ADDC_12. With 14 columns before it and 6 after, the list holds 68 names.
            For iLvNum = 1 To 12
                sbSQL.AppendLine(" , BASE_" & iLvNum.ToString())
                sbSQL.AppendLine(" , ADDA_" & iLvNum.ToString())
                sbSQL.AppendLine(" , ADDB_" & iLvNum.ToString())
                sbSQL.AppendLine(" , ADDC_" & iLvNum.ToString())
            Next
            sbSQL.AppendLine(" , DECIDE_BASE_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDA_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDB_SUM ")
            sbSQL.AppendLine(" , DECIDE_ADDC_SUM ")
            sbSQL.AppendLine(" , DECIDE_SUM ")
            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sbSQL.AppendLine(" ,  " & CStr(iApplyTimes))
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , '0' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sbSQL.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString()) & "' ")
            ' APPLY_KINGAKU is written as quoted text of dtRow's value, unlike the amounts below,
            ' which pass through funcCnvToDBData and are placed unquoted.
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString()) & "' ")
            ' This loop must walk the same 1 to 12 range in the same BASE, ADDA, ADDB, ADDC order
            ' as the column loop, or values land in the wrong columns.
            For iLvNum = 1 To 12
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & iLvNum.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & iLvNum.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & iLvNum.ToString())))
                sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & iLvNum.ToString())))
            Next
            ' The five totals are copied from dtRow as they stand, not recomputed from the monthly
            ' columns.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString()) & "' ")
            sbSQL.AppendLine(" ) ")

            'SQLを返す
            createSQL_InsertKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_KOJINKOUFUINFOテーブルデリートSQL作成
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iApplyTimes">通番</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        ' Deletes the personal issue row for a certification ID and APPLY_TIMES within the current
        ' processing year only; rows with the same pair in other years stay.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '個人交付情報テーブルのレコード削除
            '----------------------------
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("     AND (APPLY_TIMES = " & CStr(iApplyTimes) & ") ")
            sbSQL.AppendLine("  ) ")

            'SQLを返す
            createSQL_DeleteKojinKoufuInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFOSELECT(学校シリアルナンバ検索)
    ''' </summary>
    Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects the totals rows for the current processing year that are linked through
        ' T_SHINSEIINFO to the school serial. Unlike createSQL_SelectKojinKoufuInfo, it has no
        ' school type, school or course condition, so only the join limits the rows to this
        ' school.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '個人交付合計情報テーブルからデータを取得する
            '----------------------------
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            sbSQL.AppendLine("    INNER JOIN ")
            sbSQL.AppendLine("      T_SHINSEIINFO")
            sbSQL.AppendLine("      ON ")
            sbSQL.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            sbSQL.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString() & "') ")
            sbSQL.AppendLine("  ) ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            'SQLを返す
            createSQL_SelectKojinKoufuGokeiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFOテーブルインサートSQL作成
    ''' </summary>
    ''' <param name="dtRow">DataRow</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        ' Builds the insert for one totals row with 21 columns: 8 key and audit columns, then
        ' SUM_1 to SUM_12 and DECIDE_SUM. Each amount comes from the column of the same name in
        ' dtRow.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '個人交付合計情報テーブルにレコード追加
            '----------------------------
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , SUM_1 ")
            sbSQL.AppendLine(" , SUM_2 ")
            sbSQL.AppendLine(" , SUM_3 ")
            sbSQL.AppendLine(" , SUM_4 ")
            sbSQL.AppendLine(" , SUM_5 ")
            sbSQL.AppendLine(" , SUM_6 ")
            sbSQL.AppendLine(" , SUM_7 ")
            sbSQL.AppendLine(" , SUM_8 ")
            sbSQL.AppendLine(" , SUM_9 ")
            sbSQL.AppendLine(" , SUM_10 ")
            sbSQL.AppendLine(" , SUM_11 ")
            sbSQL.AppendLine(" , SUM_12 ")
            sbSQL.AppendLine(" , DECIDE_SUM ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            ' Here TARGET_YEAR is taken from dtRow rather than from clsDefine, so the copy keeps
            ' the source row's year.
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  " & CStr(iApplyTimes))
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,      datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , '0' ")
            ' Each amount goes through clsCommon.funcCnvToDBData and is placed unquoted, as in the
            ' personal issue insert.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            sbSQL.AppendLine(" ) ")

            'SQLを返す
            createSQL_InsertKojinKoufuGokeiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFOテーブルデリートSQL作成
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iApplyTimes">通番</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        ' Matches on the current processing year, so it removes a totals row only when its
        ' TARGET_YEAR equals that year. A row inserted with a different year from dtRow is not
        ' matched.
        Try
            Dim sbSQL As New StringBuilder

            '----------------------------
            '個人交付合計情報テーブルのレコード削除
            '----------------------------
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sbSQL.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("     AND (APPLY_TIMES = " & CStr(iApplyTimes) & ") ")
            sbSQL.AppendLine("  ) ")

            'SQLを返す
            createSQL_DeleteKojinKoufuGokeiInfo = sbSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
