Imports System.Data.SQLite
Imports System.Text
Imports GrapeCity.ActiveReports.SectionReportModel
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDBCreateSQL
Imports KSS3.clsDBProcess
Imports KSS3.clsDefine
Imports KSS3.clsMsgAdmin

Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds SQL statements as plain strings to read, insert and delete rows in T_KAKUTEIRECORD,
    ''' T_KOUFUINFO and T_KANENDO_SIKYU_INFO for one school, course and processing year. Almost
    ''' every builder reads the form's shared fields (_strTDFKCode, _strSchoolShu, _strSchoolCode,
    ''' _strSchoolCource, _intShoriNendo, _strUserID) rather than parameters, so those fields must
    ''' be set before any builder is called. Values are concatenated straight into the text; the
    ''' free-text values that come from parameters or data rows go through clsDBCommon.RpKg first,
    ''' while the shared fields do not. The T_KOUFUINFO and T_KANENDO_SIKYU_INFO builders all key
    ''' rows on the same six columns, so a select, insert or delete given the same apply count
    ''' addresses the same entry in either table. These builders only return text, and running it is
    ''' left to the caller.
    ''' </summary>
    Private Enum enEndCode As Integer
        eNormal = 0
        eAbnormal = 1
        eCancel = 2
        eCsvDataError = 3
        eApplyNone = 4
        eNotDecide = 5
    End Enum

    Private Enum enDispMode As Integer
        eDefault = 0
        eCsvIn = 1
        eDecide = 2
        eDisp = 3
    End Enum

    ''' <summary>
    ''' MAX SEQ GET
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String

        ' Returns the highest SEQ in the whole table with no school or year filter, so SEQ is
        ' numbered table-wide; IFNULL turns the NULL of an empty table into 0, e.g. empty table
        ' gives 0 and rows with SEQ 3 and 7 give 7.
        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            strSQLBuilder.AppendLine("SELECT ")
            strSQLBuilder.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            strSQLBuilder.AppendLine("FROM ")

            strSQLBuilder.AppendLine("  T_KAKUTEIRECORD")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_KakuteiRecordMaxSeqGet = strSQL

    End Function

    ''' <summary>
    ''' 適用回数取得 From T_KAKUTEIRECORD
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_GetKakuteiRecordApplyTimes(p_intApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            strSQLBuilder.AppendLine("SELECT ")
            ' MAX yields NULL when no row matches, and IFNULL turns that into 1, so the result is
            ' never below 1 and a school with no confirmed rows reads as apply count 1.
            strSQLBuilder.AppendLine("  IFNULL( MAX ( APPLY_TIMES ), 1 ) AS APPLY_TIMES")
            strSQLBuilder.AppendLine("FROM ")

            strSQLBuilder.AppendLine("  T_KAKUTEIRECORD")

            strSQLBuilder.AppendLine("WHERE ")
            ' The school, course and year come from the form's fields, not from parameters; the
            ' year is written as a quoted text literal like every other TARGET_YEAR comparison in
            ' this file.
            strSQLBuilder.AppendLine("     (SCHOOL_SYU = '" & _strSchoolShu & "') ")
            strSQLBuilder.AppendLine("     AND (SCHOOL_ID = '" & _strSchoolCode & "') ")
            strSQLBuilder.AppendLine("     AND (COURSE = '" & _strSchoolCource & "') ")
            strSQLBuilder.AppendLine("     AND (TARGET_YEAR = '" & _intShoriNendo & "') ")
            ' The opening parenthesis here and the closing one on the next line wrap the OR, so
            ' that either code matches while all the AND conditions above still apply; without
            ' them the OR would split the whole WHERE clause.
            strSQLBuilder.AppendLine("     AND ((DECIDE_KUBUN = '08') ")
            strSQLBuilder.AppendLine("     OR   (DECIDE_KUBUN = '09')) ")
            '確定情報の判定フラグ
            strSQLBuilder.AppendLine("     AND (DECIDE_FLAG = 1)")
            ' APPLY_TIMES 0は　翌日に決定　で登録される。
            '　なので抽出は０越えとする。
            strSQLBuilder.AppendLine("     AND (T_KAKUTEIRECORD.APPLY_TIMES >= 1 ) ")

            ' The upper bound is exclusive, giving the latest confirmed apply count before the one
            ' passed in; e.g. with confirmed rows at 1, 2 and 3 and p_intApplyTimes = 3 the result
            ' is 2, and with p_intApplyTimes = 1 no row can match, so the IFNULL yields 1.
            strSQLBuilder.AppendLine("     AND (T_KAKUTEIRECORD.APPLY_TIMES < " & p_intApplyTimes & " ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_GetKakuteiRecordApplyTimes = strSQL

    End Function

    ''' <summary>
    ''' 適用回数取得 From T_KAKUTEIRECORD
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_KakuteiRecordHenkouKoufuGet(ByVal pIntSchoolSerialNo As Integer) As String

        Dim strSQL As String
        Dim strSQLBuilder As New StringBuilder

        Try

            strSQLBuilder.AppendLine("SELECT ")

            ' As in createSQL_GetKakuteiRecordApplyTimes, no matching row gives 1 rather than
            ' NULL.
            strSQLBuilder.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) as APPLY_TIMES ")

            strSQLBuilder.AppendLine("FROM ")

            strSQLBuilder.AppendLine("  T_KAKUTEIRECORD ")
            ' The joins walk from a record to its T_SHINSEIINFO row through CERTIFICATION_ID and
            ' SERIAL_NUMBER, then on to T_STATE_MANAGE through SCHOOL_SERIAL_NUMBER, so only
            ' records whose application belongs to the given school serial number are counted.
            strSQLBuilder.AppendLine("INNER JOIN ")
            strSQLBuilder.AppendLine("  T_SHINSEIINFO ")
            strSQLBuilder.AppendLine("ON ")
            strSQLBuilder.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            strSQLBuilder.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            strSQLBuilder.AppendLine("INNER JOIN ")
            strSQLBuilder.AppendLine("  T_STATE_MANAGE ")
            strSQLBuilder.AppendLine("ON ")
            strSQLBuilder.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")

            strSQLBuilder.AppendLine("WHERE")

            ' All school filters here apply to T_STATE_MANAGE, not to T_KAKUTEIRECORD, and unlike
            ' createSQL_GetKakuteiRecordApplyTimes this includes the prefecture code and has no
            ' DECIDE_KUBUN, DECIDE_FLAG or upper bound condition.
            strSQLBuilder.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & _intShoriNendo & "' ")
            ' The integer serial number is written inside quotes, as a text literal.
            strSQLBuilder.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")
            ' Apply count 0 rows are left out here just as in
            ' createSQL_GetKakuteiRecordApplyTimes, so both queries agree on what counts as an
            ' applied round.
            strSQLBuilder.AppendLine("  AND T_KAKUTEIRECORD.APPLY_TIMES >= 1 ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_KakuteiRecordHenkouKoufuGet = strSQL

    End Function

    ''' <summary>
    ''' CREATE INSERT SELECT
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKakuteiRecord(iSeq As Integer, strCerId As String, iSerialNo As Integer, iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' The column list and the VALUES list must stay in the same order, sixteen entries
            ' each; adding or moving a column means changing both.
            strSQLBuilder.AppendLine("INSERT INTO ")
            strSQLBuilder.AppendLine("  T_KAKUTEIRECORD")
            strSQLBuilder.AppendLine("(")
            strSQLBuilder.AppendLine("   SEQ ")
            strSQLBuilder.AppendLine(" , CREATE_DATE ")
            strSQLBuilder.AppendLine(" , CREATE_USER_ID ")
            strSQLBuilder.AppendLine(" , UPDATE_DATE ")
            strSQLBuilder.AppendLine(" , UPDATE_USER_ID ")
            strSQLBuilder.AppendLine(" , DELETE_FLG ")
            strSQLBuilder.AppendLine(" , DECIDE_KUBUN ")
            strSQLBuilder.AppendLine(" , SCHOOL_SYU ")
            strSQLBuilder.AppendLine(" , SCHOOL_ID ")
            strSQLBuilder.AppendLine(" , COURSE ")
            strSQLBuilder.AppendLine(" , CERTIFICATION_ID ")
            strSQLBuilder.AppendLine(" , SERIAL_NUMBER ")
            strSQLBuilder.AppendLine(" , APPLY_KUBUN ")
            strSQLBuilder.AppendLine(" , TARGET_YEAR ")
            strSQLBuilder.AppendLine(" , APPLY_TIMES ")
            strSQLBuilder.AppendLine(" , DECIDE_FLAG ")
            strSQLBuilder.AppendLine(" ) ")

            strSQLBuilder.AppendLine("VALUES ")
            strSQLBuilder.AppendLine(" ( ")
            ' SEQ is taken as given; nothing here checks that it is unused in the table.
            strSQLBuilder.AppendLine("    " & iSeq)
            ' Creation and update times are both set by SQLite at execution time in local time, so
            ' the two are equal on a new row.
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" , 0 ")
            ' DECIDE_KUBUN '09' is one of the two codes createSQL_GetKakuteiRecordApplyTimes
            ' matches, so rows written here are counted by that query.
            strSQLBuilder.AppendLine(" , '09' ")  'DEF 09 = 決定(KEIKAKURITSU) 05 VK
            strSQLBuilder.AppendLine(" , '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")
            strSQLBuilder.AppendLine(" ,  " & iSerialNo)
            strSQLBuilder.AppendLine(" , '09' ")
            strSQLBuilder.AppendLine(" , '" & _intShoriNendo & "' ")
            ' An apply count of 0 would be stored, but both apply-count queries in this file
            ' filter with APPLY_TIMES >= 1 and would skip such a row.
            strSQLBuilder.AppendLine(" ,  " & iApplyTimes)
            ' Sets the confirmed flag that createSQL_GetKakuteiRecordApplyTimes filters on.
            strSQLBuilder.AppendLine(" , '1' ")
            strSQLBuilder.AppendLine(" ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_InsertKakuteiRecord = strSQL

    End Function

    ''' <summary>
    ''' Delete T_KAKUTEIRECORD
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>適用回数廃止</remarks>
    Private Function createSQL_DeleteKakuteiRecord(strCerId As String, iSerial As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Removes every record for the certification id and serial number within this school,
            ' course and year, whatever its apply count or DECIDE_KUBUN; the prefecture code is
            ' not part of the condition.
            strSQLBuilder.AppendLine("DELETE FROM ")
            strSQLBuilder.AppendLine("  T_KAKUTEIRECORD")
            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("  ( ")
            ' The certification id is the only value here that passes through RpKg; the serial
            ' number is an Integer and the remaining values come from the form's fields.
            strSQLBuilder.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "')")
            strSQLBuilder.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ")")
            strSQLBuilder.AppendLine("     AND (SCHOOL_SYU = '" & _strSchoolShu & "') ")
            strSQLBuilder.AppendLine("     AND (SCHOOL_ID = '" & _strSchoolCode & "') ")
            strSQLBuilder.AppendLine("     AND (COURSE = '" & _strSchoolCource & "') ")
            strSQLBuilder.AppendLine("     AND (TARGET_YEAR = '" & _intShoriNendo.ToString & "') ")
            strSQLBuilder.AppendLine(" ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_DeleteKakuteiRecord = strSQL

    End Function

    ''' <summary>
    ''' SELECT T_KOUFUINFO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKoufuInfo(iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Returns every column for one apply count of this school and year, matched on the
            ' same six columns that createSQL_InsertKoufuInfo writes, so a row inserted with a
            ' given iApplyTimes is found again with that value.
            strSQLBuilder.AppendLine("SELECT ")
            strSQLBuilder.AppendLine("  T_KOUFUINFO.* ")
            strSQLBuilder.AppendLine("FROM ")

            strSQLBuilder.AppendLine("  T_KOUFUINFO")

            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("  ( ")
            strSQLBuilder.AppendLine("    (T_KOUFUINFO.TDFK_ID = '" & _strTDFKCode & "') ")
            strSQLBuilder.AppendLine("    AND (T_KOUFUINFO.SCHOOL_SYU = '" & _strSchoolShu & "')")
            strSQLBuilder.AppendLine("    AND (T_KOUFUINFO.SCHOOL_ID = '" & _strSchoolCode & "')")
            strSQLBuilder.AppendLine("    AND (T_KOUFUINFO.COURSE = '" & _strSchoolCource & "')")
            strSQLBuilder.AppendLine("    AND (T_KOUFUINFO.TARGET_YEAR = '" & _intShoriNendo & "')")
            strSQLBuilder.AppendLine("    AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            strSQLBuilder.AppendLine("  ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_SelectKoufuInfo = strSQL

    End Function

    ''' <summary>
    ''' 交付情報・過年度支給情報から金額を取得
    ''' </summary>
    ''' <param name="iApplyTimes">適用回</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_GetDecideAmount(iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' The INNER JOIN means the query returns no row at all unless both tables hold an
            ' entry with the same key; IFNULL only covers a NULL amount inside a matching pair,
            ' e.g. a T_KOUFUINFO amount of NULL and a T_KANENDO_SIKYU_INFO amount of 5000 give 0
            ' and 5000.
            strSQLBuilder.AppendLine("SELECT ")
            strSQLBuilder.AppendLine("  IFNULL( T_KOUFUINFO.DECIDE_KINGAKU, 0 )          AS KOUFU_DECIDE_KINGAKU ")
            strSQLBuilder.AppendLine(" ,IFNULL( T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU, 0 ) AS KANENDO_DECIDE_KINGAKU ")
            strSQLBuilder.AppendLine("FROM ")
            strSQLBuilder.AppendLine("  T_KOUFUINFO ")
            strSQLBuilder.AppendLine("INNER JOIN ")
            strSQLBuilder.AppendLine("  T_KANENDO_SIKYU_INFO ")
            strSQLBuilder.AppendLine("ON ")
            strSQLBuilder.AppendLine("      T_KOUFUINFO.TDFK_ID     = T_KANENDO_SIKYU_INFO.TDFK_ID ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.SCHOOL_SYU  = T_KANENDO_SIKYU_INFO.SCHOOL_SYU ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.SCHOOL_ID   = T_KANENDO_SIKYU_INFO.SCHOOL_ID ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.COURSE      = T_KANENDO_SIKYU_INFO.COURSE ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR ")
            ' The join uses all six key columns, the same set the insert and delete builders for
            ' both tables use, so each apply count pairs at most one row per table as long as that
            ' key is unique.
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES ")
            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("      T_KOUFUINFO.TDFK_ID     = '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.SCHOOL_SYU  = '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.SCHOOL_ID   = '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.COURSE      = '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.TARGET_YEAR = '" & _intShoriNendo.ToString() & "' ")
            strSQLBuilder.AppendLine("  AND T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes)

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_GetDecideAmount = strSQL

    End Function

    ''' <summary>
    ''' INSERT T_KOUFUINFO
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKoufuInfo(drData As DataRow, iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Twenty-one columns are listed and must match the VALUES list below one for one;
            ' drData must carry APPLY_BUNSYO_NO, DECIDE_BUNSYO_NO, APPLY_DAY, DECIDE_DAY,
            ' TARGET_STUDENT_CNT, APPLY_KINGAKU and DECIDE_KINGAKU.
            strSQLBuilder.AppendLine("INSERT INTO ")
            strSQLBuilder.AppendLine("  T_KOUFUINFO")
            strSQLBuilder.AppendLine("(")
            strSQLBuilder.AppendLine("   TDFK_ID ")
            strSQLBuilder.AppendLine(" , SCHOOL_SYU ")
            strSQLBuilder.AppendLine(" , SCHOOL_ID ")
            strSQLBuilder.AppendLine(" , COURSE ")
            strSQLBuilder.AppendLine(" , TARGET_YEAR ")
            strSQLBuilder.AppendLine(" , APPLY_TIMES ")
            strSQLBuilder.AppendLine(" , CREATE_DATE ")
            strSQLBuilder.AppendLine(" , CREATE_USER_ID ")
            strSQLBuilder.AppendLine(" , UPDATE_DATE ")
            strSQLBuilder.AppendLine(" , UPDATE_USER_ID ")
            strSQLBuilder.AppendLine(" , DELETE_FLG ")
            strSQLBuilder.AppendLine(" , APPLY_BUNSYO_NO ")
            strSQLBuilder.AppendLine(" , DECIDE_BUNSYO_NO ")
            strSQLBuilder.AppendLine(" , STATUS ")
            strSQLBuilder.AppendLine(" , APPLY_DAY ")
            strSQLBuilder.AppendLine(" , DECIDE_DAY ")
            strSQLBuilder.AppendLine(" , KIKAN_START ")
            strSQLBuilder.AppendLine(" , KIKAN_END ")
            strSQLBuilder.AppendLine(" , TARGET_STUDENT_CNT ")
            strSQLBuilder.AppendLine(" , APPLY_KINGAKU ")
            strSQLBuilder.AppendLine(" , DECIDE_KINGAKU ")
            strSQLBuilder.AppendLine(" ) ")

            strSQLBuilder.AppendLine("VALUES ")
            strSQLBuilder.AppendLine(" ( ")
            strSQLBuilder.AppendLine("   '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine(" , '" & _intShoriNendo & "' ")
            strSQLBuilder.AppendLine(" ,  " & iApplyTimes)
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" , 0 ")
            ' The two document numbers are the only values from drData that are quoted here, and
            ' they go through RpKg first.
            strSQLBuilder.AppendLine(" , '" & clsDBCommon.RpKg(drData("APPLY_BUNSYO_NO").ToString) & "' ")
            strSQLBuilder.AppendLine(" , '" & clsDBCommon.RpKg(drData("DECIDE_BUNSYO_NO").ToString) & "' ")
            strSQLBuilder.AppendLine(" , '1' ")
            ' CDate throws on a DBNull or unparsable value, so both dates must be present in
            ' drData; the date is formatted as yyyy/MM/dd and funcCnvDateToDBDate's result is
            ' appended without quotes, so it must already be a complete SQL literal.
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(drData("APPLY_DAY")), "yyyy/MM/dd")))
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CDate(drData("DECIDE_DAY")), "yyyy/MM/dd")))
            ' The period start and end come from the processing year through funcStartDay and
            ' funcEndDay, not from drData, so every row for the same year gets the same period.
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcStartDay(_intShoriNendo))))
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(CStr(clsCommon.funcEndDay(_intShoriNendo))))
            ' The count and the two amounts are appended unquoted, so funcCnvToDBData's result
            ' must be a complete SQL literal for each value.
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            strSQLBuilder.AppendLine(" ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_InsertKoufuInfo = strSQL

    End Function

    ''' <summary>
    ''' Delete T_KOUFUINFO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKoufuInfo(iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Deletes the one apply count entry for this school and year, using the same
            ' six-column key that createSQL_InsertKoufuInfo writes and createSQL_SelectKoufuInfo
            ' reads.
            strSQLBuilder.AppendLine("DELETE FROM ")
            strSQLBuilder.AppendLine("  T_KOUFUINFO")
            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("  ( ")
            strSQLBuilder.AppendLine("     TDFK_ID = '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine("     AND SCHOOL_SYU = '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine("     AND SCHOOL_ID = '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine("     AND COURSE = '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            ' The apply count closes the condition; it is an Integer, so it is written without
            ' quotes.
            strSQLBuilder.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            strSQLBuilder.AppendLine("  ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_DeleteKoufuInfo = strSQL

    End Function

    ''' <summary>
    ''' SELECT T_KANENDO_SIKYU_INFO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKanendoSikyuInfo(iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Mirrors createSQL_SelectKoufuInfo for the other table, with the same six-column key.
            strSQLBuilder.AppendLine("SELECT ")
            strSQLBuilder.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            strSQLBuilder.AppendLine("FROM ")

            strSQLBuilder.AppendLine("  T_KANENDO_SIKYU_INFO")

            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("  ( ")
            strSQLBuilder.AppendLine("    (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & _strTDFKCode & "') ")
            strSQLBuilder.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & _strSchoolShu & "')")
            strSQLBuilder.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & _strSchoolCode & "')")
            strSQLBuilder.AppendLine("    AND (T_KANENDO_SIKYU_INFO.COURSE = '" & _strSchoolCource & "')")
            strSQLBuilder.AppendLine("    AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & _intShoriNendo & "')")
            strSQLBuilder.AppendLine("    AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            strSQLBuilder.AppendLine("  ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_SelectKanendoSikyuInfo = strSQL

    End Function

    ''' <summary>
    ''' INSERT T_KANENDO_SIKYU_INFO
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKanendoSikyuInfo(drData As DataRow, iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Fifteen columns are listed and must match the VALUES list one for one; drData must
            ' carry APPLY_KINGAKU, DECIDE_KINGAKU and BIKOU.
            strSQLBuilder.AppendLine("INSERT INTO ")
            strSQLBuilder.AppendLine("  T_KANENDO_SIKYU_INFO")
            strSQLBuilder.AppendLine("(")
            strSQLBuilder.AppendLine("   TDFK_ID ")
            strSQLBuilder.AppendLine(" , SCHOOL_SYU ")
            strSQLBuilder.AppendLine(" , SCHOOL_ID ")
            strSQLBuilder.AppendLine(" , COURSE ")
            strSQLBuilder.AppendLine(" , TARGET_YEAR ")
            strSQLBuilder.AppendLine(" , APPLY_TIMES ")
            strSQLBuilder.AppendLine(" , CREATE_DATE ")
            strSQLBuilder.AppendLine(" , CREATE_USER_ID ")
            strSQLBuilder.AppendLine(" , UPDATE_DATE ")
            strSQLBuilder.AppendLine(" , UPDATE_USER_ID ")
            strSQLBuilder.AppendLine(" , DELETE_FLG ")
            strSQLBuilder.AppendLine(" , APPLY_KINGAKU ")
            strSQLBuilder.AppendLine(" , DECIDE_KINGAKU ")
            strSQLBuilder.AppendLine(" , BIKOU ")
            strSQLBuilder.AppendLine(" ) ")

            strSQLBuilder.AppendLine("VALUES ")
            strSQLBuilder.AppendLine(" ( ")
            strSQLBuilder.AppendLine("   '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine(" , '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine(" , '" & _intShoriNendo & "' ")
            strSQLBuilder.AppendLine(" ,  " & iApplyTimes)
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" ,      datetime('now' , 'localtime') ")
            strSQLBuilder.AppendLine(" , '" & _strUserID & "' ")
            strSQLBuilder.AppendLine(" , 0 ")
            ' Amounts are appended unquoted from funcCnvToDBData, as in createSQL_InsertKoufuInfo.
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            strSQLBuilder.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            ' The note is the only quoted value from drData and goes through RpKg; a DBNull note
            ' becomes an empty quoted string through ToString.
            strSQLBuilder.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")
            strSQLBuilder.AppendLine(" ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_InsertKanendoSikyuInfo = strSQL

    End Function

    ''' <summary>
    ''' Delete T_KANENDO_SIKYU_INFO
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKanendoSikyuInfo(iApplyTimes As Integer) As String

        Dim strSQL As String = String.Empty
        Dim strSQLBuilder As New StringBuilder

        Try

            ' Uses the same key as createSQL_DeleteKoufuInfo, so calling both with the same
            ' iApplyTimes removes both rows that createSQL_GetDecideAmount would join.
            strSQLBuilder.AppendLine("DELETE FROM ")
            strSQLBuilder.AppendLine("  T_KANENDO_SIKYU_INFO")
            strSQLBuilder.AppendLine("WHERE ")
            strSQLBuilder.AppendLine("  ( ")
            strSQLBuilder.AppendLine("     TDFK_ID = '" & _strTDFKCode & "' ")
            strSQLBuilder.AppendLine("     AND SCHOOL_SYU = '" & _strSchoolShu & "' ")
            strSQLBuilder.AppendLine("     AND SCHOOL_ID = '" & _strSchoolCode & "' ")
            strSQLBuilder.AppendLine("     AND COURSE = '" & _strSchoolCource & "' ")
            strSQLBuilder.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            ' A row whose apply count differs is left in place; only the given round is removed.
            strSQLBuilder.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            strSQLBuilder.AppendLine("  ) ")

            strSQL = strSQLBuilder.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        createSQL_DeleteKanendoSikyuInfo = strSQL

    End Function

End Class
