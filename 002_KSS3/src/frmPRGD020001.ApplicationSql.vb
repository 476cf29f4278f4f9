Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------
    '　変数定義
    '----------------------------------------------------------------------

#Region "伺い情報"

#Region "伺い状態管理登録"

    ''' <summary>
    ''' 伺い状態管理Insert文の生成
    ''' </summary>
    ''' <returns>Insert文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertSt() As String

        ' Builds the row that records one registration in T_STATE_MANAGE. The six key values here,
        ' TDFK_ID through SERIAL_NUMBER, are the same ones createSQL_DeleteSt filters on, so with
        ' unchanged form fields that delete matches the row this insert adds.
        Try

            Dim sb As New System.Text.StringBuilder

            ' The column list and the VALUES list must keep the same order and count, sixteen
            ' each. A new column needs its value added at the same position.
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
            sb.AppendLine(" , SHINSA_CSV_FILE_NAME ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' Values are spliced into the statement as quoted literals. Only some of them pass
            ' through RpKg; the rest are placed exactly as the form's fields hold them.
            sb.AppendLine("  '" & RpKg(_strTDFKCode) & "' ")
            sb.AppendLine(" ,'" & RpKg(_strSchoolShu) & "' ")
            sb.AppendLine(" ,'" & _strSchoolCode & "' ")
            sb.AppendLine(" ,'" & _strSchoolCource & "' ")
            ' TARGET_YEAR is stored as text because the year number is wrapped in quotes. The
            ' other statements compare it in the same quoted form, so the match holds.
            sb.AppendLine(" ,'" & _intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is written unquoted, as a number. It comes from g_iSchoolSerialNo
            ' rather than a parameter, so that field must be set before this is called.
            sb.AppendLine(" , " & g_iSchoolSerialNo.ToString)
            ' The creation and update times both come from SQLite's clock, in local time, at the
            ' moment the statement runs rather than when it is built.
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & _strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & _strUserID & "' ")
            ' DELETE_FLG 0 is the value the select statements below filter on, so rows written
            ' with it stay visible to them.
            sb.AppendLine(" ,0 ")
            ' Processing kind '09' matches the APPLY_KUBUN '09' that is written to and filtered
            ' from T_SHINSEIINFO further down.
            sb.AppendLine(" ,'09' ")
            ' MODIFY_TIMES is stored as quoted text built from g_iModifyNo.
            sb.AppendLine(" ,'" & g_iModifyNo.ToString & "' ")
            ' STATUS '2' is the same status code that createSQL_InsertShinseiInfo writes into
            ' T_SHINSEIINFO.
            sb.AppendLine(" ,'2' ")
            ' Both file names are read from form-level fields, so those fields must hold the
            ' current CSV names before the statement is built.
            sb.AppendLine(" ,'" & RpKg(g_strInCsvFileName) & "' ")                 'DBに登録するためのCSVファイル名
            sb.AppendLine(" ,'" & RpKg(g_strCsvFileName) & "' ")             'CSVファイル名
            sb.AppendLine(" ) ")

            createSQL_InsertSt = sb.ToString

        Catch ex As Exception
            ' Any exception goes back to the caller as is, and no partial SQL is returned.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 伺い状態管理Delete文の生成
    ''' </summary>
    ''' <returns>Delete文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteSt() As String

        ' Removes one registration's state row, keyed by the same six columns the insert fills.
        ' DELETE_FLG is not checked, so rows already flagged are removed too.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("WHERE")
            sb.AppendLine("( ")
            sb.AppendLine("  TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sb.AppendLine("  AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sb.AppendLine("  AND SCHOOL_ID = '" & _strSchoolCode & "' ")
            sb.AppendLine("  AND COURSE = '" & _strSchoolCource & "' ")
            sb.AppendLine("  AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            ' The serial number is compared unquoted, matching the numeric form in which the
            ' insert writes it.
            sb.AppendLine("  AND SERIAL_NUMBER = " & g_iSchoolSerialNo.ToString)
            sb.AppendLine(") ")

            createSQL_DeleteSt = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 伺い状態管理で使用するSERIAL_NUMBERの最大値取得SQLの生成
    ''' </summary>
    ''' <returns>取得するSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_JksStateMaxGet() As String

        ' Gives the highest SERIAL_NUMBER in use for one prefecture, school type, school and
        ' course across every TARGET_YEAR, since the year is not part of the filter.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            ' With no matching row, MAX yields NULL and IFNULL turns it into 0, so the single
            ' result row always holds a number. For example, rows numbered 1 and 3 give 3, and no
            ' rows give 0.
            sb.AppendLine("    IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("WHERE  ")
            sb.AppendLine("( ")
            sb.AppendLine("      TDFK_ID    = '" & RpKg(_strTDFKCode) & "' ")
            sb.AppendLine("  AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sb.AppendLine("  AND SCHOOL_ID  = '" & _strSchoolCode & "' ")
            sb.AppendLine("  AND COURSE     = '" & _strSchoolCource & "' ")
            sb.AppendLine(") ")

            createSQL_JksStateMaxGet = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "申請情報"

    ''' <summary>
    ''' 申請情報を取得する
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校用通番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String

        ' Reads the application rows recorded against one school serial number. Ordering by
        ' CERTIFICATION_ID keeps one row order per person across calls.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_SHINSEIINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The serial number is compared as quoted text because createSQL_InsertShinseiInfo
            ' writes SCHOOL_SERIAL_NUMBER in the same quoted way.
            sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            ' Only rows of kind '09' that are not flagged as deleted are returned; these are the
            ' values the insert below writes.
            sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '09') ")
            sb.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")


            createSQL_SelectShinseiInfoBySchoolSerialNo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報Insert文の生成
    ''' </summary>
    ''' <param name="drRow">学生データ</param>
    ''' <returns>Insert文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertShinseiInfo(ByVal drRow As DataRow, iSerialNo As Integer) As String

        ' Writes one person's application row from a DataRow. iSerialNo becomes SERIAL_NUMBER,
        ' which both amount-table selects join on through APPLY_TIMES, so the related inserts must
        ' be given the same number.
        Try

            Dim sb As New System.Text.StringBuilder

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
            sb.AppendLine(" , DECIDE_DAY ")
            sb.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sb.AppendLine(" , SETVALUE9 ")
            sb.AppendLine(" , SETVALUE10 ")
            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' Every column named here must exist in drRow, or the DataRow indexer throws before
            ' any SQL is returned.
            sb.AppendLine("   '" & RpKg(drRow("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" ,  " & iSerialNo)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            sb.AppendLine(" ,0 ")
            ' Each date is first formatted with VB's Format and then passed to
            ' funcCnvDateToDBDate. Its result is appended without added quotes, so the text it
            ' returns stands as the whole SQL value.
            sb.AppendLine(" ,  " & funcCnvDateToDBDate(Format(drRow("APPLY_DAY"), "yyyy/MM/dd")))
            sb.AppendLine(" , '09' ")
            ' START_YM is formatted to year and month only, so any day part of the source value is
            ' dropped before conversion.
            sb.AppendLine(" ,  " & funcCnvDateToDBDate(Format(drRow("START_YM"), "yyyy/MM")))
            sb.AppendLine(" , '2' ")
            sb.AppendLine(" ,  " & funcCnvDateToDBDate(Format(drRow("DECIDE_DAY"), "yyyy/MM/dd")))
            ' SCHOOL_SERIAL_NUMBER comes from g_iSchoolSerialNo, not from the row, and is quoted.
            ' createSQL_SelectShinseiInfoBySchoolSerialNo finds these rows only when it is called
            ' with that same number.
            sb.AppendLine(" , '" & g_iSchoolSerialNo.ToString & "' ")
            ' The free-text columns use ToString, so a DBNull value becomes an empty string inside
            ' the quotes.
            sb.AppendLine(" , '" & RpKg(drRow("SETVALUE9").ToString) & "' ")
            sb.AppendLine(" , '" & RpKg(drRow("SETVALUE10").ToString) & "' ")
            sb.AppendLine(" , '" & RpKg(drRow("BIKOU").ToString) & "' ")
            sb.AppendLine(" ) ")

            createSQL_InsertShinseiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報Delete文の生成
    ''' </summary>
    ''' <returns>Delete文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String

        ' Removes one application row by certification ID and serial number alone, whatever its
        ' school, kind or DELETE_FLG.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_SHINSEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & RpKg(strCerId) & "') ")
            ' SERIAL_NUMBER is numeric, so it is appended without quotes, as in the insert.
            sb.AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")
            sb.AppendLine("  ) ")

            createSQL_DeleteShinseiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "個人請求情報"

    ''' <summary>
    ''' 個人請求情報を取得する
    ''' </summary>
    ''' <param name="iSchoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String

        ' Reads per-person amount rows for the form's year, school type, school and course. It is
        ' limited to people whose application row carries the given school serial number.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            ' The join ties each amount row to the application row whose SERIAL_NUMBER equals its
            ' APPLY_TIMES. An amount row inserted with any other APPLY_TIMES is not returned.
            sb.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The year, school type, school and course are taken straight from the form fields and
            ' quoted, the same way createSQL_InsertKojinKoufuInfo stores them, so rows written by
            ' that insert match.
            sb.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & _intShoriNendo & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & _strSchoolShu & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & _strSchoolCode & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & _strSchoolCource & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            ' The school serial filter applies to T_SHINSEIINFO, since the amount table's insert
            ' stores no school serial column.
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            createSQL_SelectKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人請求Insert文の生成
    ''' </summary>
    ''' <param name="dtRow">奨学生データ</param>
    ''' <returns>Insert文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Writes one person's monthly amount row. TARGET_YEAR, SCHOOL_SYU, SCHOOL_ID and COURSE
        ' come from the form, and every other value comes from dtRow or the parameter.
        Try

            Dim iCnt As Integer

            Dim sb As New System.Text.StringBuilder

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

            ' Adds four columns per month for months 1 to 12, in the order BASE, ADDA, ADDB, ADDC.
            ' That gives 48 columns, from BASE_1 through ADDC_12. With the 14 columns before and
            ' the 6 after, the list totals 68.
            For iCnt = 1 To 12

                sb.AppendLine(" , BASE_" & iCnt.ToString)
                sb.AppendLine(" , ADDA_" & iCnt.ToString)
                sb.AppendLine(" , ADDB_" & iCnt.ToString)
                sb.AppendLine(" , ADDC_" & iCnt.ToString)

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
            ' The values follow the column list one for one: 14 fixed values, then 48 from the
            ' loop, then 5 totals and the remarks.
            sb.AppendLine("   '" & RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sb.AppendLine(" , '" & _intShoriNendo & "' ")
            ' APPLY_TIMES is numeric and unquoted. For the select above to find this row, it must
            ' equal the SERIAL_NUMBER of the person's T_SHINSEIINFO row.
            sb.AppendLine(" ,  " & iApplyTimes)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            ' Here DELETE_FLG is written as the quoted text '0'.
            sb.AppendLine(" , '0' ")
            sb.AppendLine(" , '" & _strSchoolShu & "' ")
            sb.AppendLine(" , '" & _strSchoolCode & "' ")
            sb.AppendLine(" , '" & _strSchoolCource & "' ")
            sb.AppendLine(" , '" & RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            sb.AppendLine(" , '" & RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")
            sb.AppendLine(" , '" & RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ")

            ' This loop must walk the months and the four amount kinds in exactly the same order
            ' as the column loop, or amounts land in the wrong columns. Each value goes through
            ' funcCnvToDBData and is appended unquoted.
            For iCnt = 1 To 12

                sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("BASE_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDA_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDB_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("ADDC_" & iCnt.ToString)))

            Next

            ' The five totals are read from dtRow as given; nothing here recomputes them from the
            ' monthly values.
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_SUM")))
            sb.AppendLine(" , '" & RpKg(dtRow("BIKOU").ToString) & "' ")
            sb.AppendLine(" ) ")

            createSQL_InsertKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人請求Delete文の生成
    ''' </summary>
    ''' <returns>Delete文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        ' Removes the person's amount row for the form's year and the given apply count. The
        ' school fields are not part of the key.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & _intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")

            createSQL_DeleteKojinKoufuInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "個人請求合計"

    ''' <summary>
    ''' 個人請求情報を取得する
    ''' </summary>
    ''' <param name="iSchoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String

        ' Reads the per-person total rows for the form's year, limited to people whose application
        ' row has the given school serial number. School type, school and course are not filtered
        ' here, as they are in the amount-row select.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & _intShoriNendo & "') ")
            sb.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            createSQL_SelectKojinKoufuGokeiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人請求Insert文の生成
    ''' </summary>
    ''' <param name="dtRow">奨学生データ</param>
    ''' <returns>Insert文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String

        ' Writes one person's total row. TARGET_YEAR comes from dtRow rather than the form, while
        ' the select and delete for this table filter on _intShoriNendo, so they reach this row
        ' only when the two values agree.
        Try

            Dim sb As New System.Text.StringBuilder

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
            ' There are twelve SUM columns, one per month, followed by DECIDE_SUM. That makes 21
            ' columns in all, matched one for one by the values below.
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
            sb.AppendLine("   '" & RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sb.AppendLine(" , '" & RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            ' APPLY_TIMES has the same role as in the amount table: it must equal the application
            ' row's SERIAL_NUMBER for the join in the select to find this row.
            sb.AppendLine(" ,  " & iApplyTimes)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & _strUserID & "' ")
            sb.AppendLine(" , '0' ")
            ' Each monthly sum goes through funcCnvToDBData and is appended unquoted, in the same
            ' month order as the column list.
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_1")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_2")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_3")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_4")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_5")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_6")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_7")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_8")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_9")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_10")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_11")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("SUM_12")))
            sb.AppendLine(" ,  " & funcCnvToDBData(dtRow("DECIDE_SUM")))
            sb.AppendLine(" ) ")

            createSQL_InsertKojinKoufuGokeiInfo = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 個人請求Delete文の生成
    ''' </summary>
    ''' <returns>Delete文のSQL</returns>
    ''' <remarks></remarks>
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String

        ' Removes the person's total row for the form's year and apply count, with no school
        ' fields in the key.
        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & _intShoriNendo & "') ")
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
