' Builds SQL for the frmPRRA020001 form as plain strings; none of these functions opens a
' connection or runs anything. Values are spliced straight into the text: most string values pass
' through clsDBCommon.RpKg, dates are reformatted as yyyy/MM/dd and passed through
' clsCommon.funcCnvDateToDBDate, and timestamps use the SQLite-style datetime('now','localtime').
' Besides their parameters, the builders read shared form state and the session values on
' clsDefine, so the caller must set these first. That form state is the date pickers, the
' document-number text boxes and the fields iSinseiNo, iModifyNo, strInCsvName and strOutCsvName.
' iSinseiNo links the tables: CreateSQL_InsertSt stores it as T_STATE_MANAGE.SERIAL_NUMBER, the
' T_SHINSEIINFO inserts store it as SCHOOL_SERIAL_NUMBER, and CreateSQL_UpdateNoticeDay joins on
' that pair.
#Region "Imports"

Imports System.Text

#End Region

Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

    '認定番号NG
    '認定番号OK
    '通知日
    '証明書交付日

#Region "支給資格認定管理テーブル"

    ''' <summary>
    ''' 通知日を更新
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateNoticeDay( _
               ByVal dCertificationID As String) As String

        'SQL文
        Dim strSQL As String

        ' The start and end trace entries bracket the build. Because the end entry sits in
        ' Finally, it is written even when the build throws.
        Try
            '-------------------------------------------------------------------------------
            ' 開始ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_UpdateNoticeDay：開始")


            Dim stSQL As New StringBuilder

            '-------------------------------------------------------------------------------
            ' SQL生成
            '-------------------------------------------------------------------------------
            '共通部分
            stSQL.AppendLine("UPDATE T_SHINSEIINFO ")
            ' CDate on the picker text throws if the text cannot be parsed as a date, so a blank
            ' or malformed notice date aborts the build before any SQL is returned.
            stSQL.AppendLine("SET DECIDE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' Only this certification's rows can change, and the IN clause below narrows them
            ' further.
            stSQL.AppendLine("WHERE CERTIFICATION_ID = '" + clsDBCommon.RpKg(dCertificationID) + "'")
            ' The subquery keeps a T_SHINSEIINFO row only when its SCHOOL_SERIAL_NUMBER matches a
            ' T_STATE_MANAGE row of the current session's prefecture, school type, school, course
            ' and year. Rows of the same certification that belong to another school or year keep
            ' their DECIDE_DAY.
            stSQL.AppendLine("AND SCHOOL_SERIAL_NUMBER IN ")
            stSQL.AppendLine("( ")
            stSQL.AppendLine("  SELECT ")
            stSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            stSQL.AppendLine("  FROM ")
            stSQL.AppendLine("    T_SHINSEIINFO ")
            stSQL.AppendLine("  INNER JOIN ")
            stSQL.AppendLine("    T_STATE_MANAGE ")
            stSQL.AppendLine("  ON ")
            stSQL.AppendLine("    T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            stSQL.AppendLine("  WHERE T_SHINSEIINFO.CERTIFICATION_ID = '" + clsDBCommon.RpKg(dCertificationID) + "' ")
            stSQL.AppendLine("    AND T_STATE_MANAGE.TDFK_ID = '" + clsDefine._strTDFKCode + "' ")
            stSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_SYU = '" + clsDefine._strSchoolShu + "' ")
            stSQL.AppendLine("    AND T_STATE_MANAGE.SCHOOL_ID = '" + clsDefine._strSchoolCode + "' ")
            stSQL.AppendLine("    AND T_STATE_MANAGE.COURSE = '" + clsDefine._strSchoolCource + "' ")
            ' The processing year is an Integer on clsDefine but is compared as a quoted string,
            ' the same form CreateSQL_InsertSt writes into TARGET_YEAR.
            stSQL.AppendLine("    AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            ' '01' is the SYORI_KBN value that CreateSQL_InsertSt writes, so rows inserted by that
            ' builder are the ones this update can reach.
            stSQL.AppendLine("    AND T_STATE_MANAGE.SYORI_KBN = '01' ")
            stSQL.AppendLine(") ")

            strSQL = stSQL.ToString()

        Catch ex As Exception

            ' The exception goes on to the caller unchanged in type; the caller gets no partial
            ' SQL.
            Throw ex

        Finally

            '-------------------------------------------------------------------------------
            ' 終了ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_UpdateNoticeDay：終了")

        End Try

        ' strSQL is only reached after the Try block has assigned it, because every failure path
        ' rethrows.
        Return strSQL

    End Function

    ''' <summary>
    ''' 文書番号を更新
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateBunsyoBangou( _
               ByVal dCertificationID As String, _
               ByVal status As String) As String

        'SQL文
        Dim strSQL As String

        Try
            '-------------------------------------------------------------------------------
            ' 開始ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_UpdateBunsyoBangou：開始")


            Dim stSQL As New StringBuilder

            '-------------------------------------------------------------------------------
            ' SQL生成
            '-------------------------------------------------------------------------------
            '共通部分
            stSQL.AppendLine("UPDATE T_JKSDAITYO_BASE ")

            ' Exactly "2" selects the OK branch; any other value, including Nothing or an empty
            ' string, falls into the NG branch. For example, "2" yields SET CBUNSYO_NO_OK = '…',
            ' CERTIFICATE_DAY = <date>, while "1" yields SET CBUNSYO_NO_NG = '…', CERTIFICATE_DAY
            ' = NULL.
            If status = "2" Then
                ' Each branch sets only its own document-number column, so the other number column
                ' keeps whatever value it already held.
                stSQL.AppendLine("SET CBUNSYO_NO_OK = '" + clsDBCommon.RpKg(txtCBunSyoNoOk.Text) + "' ")
                stSQL.AppendLine(", CERTIFICATE_DAY = " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            Else
                ' The certificate date picker is not read on this path, so an invalid certificate
                ' date there cannot make the NG update fail.
                stSQL.AppendLine("SET CBUNSYO_NO_NG = '" + clsDBCommon.RpKg(txtCBunSyoNoNg.Text) + "' ")
                stSQL.AppendLine(", CERTIFICATE_DAY = NULL")
            End If

            ' T_JKSDAITYO_BASE is keyed here by certification ID alone. Unlike the notice-day
            ' update, no school or year filter limits which rows change.
            stSQL.AppendLine("WHERE CERTIFICATION_ID = '" + clsDBCommon.RpKg(dCertificationID) + "'")

            strSQL = stSQL.ToString()

        Catch ex As Exception

            Throw ex

        Finally

            '-------------------------------------------------------------------------------
            ' 終了ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_UpdateBunsyoBangou：終了")

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' 申請情報テーブル通番最大値を取得
    ''' </summary>
    ''' <param name="dCertificationID">認定ID</param>
    ''' <returns>申請情報テーブル通番最大値</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoMaxGet( _
               ByVal dCertificationID As String) As String

        'SQL文
        Dim strSQL As String

        ' Trace entries for this builder carry the label CreateSQL_CorrectMaxGet rather than the
        ' function's own name.
        Try
            '-------------------------------------------------------------------------------
            ' 開始ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_CorrectMaxGet：開始")


            Dim stSQL As New StringBuilder

            '-------------------------------------------------------------------------------
            ' SQL生成
            '-------------------------------------------------------------------------------
            '共通部分

            stSQL.AppendLine("SELECT ifnull(  max( SERIAL_NUMBER ) , 0 ) as SERIAL_MAX ")
            ' ifnull turns the NULL that max returns over zero rows into 0. For example, serials 1
            ' and 3 give SERIAL_MAX = 3, and a certification with no rows gives 0.
            stSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            stSQL.AppendLine("WHERE  CERTIFICATION_ID = '" + clsDBCommon.RpKg(dCertificationID) + "' ")

            strSQL = stSQL.ToString()

        Catch ex As Exception

            Throw ex

        Finally

            '-------------------------------------------------------------------------------
            ' 終了ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_CorrectMaxGet：終了")

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' 申請情報テーブル削除 - 届出辞退の申請情報を削除する 
    ''' </summary>
    ''' <param name="dtCretificationID">認定ID</param>
    ''' <returns>削除用sql</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_ShinseiInfoDelete(ByVal dtCretificationID As String) As String
        'SQL文
        Dim strSQL As String

        Try
            '-------------------------------------------------------------------------------
            ' 開始ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_ShinseiInfoDelete：開始")


            Dim stSQL As New StringBuilder

            '-------------------------------------------------------------------------------
            ' SQL生成
            '-------------------------------------------------------------------------------
            '共通部分

            stSQL.AppendLine("DELETE ")
            stSQL.AppendLine("FROM   T_SHINSEIINFO  ")
            stSQL.AppendLine("WHERE  CERTIFICATION_ID = '" + clsDBCommon.RpKg(dtCretificationID) + "' ")
            ' The two T_SHINSEIINFO insert builders in this file write STATUS as '2', so rows they
            ' create for this certification are among those this delete can remove.
            stSQL.AppendLine("AND    STATUS = 2 ")

            strSQL = stSQL.ToString()

        Catch ex As Exception

            Throw ex

        Finally

            '-------------------------------------------------------------------------------
            ' 終了ログ
            '-------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]CreateSQL_ShinseiInfoDelete：終了")

        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 届出情報テーブル登録 
    ''' </summary>
    ''' <returns>挿入用sql</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSt() As String

        ' This builder and the three insert builders after it write no trace log, unlike the
        ' builders above.
        Dim strSQL As String

        Try
            Dim stSQL As New StringBuilder

            '共通部分
            stSQL.AppendLine("")
            ' Most values come from clsDefine session state and form fields rather than from
            ' parameters, so this builder yields one state row per school, course, year and
            ' iSinseiNo.
            stSQL.AppendLine("INSERT INTO T_STATE_MANAGE ")
            stSQL.AppendLine("(")
            stSQL.AppendLine("  TDFK_ID ")
            stSQL.AppendLine(" ,SCHOOL_SYU ")
            stSQL.AppendLine(" ,SCHOOL_ID ")
            stSQL.AppendLine(" ,COURSE ")
            stSQL.AppendLine(" ,TARGET_YEAR ")
            stSQL.AppendLine(" ,SERIAL_NUMBER ")
            stSQL.AppendLine(" ,DELETE_FLG ")
            stSQL.AppendLine(" ,SYORI_KBN ")
            stSQL.AppendLine(" ,MODIFY_TIMES ")
            stSQL.AppendLine(" ,STATUS ")
            stSQL.AppendLine(" ,SHINSEI_CSV_FILE_NAME ")
            stSQL.AppendLine(" ,SHINSA_CSV_FILE_NAME ")
            stSQL.AppendLine(" , CREATE_DATE ")
            stSQL.AppendLine(" , CREATE_USER_ID ")
            stSQL.AppendLine(" , UPDATE_DATE ")
            stSQL.AppendLine(" , UPDATE_USER_ID ")
            stSQL.AppendLine(" ) ")
            stSQL.AppendLine("VALUES ")
            stSQL.AppendLine(" ( ")
            stSQL.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            ' School code and course are inserted as they stand. The prefecture and school-type
            ' values above go through RpKg.
            stSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            stSQL.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            stSQL.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            ' SERIAL_NUMBER is written unquoted. It is the number the T_SHINSEIINFO inserts store
            ' as SCHOOL_SERIAL_NUMBER, and the join in CreateSQL_UpdateNoticeDay relies on that
            ' pairing.
            stSQL.AppendLine(" ," & iSinseiNo.ToString())
            stSQL.AppendLine(" ,0 ")
            ' SYORI_KBN '01' is the value the notice-day update filters on.
            stSQL.AppendLine(" ,'01' ")
            ' MODIFY_TIMES takes the form field iModifyNo, quoted as text, and STATUS on the next
            ' line is fixed at '2'.
            stSQL.AppendLine(" ,'" & iModifyNo.ToString() & "' ")
            stSQL.AppendLine(" ,'2' ")
            stSQL.AppendLine(" ,'" & clsDBCommon.RpKg(strInCsvName) & "'")
            stSQL.AppendLine(" ,'" & clsDBCommon.RpKg(strOutCsvName) & "'")
            ' Both the created and updated stamps use the database's local clock when the
            ' statement runs, not the time the SQL string was built.
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ) ")

            strSQL = stSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' 届出情報テーブル登録 
    ''' </summary>
    ''' <param name="dtRow">説明</param>
    ''' <returns>挿入用sql</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSk(ByVal dtRow As DataRow, _
                                                  ByVal iSerialNo As Integer) As String

        ' dtRow must contain CERTIFICATION_ID, APPLY_DAY, CERTIFICATE_STATUS and REASON. Item
        ' throws if a column is missing, and CDate throws if APPLY_DAY cannot be read as a date.
        Dim strSQL As String

        Try
            Dim stSQL As New StringBuilder

            '共通部分
            stSQL.AppendLine("")
            ' The values list below must stay in the same order as this column list, since the
            ' statement has no other pairing of columns to values.
            stSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stSQL.AppendLine("(")
            stSQL.AppendLine("  CERTIFICATION_ID ")
            stSQL.AppendLine(" ,SERIAL_NUMBER ")
            stSQL.AppendLine(" ,DELETE_FLG ")
            stSQL.AppendLine(" ,APPLY_KUBUN ")
            stSQL.AppendLine(" ,START_YM ")
            stSQL.AppendLine(" ,APPLY_DAY ")
            stSQL.AppendLine(" ,DECIDE_DAY ")
            stSQL.AppendLine(" ,STATUS ")
            stSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stSQL.AppendLine(" , SETVALUE ") '所見
            stSQL.AppendLine(" , REASON ")
            stSQL.AppendLine(" , CREATE_DATE ")
            stSQL.AppendLine(" , CREATE_USER_ID ")
            stSQL.AppendLine(" , UPDATE_DATE ")
            stSQL.AppendLine(" , UPDATE_USER_ID ")
            stSQL.AppendLine(" ) ")
            stSQL.AppendLine("VALUES ")
            stSQL.AppendLine(" ( ")
            stSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' SERIAL_NUMBER comes from the iSerialNo parameter, not from dtRow.
            stSQL.AppendLine(" , " & iSerialNo)
            stSQL.AppendLine(" ,0 ")
            stSQL.AppendLine(" ,'01' ")
            ' START_YM is derived from the row's APPLY_DAY via clsCommon.funcStMonthFirst.
            ' APPLY_DAY is then filled from the form's application-date picker, not from the row.
            stSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate((dtRow.Item("APPLY_DAY").ToString())))))
            stSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpSinseibi.ToString()), "yyyy/MM/dd")))
            ' DECIDE_DAY is taken from the same notice-date picker that CreateSQL_UpdateNoticeDay
            ' uses, so a later notice-day update overwrites it consistently.
            stSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            stSQL.AppendLine(" ,'2' ")
            ' SCHOOL_SERIAL_NUMBER is the form field iSinseiNo, which ties this row to the
            ' T_STATE_MANAGE row from CreateSQL_InsertSt.
            stSQL.AppendLine(" , " & iSinseiNo)
            ' The row's CERTIFICATE_STATUS is stored in SETVALUE.
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS")) & "' ") ' 所見
            stSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ) ")

            strSQL = stSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 届出情報テーブル登録 
    ''' </summary>
    ''' <param name="dtRow">説明</param>
    ''' <returns>挿入用sql</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoSy(ByVal dtRow As DataRow, _
                                                  ByVal iSerialNo As Integer) As String

        ' This builder matches the one above except for APPLY_KUBUN '04' and the extra SETVALUE5
        ' column fixed at '1'. It also lists its columns in a different order.
        Dim strSQL As String

        Try
            Dim stSQL As New StringBuilder

            '共通部分
            stSQL.AppendLine("")
            ' In this column list, DECIDE_DAY comes before the audit stamps and APPLY_DAY after
            ' them, so the values below follow that same order.
            stSQL.AppendLine("INSERT INTO T_SHINSEIINFO ")
            stSQL.AppendLine("(")
            stSQL.AppendLine("  CERTIFICATION_ID ")
            stSQL.AppendLine(" ,SERIAL_NUMBER ")
            stSQL.AppendLine(" ,DELETE_FLG ")
            stSQL.AppendLine(" ,APPLY_KUBUN ")
            stSQL.AppendLine(" ,START_YM ")
            stSQL.AppendLine(" ,STATUS ")
            stSQL.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            stSQL.AppendLine(" ,DECIDE_DAY ") '決定日
            stSQL.AppendLine(" , CREATE_DATE ")
            stSQL.AppendLine(" , CREATE_USER_ID ")
            stSQL.AppendLine(" , UPDATE_DATE ")
            stSQL.AppendLine(" , UPDATE_USER_ID ")
            stSQL.AppendLine(" ,APPLY_DAY ")
            stSQL.AppendLine(" , SETVALUE ") '所見
            stSQL.AppendLine(" , SETVALUE5 ") '不開始・廃止
            stSQL.AppendLine(" , REASON ")
            stSQL.AppendLine(" ) ")
            stSQL.AppendLine("VALUES ")
            stSQL.AppendLine(" ( ")
            stSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            stSQL.AppendLine(" , " & iSerialNo)
            stSQL.AppendLine(" ,0 ")
            stSQL.AppendLine(" ,'04' ") '認定区分
            stSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate((dtRow.Item("APPLY_DAY").ToString())))))

            '１．未処理 ２．不認定（学校があらかじめセットしている）
            stSQL.AppendLine(" ,'2' ")
            stSQL.AppendLine(" , " & iSinseiNo)
            ' This value fills DECIDE_DAY and the application-date value further down fills
            ' APPLY_DAY, matching their positions in the column list.
            stSQL.AppendLine(" ," + clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" , " & clsCommon.funcCnvDateToDBDate(Format(CDate(dtpSinseibi.ToString()), "yyyy/MM/dd")))
            ' As in the other insert, CERTIFICATE_STATUS goes into SETVALUE, and the REASON column
            ' is copied straight from the row.
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS")) & "' ") ' 所見
            stSQL.AppendLine(" , '1' ") '不開始・廃止
            stSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow.Item("REASON")) & "' ")
            stSQL.AppendLine(" ) ")

            strSQL = stSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL
    End Function


#End Region

#Region "授業料徴収の台帳関連テーブル"

    ''' <summary>
    ''' 授業料徴収の台帳関連テーブル登録 
    ''' </summary>
    ''' <param name="dtRow">説明</param>
    ''' <returns>挿入用sql</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSyunyu(ByVal dtRow As DataRow, _
                                            ByVal iSerialNo As Integer) As String

        ' Copies one income record from dtRow into T_JKSDAITYO_SYUNYU under the given serial.
        ' Every column named in the values list must exist in dtRow, or Item throws.
        Dim strSQL As String

        Try
            Dim stSQL As New StringBuilder


            '共通部分
            stSQL.AppendLine("")
            ' The column list and values list must stay in step. In particular, the audit stamps
            ' sit between INCOME_KIKAN and SHINSEI_SHINAI_FLG in both lists.
            stSQL.AppendLine("INSERT INTO T_JKSDAITYO_SYUNYU ")
            stSQL.AppendLine("(")
            stSQL.AppendLine("  CERTIFICATION_ID ")
            stSQL.AppendLine(" ,SERIAL_NUMBER ")
            stSQL.AppendLine(" ,DELETE_FLG ")
            stSQL.AppendLine(" ,KIKAN_KBN ")
            stSQL.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            stSQL.AppendLine(" ,GUARDIAN_1_INCOME ")
            stSQL.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            stSQL.AppendLine(" ,GUARDIAN_2_INCOME ")
            stSQL.AppendLine(" ,KASAN_KBN ")
            stSQL.AppendLine(" ,TARGET_YEAR ")
            stSQL.AppendLine(" ,INCOME_KIKAN ")
            stSQL.AppendLine(" ,CREATE_DATE ")
            stSQL.AppendLine(" ,CREATE_USER_ID ")
            stSQL.AppendLine(" ,UPDATE_DATE ")
            stSQL.AppendLine(" ,UPDATE_USER_ID ")
            stSQL.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            stSQL.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            stSQL.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            stSQL.AppendLine(" ) ")
            stSQL.AppendLine("VALUES ")

            stSQL.AppendLine(" ( ")
            stSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) & "' ")
            ' Unlike the other inserts, the serial number is quoted and passed through RpKg, so it
            ' goes in as a text literal.
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            stSQL.AppendLine(" , 0 ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) & "' ")
            ' TARGET_YEAR comes from the source row here, not from the session year on clsDefine
            ' used for T_STATE_MANAGE.
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("INCOME_KIKAN")) & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            stSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' The last three values are copied from dtRow the same way as the guardian and period
            ' columns above.
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) & "' ")
            stSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) & "' ")
            stSQL.AppendLine(" ) ")

            strSQL = stSQL.ToString()

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL

    End Function


#End Region

End Class
