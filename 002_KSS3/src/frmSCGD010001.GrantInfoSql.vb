' Builds the SQL text used by the grant application screen to read, insert and delete rows in the
' confirmed-record, grant-information and T_KANENDO_SIKYU_INFO tables and their W_ work tables,
' and clears the work tables for the current school. Every builder reads its school key from the
' shared clsDefine values (TDFK code, school kind, school code, course, processing year) when it
' is called, so those values must be set before any statement is built. Text values pass through
' clsDBCommon.RpKg and are quoted; integers are concatenated directly. workDataDelete runs the
' work-table delete statements through a clsDBCommon instance in a fixed order. The statements use
' SQLite functions such as ifnull, substr, || and datetime('now','localtime').
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 交付確定記録取得するSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>対象校の交付確定記録を取得する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_KakuteiRecordKoufuGet(ByVal pIntSchoolSerialNo As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Returns one row holding the highest APPLY_TIMES for one school serial of the current
            ' school and year. An aggregate without GROUP BY still yields a row when nothing
            ' matches, and ifnull turns that NULL into 1. For example, matching APPLY_TIMES 1, 2
            ' and 3 give 3, and no match gives 1.
            pSbSql.AppendLine("SELECT DISTINCT ")
            pSbSql.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) as APPLY_TIMES ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("  T_KAKUTEIRECORD ")
            pSbSql.AppendLine("INNER JOIN ")
            pSbSql.AppendLine("  T_SHINSEIINFO ")
            pSbSql.AppendLine("ON ")
            ' Confirmed records are linked to application rows by certification ID plus serial
            ' number, and application rows are linked to the school state row through
            ' SCHOOL_SERIAL_NUMBER. The school key filter therefore reaches T_KAKUTEIRECORD only
            ' through these two joins.
            pSbSql.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            pSbSql.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            pSbSql.AppendLine("INNER JOIN ")
            pSbSql.AppendLine("  T_STATE_MANAGE ")
            pSbSql.AppendLine("ON ")
            pSbSql.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            pSbSql.AppendLine("WHERE")
            ' The school key comes from the shared clsDefine values rather than parameters. Only
            ' the serial number is passed in. The year and serial are integers and are written
            ' inside quotes without going through RpKg.
            pSbSql.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")
            ' Rows with APPLY_TIMES below 1 never count toward the maximum. Because of this, the
            ' result is at least 1 whether or not rows exist.
            pSbSql.AppendLine("  AND T_KAKUTEIRECORD.APPLY_TIMES >= 1 ")

            createSQL_KakuteiRecordKoufuGet = pSbSql.ToString

        Catch ex As Exception

            ' Any failure while building the string goes back to the caller unchanged, and no
            ' partial SQL is returned. The same pattern repeats in every builder below.
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 交付確定記録の最大SEQ取得するSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付確定記録の最大SEQを取得する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            pSbSql.AppendLine("SELECT ")
            ' There is no WHERE clause, so this is the highest SEQ across the whole table, for
            ' every school and year. ifnull turns the NULL from an empty table into 0. For
            ' example, SEQ values 5 and 9 give 9.
            pSbSql.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("  T_KAKUTEIRECORD")

            createSQL_KakuteiRecordMaxSeqGet = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 交付確定記録InsertするSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付確定記録にInsertするSQL文を作成する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_InsertKakuteiRecord(ByVal iSeq As Integer, _
                                                   ByVal strCerId As String, _
                                                   ByVal iSerialNo As Integer, _
                                                   ByVal iApplyTimes As Integer) As String
        Try
            Dim pSbSql As New System.Text.StringBuilder

            ' The sixteen columns listed here pair by position with the sixteen values below.
            ' Adding or removing a column needs a matching change in both lists. TDFK_ID is not
            ' among them.
            pSbSql.AppendLine("INSERT INTO ")
            pSbSql.AppendLine("  T_KAKUTEIRECORD")
            pSbSql.AppendLine("(")
            pSbSql.AppendLine("   SEQ ")
            pSbSql.AppendLine(" , CREATE_DATE ")
            pSbSql.AppendLine(" , CREATE_USER_ID ")
            pSbSql.AppendLine(" , UPDATE_DATE ")
            pSbSql.AppendLine(" , UPDATE_USER_ID ")
            pSbSql.AppendLine(" , DELETE_FLG ")
            pSbSql.AppendLine(" , DECIDE_KUBUN ")
            pSbSql.AppendLine(" , SCHOOL_SYU ")
            pSbSql.AppendLine(" , SCHOOL_ID ")
            pSbSql.AppendLine(" , COURSE ")
            pSbSql.AppendLine(" , CERTIFICATION_ID ")
            pSbSql.AppendLine(" , SERIAL_NUMBER ")
            pSbSql.AppendLine(" , APPLY_KUBUN ")
            pSbSql.AppendLine(" , TARGET_YEAR ")
            pSbSql.AppendLine(" , APPLY_TIMES ")
            pSbSql.AppendLine(" , DECIDE_FLAG ")
            pSbSql.AppendLine(" ) ")

            pSbSql.AppendLine("VALUES ")
            pSbSql.AppendLine(" ( ")
            ' SEQ is taken as given and written unquoted. This method does not check whether the
            ' value is unique or already present.
            pSbSql.AppendLine("  " & iSeq)
            ' SQLite evaluates the timestamp when the statement executes, not when the string is
            ' built. CREATE_DATE and UPDATE_DATE therefore get the same local time, and so do the
            ' two user ID columns.
            pSbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" ,  datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" , 0")
            ' The same literal '08' is written to both DECIDE_KUBUN and APPLY_KUBUN. The work-data
            ' key search below filters W_STATE_MANAGE.SYORI_KBN on this same literal.
            pSbSql.AppendLine(" , '08' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")
            pSbSql.AppendLine(" , " & iSerialNo)
            pSbSql.AppendLine(" , '08' ")
            ' TARGET_YEAR is stored as quoted text, the same way every other statement in this
            ' class compares it. DELETE_FLG is written as the number 0, while DECIDE_FLAG is
            ' written as the text '0'.
            pSbSql.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine(" , " & iApplyTimes)
            pSbSql.AppendLine(" , '0' ")
            pSbSql.AppendLine(" ) ")

            createSQL_InsertKakuteiRecord = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 交付確定記録DeleteするSQL文を作成する
    ''' </summary>
    ''' <remarks>交付確定記録を削除する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String

        Try
            Dim pSbSql As New System.Text.StringBuilder

            ' Matches on certification ID and serial number, limited to the current school kind,
            ' school, course and year. There is no APPLY_TIMES condition, so every apply-times row
            ' for that certificate in this school and year is removed. Rows for the same
            ' certificate under another year are kept.
            pSbSql.AppendLine("DELETE FROM ")
            pSbSql.AppendLine("  T_KAKUTEIRECORD")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            pSbSql.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ") ")
            pSbSql.AppendLine("     AND (SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "') ")
            pSbSql.AppendLine("     AND (SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "') ")
            pSbSql.AppendLine("     AND (COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "') ")
            pSbSql.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "') ")
            pSbSql.AppendLine(" ) ")

            createSQL_DeleteKakuteiRecord = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 交付情報テーブルの対象レコードを検索するSQL文を作成する
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付情報テーブルの対象レコードを検索するSQL文を作成する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_SelectKoufuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Returns every column of the T_KOUFUINFO rows for one apply-times value of the
            ' current school and year. APPLY_TIMES is compared as an unquoted number, while
            ' TARGET_YEAR is compared as quoted text.
            pSbSql.AppendLine("SELECT ")
            pSbSql.AppendLine("  T_KOUFUINFO.* ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("  T_KOUFUINFO")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("    (T_KOUFUINFO.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "') ")
            pSbSql.AppendLine("    AND (T_KOUFUINFO.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            pSbSql.AppendLine("    AND (T_KOUFUINFO.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            pSbSql.AppendLine("    AND (T_KOUFUINFO.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            pSbSql.AppendLine("    AND (T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            pSbSql.AppendLine("    AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            pSbSql.AppendLine("  ) ")

            createSQL_SelectKoufuInfo = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 交付情報の最大申請回数を取得するSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付情報の最大申請回数を取得するSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_KoufuInfoMaxApplyTimesGet() As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Returns the highest apply-times value among this school's grant-information rows for
            ' the processing year. Unlike the confirmed-record query, ifnull falls back to 0 here.
            ' For example, stored rows 1 and 2 give 2, and no rows give 0.
            pSbSql.AppendLine("SELECT IFNULL(  MAX( APPLY_TIMES ) , 0 ) AS TIMES_MAX ")
            pSbSql.AppendLine("FROM T_KOUFUINFO")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("     AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            pSbSql.AppendLine("  ) ")

            createSQL_KoufuInfoMaxApplyTimesGet = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 交付情報をInsertするSQL文を作成する
    ''' </summary>
    ''' <param name="drData">更新データ格納用DataRow</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付情報をInsertするSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_InsertKoufuInfo(ByVal drData As DataRow, _
                                               ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' The eighteen columns pair by position with the eighteen values below. The school key
            ' and year come from clsDefine. The document number and application day are read from
            ' form controls, and only the student count and amount come from drData.
            pSbSql.AppendLine("INSERT INTO ")
            pSbSql.AppendLine("  T_KOUFUINFO")
            pSbSql.AppendLine("(")
            pSbSql.AppendLine("   TDFK_ID ")
            pSbSql.AppendLine(" , SCHOOL_SYU ")
            pSbSql.AppendLine(" , SCHOOL_ID ")
            pSbSql.AppendLine(" , COURSE ")
            pSbSql.AppendLine(" , TARGET_YEAR ")
            pSbSql.AppendLine(" , APPLY_TIMES ")
            pSbSql.AppendLine(" , CREATE_DATE ")
            pSbSql.AppendLine(" , CREATE_USER_ID ")
            pSbSql.AppendLine(" , UPDATE_DATE ")
            pSbSql.AppendLine(" , UPDATE_USER_ID ")
            pSbSql.AppendLine(" , DELETE_FLG ")
            pSbSql.AppendLine(" , APPLY_BUNSYO_NO ")
            pSbSql.AppendLine(" , STATUS ")
            pSbSql.AppendLine(" , APPLY_DAY ")
            pSbSql.AppendLine(" , KIKAN_START ")
            pSbSql.AppendLine(" , KIKAN_END ")
            pSbSql.AppendLine(" , TARGET_STUDENT_CNT ")
            pSbSql.AppendLine(" , APPLY_KINGAKU ")
            pSbSql.AppendLine(" ) ")

            pSbSql.AppendLine("VALUES ")
            pSbSql.AppendLine(" ( ")
            pSbSql.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine(" ,  " & iApplyTimes)
            pSbSql.AppendLine(" ,      datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" ,      datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" , 0 ")
            ' The document number is read from the text box when the string is built. The
            ' statement therefore reflects whatever is on screen at that moment.
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(txtCBunSyoNo.Text) & "' ")
            pSbSql.AppendLine(" , '0' ")
            ' The application day text is cast to Date, so text that cannot be converted raises an
            ' exception, which is rethrown. The date is then formatted as yyyy/MM/dd and handed to
            ' funcCnvDateToDBDate. Its result is appended with no surrounding quotes, so it is
            ' inserted exactly as returned.
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(CType(dtpApplyDay.Text, Date), "yyyy/MM/dd")))
            ' The period start and end are not taken from the form. They are derived from the
            ' processing year by funcStartDay and funcEndDay, and then converted the same way as
            ' the application day.
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)))
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)))
            ' The count and amount go through funcCnvToDBData and are appended unquoted. Any
            ' quoting or NULL handling for these columns comes from that function's output.
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            pSbSql.AppendLine(" ) ")

            createSQL_InsertKoufuInfo = pSbSql.ToString
            
        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 交付情報の対象レコードを削除するSQL文を作成する
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付情報の対象レコードを削除するSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_DeleteKoufuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Uses the same school, year and apply-times key as createSQL_SelectKoufuInfo. A
            ' statement built with one apply-times value removes exactly the rows that the select
            ' would return.
            pSbSql.AppendLine("DELETE FROM ")
            pSbSql.AppendLine("  T_KOUFUINFO")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("     AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            pSbSql.AppendLine("  ) ")

            createSQL_DeleteKoufuInfo = pSbSql.ToString
            
        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 完納情報テーブルの対象レコードを検索するSQL文を作成する
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>完納情報テーブルの対象レコードを検索するSQL文を作成する
    '''           戻り値：作成したSQL</remarks>
    Private Function createSQL_SelectKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Reads T_KANENDO_SIKYU_INFO with the same key layout as the T_KOUFUINFO select. It
            ' uses the current school, the processing year and one unquoted apply-times value.
            pSbSql.AppendLine("SELECT ")
            pSbSql.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("  T_KANENDO_SIKYU_INFO")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("    (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "') ")
            pSbSql.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "')")
            pSbSql.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "')")
            pSbSql.AppendLine("    AND (T_KANENDO_SIKYU_INFO.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "')")
            pSbSql.AppendLine("    AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            pSbSql.AppendLine("    AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            pSbSql.AppendLine("  ) ")

            createSQL_SelectKanendoSikyuInfo = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function


    ''' <summary>
    ''' 完納情報をInsertするSQL文を作成する
    ''' </summary>
    ''' <param name="drData">更新データ格納用DataRow</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>完納情報をInsertするSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow, _
                                                      ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' The fourteen columns pair by position with the fourteen values below. There are six
            ' key columns, five audit columns, and the two amounts and BIKOU taken from drData.
            pSbSql.AppendLine("INSERT INTO ")
            pSbSql.AppendLine("  T_KANENDO_SIKYU_INFO")
            pSbSql.AppendLine("(")
            pSbSql.AppendLine("   TDFK_ID ")
            pSbSql.AppendLine(" , SCHOOL_SYU ")
            pSbSql.AppendLine(" , SCHOOL_ID ")
            pSbSql.AppendLine(" , COURSE ")
            pSbSql.AppendLine(" , TARGET_YEAR ")
            pSbSql.AppendLine(" , APPLY_TIMES ")
            pSbSql.AppendLine(" , CREATE_DATE ")
            pSbSql.AppendLine(" , CREATE_USER_ID ")
            pSbSql.AppendLine(" , UPDATE_DATE ")
            pSbSql.AppendLine(" , UPDATE_USER_ID ")
            pSbSql.AppendLine(" , DELETE_FLG ")
            pSbSql.AppendLine(" , APPLY_KINGAKU ")
            pSbSql.AppendLine(" , DECIDE_KINGAKU ")
            pSbSql.AppendLine(" , BIKOU ")
            pSbSql.AppendLine(" ) ")

            pSbSql.AppendLine("VALUES ")
            pSbSql.AppendLine(" ( ")
            pSbSql.AppendLine("   '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine(" ,  " & iApplyTimes)
            pSbSql.AppendLine(" ,      datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" ,      datetime('now' , 'localtime') ")
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            pSbSql.AppendLine(" , 0 ")
            ' Both amounts go through funcCnvToDBData and are appended unquoted. BIKOU, by
            ' contrast, is turned into a string, passed through RpKg and written inside quotes as
            ' text.
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            pSbSql.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            pSbSql.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")
            pSbSql.AppendLine(" ) ")

            createSQL_InsertKanendoSikyuInfo = pSbSql.ToString
            
        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 完納情報の対象レコードを削除するSQL文を作成する
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>完納情報の対象レコードを削除するSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_DeleteKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Removes the T_KANENDO_SIKYU_INFO rows for one apply-times value of the current
            ' school and year. The key matches createSQL_SelectKanendoSikyuInfo.
            pSbSql.AppendLine("DELETE FROM ")
            pSbSql.AppendLine("  T_KANENDO_SIKYU_INFO")
            pSbSql.AppendLine("WHERE ")
            pSbSql.AppendLine("  ( ")
            pSbSql.AppendLine("     TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("     AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("     AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            pSbSql.AppendLine("  ) ")

            createSQL_DeleteKanendoSikyuInfo = pSbSql.ToString
            
        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' 交付申請作業データをクリアする
    ''' </summary>
    ''' <param name="pDbAcr">データベースアクセスクラス</param>
    ''' <returns>True:クリア正常終了	False:クリア失敗</returns>
    ''' <remarks>交付申請作業テーブルに一時保存されているデータをクリアする
    '''</remarks>
    Private Function workDataDelete(ByRef pDbAcr As clsDBCommon) As Boolean
        ' The flag becomes True only after every delete has run. Any failure is rethrown from the
        ' Catch block rather than reported as False.
        Dim bolFlg As Boolean = False
        Dim pdt As New DataTable
        Dim pdRow As DataRow

        ' The key rows are filled into pdt before the loop starts. The deletes inside the loop
        ' therefore do not change which rows are iterated, even though they remove the very work
        ' rows that the key query joined. If the query returns no rows, nothing is deleted and the
        ' method returns True.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataDelete：開始", Nothing)

            'すでに保存されているデータのKEY順を検索
            pDbAcr.Fill(CreateSQL_SearchWorkDataKey, pdt)

            '検索されたKEYデータ分ループ
            For Each pdRow In pdt.Rows

                '都道府県、県コードから一致するデータを削除
                pDbAcr.Execute(createSQL_DeleteWorkStateManage(pdRow("SCHOOL_SERIAL_NUMBER")))

                'シリアル№のKEY、校種、学校コードから一致するデータを検索
                Dim pdt_Shinsei As New DataTable
                ' Each key row's school serial number gives the work application rows. Each of
                ' those rows supplies a certification ID and serial, which are combined with the
                ' key's TARGET_YEAR to delete the individual grant rows. These deletes must run
                ' before the application rows are deleted, because those rows are the only source
                ' of those IDs. The confirmed-record delete takes no key and runs on every pass,
                ' while the grant and T_KANENDO_SIKYU_INFO deletes use the key's APPLY_TIMES.
                pDbAcr.Fill(createSQL_SelectWorkShinseiInfo(pdRow("SCHOOL_SERIAL_NUMBER")), pdt_Shinsei)

                Dim pdr_Shinsei As DataRow
                For Each pdr_Shinsei In pdt_Shinsei.Rows
                    '個人交付情報を削除
                    pDbAcr.Execute(createSQL_DeleteWorkKojinKoufuInfo(pdr_Shinsei("CERTIFICATION_ID"), pdRow("TARGET_YEAR"), pdr_Shinsei("SERIAL_NUMBER")))
                Next

                '申請情報を削除
                pDbAcr.Execute(createSQL_DeleteWorkShinseiInfo(pdRow("SCHOOL_SERIAL_NUMBER")))

                '確定記録を削除
                pDbAcr.Execute(createSQL_DeleteWorkKakuteiRecord())

                '交付情報を削除
                pDbAcr.Execute(createSQL_DeleteWorkKoufuInfo(pdRow("APPLY_TIMES")))

                '完納情報を削除
                pDbAcr.Execute(createSQL_DeleteWorkKanendoSikyuInfo(pdRow("APPLY_TIMES")))

            Next

            bolFlg = True

        Catch ex As Exception
            Throw ex
        Finally
            ' The end-of-processing trace is written in Finally, so it is logged after both
            ' success and a rethrown failure.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataDelete：終了", Nothing)
        End Try

        Return bolFlg
    End Function

    ''' <summary>
    ''' ワーク校情報テーブルから最大のシリアルNoを検索するSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>ワーク校情報テーブルのシリアルNOを検索するSQL文を作成する
    '''           ワーク校情報テーブル及び実施状況管理テーブルから
    '''           取得した最大値を比較し大きい方が返される
    '''           戻り値：作成したSQL文</remarks>
    Private Function CreateSQL_SelectWorkStateManage_GetMaxSerialNo() As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Takes each table's highest serial, then the larger of the two through the outer max.
            ' Concatenating '000000' and keeping the last six characters left-pads the serial to
            ' six digits, so text comparison follows numeric order. For example, 42 becomes
            ' '000042' and 7 becomes '000007', and '000042' wins. A seven-digit serial such as
            ' 1234567 keeps only '234567'.
            pSbSql.AppendLine("SELECT ")
            pSbSql.AppendLine("  max( SRL_MAX ) as SRL_MAX ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("( ")
            ' An empty table yields the integer 0 instead of a padded string. SQLite orders
            ' numbers before text, so any padded value from the other table outranks it. When both
            ' tables are empty, the result is 0.
            pSbSql.AppendLine("  SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            pSbSql.AppendLine("  FROM   W_SHINSEIINFO ")

            pSbSql.AppendLine("  UNION ALL ")

            pSbSql.AppendLine("  SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            pSbSql.AppendLine("  FROM   W_STATE_MANAGE ")

            pSbSql.AppendLine(") ")

            CreateSQL_SelectWorkStateManage_GetMaxSerialNo = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' ワーク申請情報の最大シリアルNoを取得するＳＱＬ分作成処理
    ''' </summary>
    ''' <remarks>ワーク申請情報の最大シリアルNoを取得するＳＱＬ文生成
    '''           引数：dCertificationID　対象となる証明書ID
    '''           戻り値：シリアルNo</remarks>
    Private Function CreateSQL_GetWorkShinseiInfoMax(ByVal dCertificationID As String) As String
        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Gives the highest SERIAL_NUMBER stored in the work application table for one
            ' certification ID, or 0 when that ID has no rows. Unlike the school-serial query,
            ' this value is not padded.
            pSbSql.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            pSbSql.AppendLine("FROM   W_SHINSEIINFO  ")
            pSbSql.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "' ")

            CreateSQL_GetWorkShinseiInfoMax = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' ワーク確定記録テーブルからシリアルNO、申請回数の最大数を取得するＳＱＬ作成処理
    ''' </summary>
    ''' <remarks>ワーク確定記録テーブルのシリアルNO、申請回数の最大数を取得するＳＱＬ文作成処理
    '''           戻り値：シリアルNOの最大数
    ''' </remarks>
    Private Function CreateSQL_GetWorkKakuteiRecordMax() As String
        Try
            Dim pSbSql As New System.Text.StringBuilder

            ' Returns both maxima in a single row over the whole work confirmed-record table, with
            ' no school or year filter. Each value falls back to 0 independently when the table is
            ' empty.
            pSbSql.AppendLine("SELECT ")
            pSbSql.AppendLine("   ifnull(  max( SEQ ) , 0 ) as SEQ_MAX ")
            pSbSql.AppendLine(" , ifnull(  max( APPLY_TIMES ) , 0 ) as APPLY_TIMES_MAX ")
            pSbSql.AppendLine("FROM   W_KAKUTEIRECORD  ")

            CreateSQL_GetWorkKakuteiRecordMax = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' 交付申請作業データを検索するSQL文を作成する
    ''' </summary>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>交付申請作業データを検索するSQL文を作成する
    '''          戻り値：作成したSQL文</remarks>
    Private Function CreateSQL_SearchWorkDataKey() As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Produces the key rows that workDataDelete loops over. It uses the same joins as the
            ' confirmed-record query, but on the W_ tables, limited to the current school and year
            ' and to SYORI_KBN '08'. DISTINCT applies to all four columns. A school serial that
            ' appears with two different KI or APPLY_TIMES values therefore yields two rows, and
            ' the loop processes it twice.
            pSbSql.AppendLine("SELECT DISTINCT ")
            pSbSql.AppendLine("  W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            pSbSql.AppendLine(" ,W_KAKUTEIRECORD.TARGET_YEAR ")
            pSbSql.AppendLine(" ,W_KAKUTEIRECORD.APPLY_TIMES ")
            pSbSql.AppendLine(" ,W_KAKUTEIRECORD.KI ")
            pSbSql.AppendLine("FROM ")
            pSbSql.AppendLine("  W_KAKUTEIRECORD ")
            pSbSql.AppendLine("INNER JOIN ")
            pSbSql.AppendLine("  W_SHINSEIINFO ")
            pSbSql.AppendLine("ON ")
            pSbSql.AppendLine("      W_SHINSEIINFO.CERTIFICATION_ID = W_KAKUTEIRECORD.CERTIFICATION_ID ")
            pSbSql.AppendLine("  AND W_SHINSEIINFO.SERIAL_NUMBER = W_KAKUTEIRECORD.SERIAL_NUMBER ")
            pSbSql.AppendLine("INNER JOIN ")
            pSbSql.AppendLine("  W_STATE_MANAGE ")
            pSbSql.AppendLine("ON ")
            pSbSql.AppendLine("    W_STATE_MANAGE.SERIAL_NUMBER = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            pSbSql.AppendLine("WHERE")
            pSbSql.AppendLine("      W_STATE_MANAGE.TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("  AND W_STATE_MANAGE.SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("  AND W_STATE_MANAGE.SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("  AND W_STATE_MANAGE.COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("  AND W_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            pSbSql.AppendLine("  AND W_STATE_MANAGE.SYORI_KBN = '08' ")

            CreateSQL_SearchWorkDataKey = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

    ''' <summary>
    ''' ワーク実施状況管理テーブルを削除するSQL文を作成する
    ''' </summary>
    ''' <param name="pIntSerialNo">学校シリアル№</param>
    ''' <returns>作成したSQL文</returns>
    ''' <remarks>ワーク実施状況管理テーブルを削除するSQL文を作成する
    '''           戻り値：作成したSQL文</remarks>
    Private Function createSQL_DeleteWorkStateManage(ByVal pIntSerialNo As Integer) As String

        Try

            Dim pSbSql As New System.Text.StringBuilder

            ' Deletes the work state row for one school serial of the current school and year. The
            ' caller passes a DataRow field, which is converted to the Integer parameter at the
            ' call. The serial is then written unquoted, while TARGET_YEAR is written as quoted
            ' text.
            pSbSql.AppendLine("DELETE FROM")
            pSbSql.AppendLine("  W_STATE_MANAGE ")
            pSbSql.AppendLine("WHERE")
            pSbSql.AppendLine("( ")
            pSbSql.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            pSbSql.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            pSbSql.AppendLine("  AND SCHOOL_ID = '" & clsDBCommon.RpKg(clsDefine._strSchoolCode) & "' ")
            pSbSql.AppendLine("  AND COURSE = '" & clsDBCommon.RpKg(clsDefine._strSchoolCource) & "' ")
            pSbSql.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            pSbSql.AppendLine("  AND SERIAL_NUMBER = " & pIntSerialNo)
            pSbSql.AppendLine(") ")

            createSQL_DeleteWorkStateManage = pSbSql.ToString

        Catch ex As Exception

            Throw ex

        End Try
        
    End Function

End Class
