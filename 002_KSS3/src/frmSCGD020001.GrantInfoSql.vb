' Builds the SQL text this form runs for the grant table T_KOUFUINFO, its companion
' T_KANENDO_SIKYU_INFO and the W_ work tables, and clears this form's work data. Every builder
' reads the form's selection fields (_strTDFKCode, _strSchoolShu, _strSchoolCode,
' _strSchoolCource) and the year _intShoriNendo, so these must be set before any SQL is built.
' Where a statement targets one application round, the round is passed in. Values are concatenated
' straight into the text: strings go through RpKg and are quoted, and numbers are left bare. The
' SQL uses SQLite functions such as IFNULL, substr and datetime. workDataDelete ties the work
' builders together: it reads key rows first, then issues deletes in a fixed order through the
' clsDBCommon it is given.
Imports KSS3.clsLogCommon
Imports KSS3.clsDefine
Imports KSS3.clsDBCommon
Imports KSS3.clsCommon
Imports GrapeCity.ActiveReports.Export.Excel.Section

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region "sqlテキスト作成関数"
    '#****************************************************************************
    '#　機能　 ： 交付情報取得のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_SelectKoufuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Returns every column of T_KOUFUINFO for the current selection and round iApplyTimes;
            ' these six conditions form the key that the grant and companion statements in this
            ' region share.
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KOUFUINFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  (T_KOUFUINFO.TDFK_ID = '" & RpKg(_strTDFKCode) & "') ")
            sbSQL.AppendLine("  AND (T_KOUFUINFO.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "')")
            sbSQL.AppendLine("  AND (T_KOUFUINFO.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "')")
            sbSQL.AppendLine("  AND (T_KOUFUINFO.COURSE = '" & RpKg(_strSchoolCource) & "')")
            ' TARGET_YEAR is compared as text because the integer year is written between quotes
            ' (a year value of 31 becomes '31'), while APPLY_TIMES on the next line stays a bare
            ' number.
            sbSQL.AppendLine("  AND (T_KOUFUINFO.TARGET_YEAR = '" & _intShoriNendo & "')")
            sbSQL.AppendLine("  AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            sbSQL.AppendLine(") ")

            Return sbSQL.ToString

        Catch ex As Exception
            ' Any failure while building the text is rethrown to the caller; nothing is logged at
            ' this level.
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 交付情報取得の最大回数取得のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_KoufuInfoMaxApplyTimesGet() As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' MAX over zero matching rows is NULL, and IFNULL turns that into 0, so TIMES_MAX is
            ' always a number: with no rounds stored it is 0, and with rounds 1 and 2 stored it is
            ' 2.
            sbSQL.AppendLine("SELECT IFNULL(  MAX( APPLY_TIMES ) , 0 ) AS TIMES_MAX ")
            sbSQL.AppendLine("FROM T_KOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("     TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            ' Same filter as createSQL_SelectKoufuInfo but without the round; ToString here yields
            ' the same text as the implicit conversion used elsewhere.
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 交付情報・非常災害・生徒単価確定金額額_取得のSQL文
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_GetDecideAmount(ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Reads the decided amount from both tables for one round, together with the remark
            ' from T_KANENDO_SIKYU_INFO.
            sbSQL.AppendLine("SELECT ")
            ' IFNULL only covers a matched row whose amount or remark is NULL, giving 0 or an
            ' empty string in its place.
            sbSQL.AppendLine("  IFNULL( T_KOUFUINFO.DECIDE_KINGAKU, 0 )          AS KOUFU_DECIDE_KINGAKU ")
            sbSQL.AppendLine(" ,IFNULL( T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU, 0 ) AS KANENDO_DECIDE_KINGAKU ")
            sbSQL.AppendLine(" ,IFNULL( T_KANENDO_SIKYU_INFO.BIKOU, '' )         AS KANENDO_BIKOU ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KOUFUINFO ")
            ' The INNER JOIN on all six key columns means that if either table lacks the row for
            ' this round, the query returns no row at all rather than a row of zeros.
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("      T_KOUFUINFO.TDFK_ID     = T_KANENDO_SIKYU_INFO.TDFK_ID ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.SCHOOL_SYU  = T_KANENDO_SIKYU_INFO.SCHOOL_SYU ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.SCHOOL_ID   = T_KANENDO_SIKYU_INFO.SCHOOL_ID ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.COURSE      = T_KANENDO_SIKYU_INFO.COURSE ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("      T_KOUFUINFO.TDFK_ID     = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.SCHOOL_SYU  = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.SCHOOL_ID   = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.COURSE      = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("  AND T_KOUFUINFO.TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            ' The round is appended as a bare number with no trailing text, which makes it the
            ' last token of the statement.
            sbSQL.AppendLine("  AND T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes)

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 交付情報追加のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_InsertKoufuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Builds one INSERT for a new T_KOUFUINFO round: key columns from the form fields and
            ' iApplyTimes, audit columns from the clock and _strUserID, the document number and
            ' apply day from form controls, the period from the year, and the count and amount
            ' from drData.
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_BUNSYO_NO ")
            sbSQL.AppendLine(" , STATUS ")
            sbSQL.AppendLine(" , APPLY_DAY ")
            sbSQL.AppendLine(" , KIKAN_START ")
            sbSQL.AppendLine(" , KIKAN_END ")
            sbSQL.AppendLine(" , TARGET_STUDENT_CNT ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine(" , '" & _intShoriNendo & "' ")
            sbSQL.AppendLine(" ,  " & iApplyTimes)
            ' datetime('now','localtime') is evaluated by SQLite when the statement runs, so
            ' CREATE_DATE and UPDATE_DATE take the database side's local clock, not a value
            ' computed in VB.
            sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            ' New rows start with DELETE_FLG as the number 0, and two lines below STATUS as the
            ' quoted text '0'.
            sbSQL.AppendLine(" , 0")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(Me.txtCBunSyoNo.Text) & "' ")
            sbSQL.AppendLine(" , '0' ")
            ' CDate parses the picker text and throws InvalidCastException if it is not a date;
            ' the value is normalised to yyyy/MM/dd, and the text funcCnvDateToDBDate returns is
            ' concatenated without added quotes.
            sbSQL.AppendLine(" ,  " & funcCnvDateToDBDate(Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")))
            ' The period start and end come from funcStartDay and funcEndDay applied to
            ' _intShoriNendo, not from any input on the form.
            sbSQL.AppendLine(" ,  " & funcCnvDateToDBDate(funcStartDay(_intShoriNendo)))
            sbSQL.AppendLine(" ,  " & funcCnvDateToDBDate(funcEndDay(_intShoriNendo)))
            ' drData must have TARGET_STUDENT_CNT and APPLY_KINGAKU columns or the DataRow indexer
            ' throws; whatever funcCnvToDBData returns is placed unquoted in the VALUES list.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData( drData("TARGET_STUDENT_CNT")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 交付情報削除のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteKoufuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Deletes the T_KOUFUINFO rows for one round of the current selection; other rounds
            ' for the same school, course and year are left untouched.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KOUFUINFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("     TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            sbSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 非常災害・生徒単価請求情報取得のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_SelectKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Mirrors createSQL_SelectKoufuInfo against T_KANENDO_SIKYU_INFO with the same
            ' six-column key, so rows for a round can be paired the way createSQL_GetDecideAmount
            ' joins them.
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & RpKg(_strTDFKCode) & "') ")
            sbSQL.AppendLine("  AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "') ")
            sbSQL.AppendLine("  AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "') ")
            sbSQL.AppendLine("  AND (T_KANENDO_SIKYU_INFO.COURSE = '" & RpKg(_strSchoolCource) & "') ")
            sbSQL.AppendLine("  AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & _intShoriNendo & "') ")
            sbSQL.AppendLine("  AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            sbSQL.AppendLine(") ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 非常災害・生徒単価請求情報追加のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow, ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Inserts the companion row for a round; it shares the six key columns with
            ' T_KOUFUINFO, and createSQL_GetDecideAmount depends on that for its join.
            sbSQL.AppendLine("INSERT INTO ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   TDFK_ID ")
            sbSQL.AppendLine(" , SCHOOL_SYU ")
            sbSQL.AppendLine(" , SCHOOL_ID ")
            sbSQL.AppendLine(" , COURSE ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , APPLY_TIMES ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , APPLY_KINGAKU ")
            sbSQL.AppendLine(" , DECIDE_KINGAKU ")
            sbSQL.AppendLine(" , BIKOU ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine(" , '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine(" , '" & _intShoriNendo & "' ")
            sbSQL.AppendLine(" , " & iApplyTimes)
            sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            sbSQL.AppendLine(" , datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" , '" & RpKg(_strUserID) & "' ")
            sbSQL.AppendLine(" , 0")
            ' APPLY_KINGAKU and DECIDE_KINGAKU go in unquoted through funcCnvToDBData, unlike
            ' BIKOU on the line after next.
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sbSQL.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            ' BIKOU is turned into a string with ToString before RpKg and quoting, so a DBNull
            ' remark is stored as an empty string.
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： 非常災害・生徒単価請求情報削除のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteKanendoSikyuInfo(ByVal iApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Same key and scope as createSQL_DeleteKoufuInfo, so running both for a round removes
            ' the pair that createSQL_GetDecideAmount joins.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  T_KANENDO_SIKYU_INFO")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  ( ")
            sbSQL.AppendLine("     TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            sbSQL.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sbSQL.AppendLine("  ) ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function
#End Region

#Region "処理関数"

    '#****************************************************************************
    '#　機能　 ： 変更交付申請中ワークデータの削除処理
    '#　備考　 ：
    '#****************************************************************************
    Private Function workDataDelete(ByRef pDbAcr As clsDBCommon) As Boolean

        ' The result is preset to False, but the body either returns True or rethrows, so callers
        ' receive True or an exception.
        workDataDelete = False

        ' Holds the key rows. It is filled once before any delete runs, so removing work rows
        ' inside the loop does not change what is iterated.
        Dim TempTable As New DataTable

        Try

            ' The key rows come from CreateSQL_SearchWorkDataKey and limit every delete below to
            ' serials and rounds linked to the current selection.
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataDelete：開始", Nothing)

            'ワークテーブルのデータキー取得
            pDbAcr.Fill(CreateSQL_SearchWorkDataKey, TempTable)

            ' Each key row gives a school serial, target year, round and KI. DISTINCT removes rows
            ' that repeat all four values, but a serial can still recur with another round or KI;
            ' the serial-based deletes then run again and find nothing left.
            For Each r As DataRow In TempTable.Rows
                ' The Object from the row is converted to the Integer parameter at the call; a
                ' value that cannot convert throws and ends the loop.
                pDbAcr.Execute(createSQL_DeleteWorkStateManage(r("SCHOOL_SERIAL_NUMBER")))

                'ワーク個人交付情報削除のために、先に学校別情報を取得
                Dim TempShinseiInfoTable As New DataTable
                ' The W_SHINSEIINFO rows are read before they are deleted because their
                ' CERTIFICATION_ID and SERIAL_NUMBER are needed to target W_KOJINKOUFUINFO;
                ' deleting them first would leave nothing to read.
                pDbAcr.Fill(createSQL_SelectWorkShinseiInfo(r("SCHOOL_SERIAL_NUMBER")), TempShinseiInfoTable)

                For Each s_row As DataRow In TempShinseiInfoTable.Rows
                    ' Each personal work row is matched on certification ID, the key row's
                    ' TARGET_YEAR, and this row's SERIAL_NUMBER, which is the value compared with
                    ' APPLY_TIMES.
                    pDbAcr.Execute(createSQL_DeleteWorkKojinKoufuInfo(s_row("CERTIFICATION_ID"),
                                                             r("TARGET_YEAR"),
                                                             s_row("SERIAL_NUMBER")))
                Next

                ' With the personal rows gone, the application work rows for this school serial
                ' are removed.
                pDbAcr.Execute(createSQL_DeleteWorkShinseiInfo(r("SCHOOL_SERIAL_NUMBER")))
                ' This delete takes no per-row value, so the first pass already clears every
                ' matching W_KAKUTEIRECORD row for the current school, course and year.
                pDbAcr.Execute(createSQL_DeleteWorkKakuteiRecord())
                ' The work grant rows and their companion rows are deleted for the round taken
                ' from the key row.
                pDbAcr.Execute(createSQL_DeleteWorkKoufuInfo(r("APPLY_TIMES")))
                pDbAcr.Execute(createSQL_DeleteWorkKanendoSikyuInfo(r("APPLY_TIMES")))
            Next

            Return True

        Catch ex As Exception

            Throw ex

        Finally
            ' Because this is in Finally, the end trace is written whether the loop finished or
            ' threw.
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataDelete：終了", Nothing)

        End Try

    End Function

#End Region

#Region "ワーク関連SQLテキスト作成関数"

    '#****************************************************************************
    '#　機能　 ： ワーク状態管理回数の最大回数取得のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function CreateSQL_SelectWorkStateManage_GetMaxSerialNo() As String

        Try

            Dim sbSQL As New System.Text.StringBuilder


            ' Finds the highest serial used in W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER or
            ' W_STATE_MANAGE.SERIAL_NUMBER, so one value covers both tables.
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  max( SRL_MAX ) as SRL_MAX ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("( ")
            ' '000000' || value followed by substr(..., -6, 6) keeps the last six characters,
            ' which left-pads with zeros: 42 becomes '000042', so text order matches number order
            ' ('000009' < '000010', whereas '9' > '10'). A value over six digits loses its leading
            ' digits, so 1234567 becomes '234567'.
            sbSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SCHOOL_SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            sbSQL.AppendLine("  FROM   W_SHINSEIINFO ")
            ' An empty table gives the integer 0 from ifnull. SQLite orders integers before text,
            ' so the outer max picks the padded text from the other table whenever that table has
            ' rows, and returns 0 only when both are empty.
            sbSQL.AppendLine("  UNION ALL ")
            sbSQL.AppendLine("  SELECT ifnull(  max( substr('000000' || SERIAL_NUMBER , -6 , 6 )  ) , 0 ) as SRL_MAX ")
            sbSQL.AppendLine("  FROM   W_STATE_MANAGE ")
            sbSQL.AppendLine(") ")


            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク交付申請情報テーブルSELECT用のSELECT文取得のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function CreateSQL_GetWorkShinseiInfoMax(ByVal dCertificationID As String) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Returns the highest SERIAL_NUMBER stored for one certification ID, or 0 when there
            ' is none; there is no zero padding here, so the comparison follows the stored values'
            ' type.
            sbSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            sbSQL.AppendLine("FROM   W_SHINSEIINFO  ")
            sbSQL.AppendLine("WHERE  CERTIFICATION_ID = '" & RpKg(dCertificationID) & "' ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク確定記録データからの回数が連番の最大回数のワークデータ取得SQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function CreateSQL_GetWorkKakuteiRecordMax() As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Takes the maximum SEQ and the maximum APPLY_TIMES over the whole W_KAKUTEIRECORD
            ' table with no filter. The two maxima are found independently and may come from
            ' different rows, and each falls back to 0 on an empty table.
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("   ifnull(  max( SEQ ) , 0 ) as SEQ_MAX ")
            sbSQL.AppendLine(" , ifnull(  max( APPLY_TIMES ) , 0 ) as APPLY_TIMES_MAX ")
            sbSQL.AppendLine("FROM   W_KAKUTEIRECORD  ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワークテーブル削除キー検索用のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function CreateSQL_SearchWorkDataKey() As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Produces the key rows that workDataDelete walks. Each row links a W_KAKUTEIRECORD
            ' row to its W_SHINSEIINFO row by certification ID and serial number, then to
            ' W_STATE_MANAGE through the school serial.
            sbSQL.AppendLine("SELECT DISTINCT ")
            sbSQL.AppendLine("  W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine(" ,W_KAKUTEIRECORD.TARGET_YEAR ")
            sbSQL.AppendLine(" ,W_KAKUTEIRECORD.APPLY_TIMES ")
            sbSQL.AppendLine(" ,W_KAKUTEIRECORD.KI ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("  W_KAKUTEIRECORD ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("  W_SHINSEIINFO ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("      W_SHINSEIINFO.CERTIFICATION_ID = W_KAKUTEIRECORD.CERTIFICATION_ID ")
            sbSQL.AppendLine("  AND W_SHINSEIINFO.SERIAL_NUMBER = W_KAKUTEIRECORD.SERIAL_NUMBER ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("  W_STATE_MANAGE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("    W_STATE_MANAGE.SERIAL_NUMBER = W_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbSQL.AppendLine("WHERE")
            ' Only state rows for the current selection and year with SYORI_KBN '09' qualify, so
            ' W_SHINSEIINFO rows without such a state row are never reached by workDataDelete's
            ' per-serial deletes.
            sbSQL.AppendLine("      W_STATE_MANAGE.TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND W_STATE_MANAGE.SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND W_STATE_MANAGE.SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("  AND W_STATE_MANAGE.COURSE = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("  AND W_STATE_MANAGE.TARGET_YEAR = '" & _intShoriNendo & "' ")
            sbSQL.AppendLine("  AND W_STATE_MANAGE.SYORI_KBN = '09' ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク状態管理テーブル削除用のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteWorkStateManage(ByVal pIntSerialNo As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Removes the state row for one serial, but only within the current selection and
            ' year, so the same serial under another school is left alone.
            sbSQL.AppendLine("DELETE FROM")
            sbSQL.AppendLine("  W_STATE_MANAGE ")
            sbSQL.AppendLine("WHERE")
            sbSQL.AppendLine("( ")
            sbSQL.AppendLine("  TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("  AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("  AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("  AND TARGET_YEAR = '" & _intShoriNendo.ToString & "' ")
            sbSQL.AppendLine("  AND SERIAL_NUMBER = " & pIntSerialNo)
            sbSQL.AppendLine(") ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク交付申請情報取得のSQL文
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_SelectWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT * FROM ")
            sbSQL.AppendLine("  W_SHINSEIINFO ")
            sbSQL.AppendLine("WHERE ")
            ' The integer serial is written inside quotes, so SQLite receives a text literal;
            ' createSQL_DeleteWorkShinseiInfo uses the identical condition, so the read and the
            ' delete match the same rows.
            sbSQL.AppendLine("  SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク交付申請情報削除用のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteWorkShinseiInfo(ByVal pIntSchoolSerialNo As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Deletes all W_SHINSEIINFO rows for the school serial, whatever their certification
            ' ID; workDataDelete runs it after the personal rows for those certifications are
            ' gone.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  W_SHINSEIINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  SCHOOL_SERIAL_NUMBER = '" & pIntSchoolSerialNo & "'")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク確定記録データ削除用のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteWorkKakuteiRecord() As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' The filter is school type, school, course, year and APPLY_KUBUN '09'; TDFK_ID is not
            ' part of it, unlike the other work deletes here.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  W_KAKUTEIRECORD")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "'")
            sbSQL.AppendLine(" AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "'")
            sbSQL.AppendLine(" AND COURSE = '" & RpKg(_strSchoolCource) & "'")
            sbSQL.AppendLine(" AND APPLY_KUBUN = '09'")
            sbSQL.AppendLine(" AND TARGET_YEAR = '" & _intShoriNendo & "'")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function


    '#****************************************************************************
    '#　機能　 ： ワーク個人交付情報削除用のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteWorkKojinKoufuInfo(ByVal pStrCertificationId As String, ByVal pStrTargetYear As String, ByVal pIntApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' TARGET_YEAR arrives as a string and is quoted after RpKg, while the round is
            ' appended unquoted.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  W_KOJINKOUFUINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("  CERTIFICATION_ID = '" & RpKg(pStrCertificationId) & "' ")
            sbSQL.AppendLine("  AND TARGET_YEAR = '" & RpKg(pStrTargetYear) & "' ")
            sbSQL.AppendLine("  AND APPLY_TIMES = " & pIntApplyTimes & " ")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    '#****************************************************************************
    '#　機能　 ： ワーク交付情報削除のSQL文を返します
    '#　備考　 ：
    '#****************************************************************************
    Private Function createSQL_DeleteWorkKoufuInfo(ByVal pIntApplyTimes As Integer) As String

        Try

            Dim sbSQL As New System.Text.StringBuilder

            ' Clears the W_KOUFUINFO work rows for one round of the current selection, using the
            ' same keys that createSQL_DeleteKoufuInfo uses on T_KOUFUINFO.
            sbSQL.AppendLine("DELETE FROM ")
            sbSQL.AppendLine("  W_KOUFUINFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     TDFK_ID = '" & RpKg(_strTDFKCode) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_SYU = '" & RpKg(_strSchoolShu) & "' ")
            sbSQL.AppendLine("     AND SCHOOL_ID = '" & RpKg(_strSchoolCode) & "' ")
            sbSQL.AppendLine("     AND COURSE = '" & RpKg(_strSchoolCource) & "' ")
            sbSQL.AppendLine("     AND TARGET_YEAR = '" & _intShoriNendo & "' ")
            sbSQL.AppendLine("     AND APPLY_TIMES = " & pIntApplyTimes)

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

#End Region

End Class
