' Builds the SQL that fills and clears this form's work tables: W_SHINSEIINFO, W_JKSDAITYO_BASE,
' _SYUNYU, _STATE, _KASAN and _DETAIL. The values come from DataRows, the certificate date picker
' and the shared user and school settings in clsDefine. Each CreateSQL_ function only returns text
' and executes nothing. DeleteWorkTable is the one method here that opens the database: it empties
' five work tables in a single transaction. Values are concatenated into the statements, with text
' values passed through clsDBCommon.RpKg and wrapped in quotes. CreateSQL_InsertWorkDaityouBase
' requires that dstData's T_JKSDAITYO_SYUNYU table already holds a row with the same certification
' ID.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel

Imports KSS3.clsCommon

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

    'テーブル

    '----------------------------------------------------------------------------------------------------
    '****ローカル変数****
    '----------------------------------------------------------------------------------------------------

    'サーバファイルのフルパス

    '----------------------------------------------------------------------------------------------------
    '****内部関数****
    '----------------------------------------------------------------------------------------------------


    ''' <summary>
    ''' CreateSQL_ShinseiInfoDelete：SQL文生成処理【申請情報削除】
    ''' </summary>
    ''' <param name="dtCretificationID"></param>
    ''' <returns>生成したSQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_WorkShinseiInfoDelete(ByVal dtCretificationID As String) As String

        ' The trace log is written once at the start and again in Finally, so the closing entry
        ' appears even when an exception is rethrown. Both entries use the label
        ' CreateSQL_ShinseiInfoDelete, so search the log for that text.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]" &
                                                                  "CreateSQL_ShinseiInfoDelete：開始", Nothing)

            ' The statement is built across several lines, and the DELETE and FROM fragments each
            ' carry trailing spaces so that the keywords stay separated.
            Dim sb As New Text.StringBuilder()

            sb.AppendLine("DELETE ")
            sb.AppendLine("FROM   W_SHINSEIINFO  ")
            ' The ID is embedded as a quoted string literal after RpKg, so the comparison is
            ' against text.
            sb.AppendLine("WHERE  CERTIFICATION_ID = '" & _
                           clsDBCommon.RpKg(dtCretificationID) & "' ")
            ' Limits the delete to rows with STATUS 1. Both insert builders below write STATUS
            ' '1', so this targets the rows they create and leaves rows with other statuses in
            ' place.
            sb.AppendLine("AND    STATUS = 1 ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]" &
                                                                  "CreateSQL_ShinseiInfoDelete：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' 「CreateSQL_InsertWorkSinseiInfoSk」処理を行う
    ''' </summary>
    ''' <param name="dtRow">Dataテーブル</param>
    ''' <param name="iSerialNo">シリアル番号</param>
    ''' <param name="iSchoolSerialNo">学校マスタ情報.シリアル番号</param>
    ''' <returns>生成したSQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkSinseiInfoSk(ByVal dtRow As DataRow, _
                                         ByVal iSerialNo As Integer, _
                                         ByVal iSchoolSerialNo As Integer) As String

        ' No trace logging here, unlike the delete builder. Any conversion error is rethrown to
        ' the caller unchanged in type.
        Try

            Dim sb As New Text.StringBuilder

            ' The empty AppendLine starts the statement with a line break, so its text begins on a
            ' fresh line if a caller joins several statements together.
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO W_SHINSEIINFO ")
            sb.AppendLine("(")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine(" ,SERIAL_NUMBER ")
            sb.AppendLine(" ,DELETE_FLG ")
            sb.AppendLine(" ,APPLY_KUBUN ")
            sb.AppendLine(" ,START_YM ")
            sb.AppendLine(" ,APPLY_DAY ")
            sb.AppendLine(" ,STATUS ")
            ' In this builder APPLY_DAY comes before STATUS. The VALUES list below keeps that same
            ' order, which differs from the Sy variant, so edit each pair of lists together.
            sb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            '↑↑2014/10/07 ADD END
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' The serial number is appended unquoted as an integer literal; the school serial at
            ' 101 is handled the same way.
            sb.AppendLine(" , " & iSerialNo)
            sb.AppendLine(" ,0 ")
            ' APPLY_KUBUN is the fixed text '01'. Apart from column order, this is the only value
            ' that differs from CreateSQL_InsertWorkSinseiInfoSy, which writes '04'.
            sb.AppendLine(" ,'01' ")
            ' START_YM is derived from the row's APPLY_DAY. The value goes through ToString and
            ' then CDate, so a DBNull or empty value becomes "" and CDate throws
            ' InvalidCastException. The result of funcCnvDateToDBDate is appended without quotes,
            ' so any quoting must come from that function.
            sb.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString))))
            ' APPLY_DAY is taken from the form's dtpCertificateDay text rather than from the row.
            ' It is parsed with CDate and reformatted as yyyy/MM/dd before conversion, so whatever
            ' format the picker displays is normalised first.
            sb.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            ' STATUS '1' is the value that CreateSQL_WorkShinseiInfoDelete filters on.
            sb.AppendLine(" ,'1' ")
            sb.AppendLine(" , " & iSchoolSerialNo)
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The current user ID from clsDefine._strUserID fills both the creator and the updater
            ' columns.
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '↑↑2014/10/07 ADD END
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 「CreateSQL_InsertWorkSinseiInfoSy」処理を行う
    ''' </summary>
    ''' <param name="dtRow">Dataテーブル</param>
    ''' <param name="iSerialNo">シリアル番号</param>
    ''' <param name="iSchoolSerialNo">学校マスタ情報.シリアル番号</param>
    ''' <returns>生成したSQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkSinseiInfoSy(ByVal dtRow As DataRow, _
                                         ByVal iSerialNo As Integer, _
                                         ByVal iSchoolSerialNo As Integer) As String

        Try

            Dim sb As New Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("INSERT INTO W_SHINSEIINFO ")
            sb.AppendLine("(")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine(" ,SERIAL_NUMBER ")
            sb.AppendLine(" ,DELETE_FLG ")
            sb.AppendLine(" ,APPLY_KUBUN ")
            sb.AppendLine(" ,START_YM ")
            sb.AppendLine(" ,STATUS ")
            sb.AppendLine(" ,SCHOOL_SERIAL_NUMBER ")
            ' Here APPLY_DAY is the last data column, after SCHOOL_SERIAL_NUMBER. Its value
            ' therefore sits at 161, after iSchoolSerialNo, so the two lists must stay in step.
            sb.AppendLine(" ,APPLY_DAY ")
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            '↑↑2014/10/07 ADD END
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" , " & iSerialNo)
            sb.AppendLine(" ,0 ")
            ' APPLY_KUBUN '04' is what separates these rows from the '01' rows written by the Sk
            ' builder; the STATUS and date handling are the same.
            sb.AppendLine(" ,'04' ")
            sb.AppendLine(" , " & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow("APPLY_DAY").ToString))))
            sb.AppendLine(" ,'1' ")
            sb.AppendLine(" , " & iSchoolSerialNo)
            ' As in the Sk builder, the application date comes from dtpCertificateDay, not from
            ' the row.
            sb.AppendLine(" , " & funcCnvDateToDBDate(Format(CDate(dtpCertificateDay.Text), "yyyy/MM/dd")))
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '↑↑2014/10/07 ADD END
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds one INSERT into W_JKSDAITYO_SYUNYU from a row of guardian-income data, using a serial
    ''' number supplied by the caller. Apart from DELETE_FLG and the audit timestamps, every value
    ''' is written as a quoted text literal.
    ''' </summary>
    Private Function CreateSQL_InsertWorkSyunyu(ByVal dtRow As DataRow, _
                                             ByVal iSerialNo As Integer) As String
        Try

            Dim sb As New Text.StringBuilder

            '***********************************
            '保護者の収入タブに入力された情報
            '***********************************
            sb.AppendLine("")
            ' There are eighteen columns, and the VALUES list below follows the same order.
            sb.AppendLine("INSERT INTO W_JKSDAITYO_SYUNYU ")
            sb.AppendLine("(")
            sb.AppendLine("  CERTIFICATION_ID ")
            sb.AppendLine(" ,SERIAL_NUMBER ")
            sb.AppendLine(" ,DELETE_FLG ")
            sb.AppendLine(" ,KIKAN_KBN ")
            sb.AppendLine(" ,GUARDIAN_1_KAKUNIN ")
            sb.AppendLine(" ,GUARDIAN_1_INCOME ")
            sb.AppendLine(" ,GUARDIAN_2_KAKUNIN ")
            sb.AppendLine(" ,GUARDIAN_2_INCOME ")
            sb.AppendLine(" ,KASAN_KBN ")
            sb.AppendLine(" ,TARGET_YEAR ")
            sb.AppendLine(" ,INCOME_KIKAN ")
            sb.AppendLine(" ,CREATE_DATE ")
            sb.AppendLine(" ,CREATE_USER_ID ")
            sb.AppendLine(" ,UPDATE_DATE ")
            sb.AppendLine(" ,UPDATE_USER_ID ")
            sb.AppendLine(" ,SHINSEI_SHINAI_FLG ")
            sb.AppendLine(" ,GUARDIAN_1_INCOME_2 ")
            sb.AppendLine(" ,GUARDIAN_2_INCOME_2 ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            ' Unlike the W_SHINSEIINFO builders, the serial number is passed through RpKg and
            ' quoted. It is therefore sent as text, and the column's SQLite affinity decides how
            ' it is stored.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(iSerialNo) & "' ")
            sb.AppendLine(" , 0 ")
            ' Every field name read here must exist in the row's table, or the DataRow indexer
            ' throws ArgumentException and the statement is not built.
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KIKAN_KBN")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_KAKUNIN")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_KAKUNIN")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("INCOME_KIKAN")) & "' ")
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '↑↑2014/10/07 ADD END
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SHINSEI_SHINAI_FLG")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_1_INCOME_2")) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("GUARDIAN_2_INCOME_2")) & "' ")
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 受給資格基本情報ー保存用SQL文生成処理
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertWorkDaityouBase(ByVal dtRow As DataRow) As String
        Try

            Dim sb As New Text.StringBuilder
            '加算区分
            Dim kasan As String
            Dim dtFilter() As DataRow

            Dim strSql As String

            ' Finds the income rows for the same certificate in dstData's T_JKSDAITYO_SYUNYU
            ' table. Single quotes in the ID are doubled so that the DataTable.Select filter
            ' expression stays valid.
            dtFilter = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString().Replace("'", "''") & "'")
            ' Only the first match is used. If there is no income row, dtFilter(0) throws
            ' IndexOutOfRangeException, so the income data must be loaded first. This kasan value
            ' is passed to ConvAllowDBData for three amounts: PLAN_PAY_AMOUNT and PLAN_BASE_AMOUNT
            ' with third argument 0, and PLAN_ADD_AMOUNT with 1.
            kasan = dtFilter(0)("KASAN_KBN").ToString()

            sb.AppendLine("INSERT INTO W_JKSDAITYO_BASE")
            sb.AppendLine("(")
            sb.AppendLine(" CERTIFICATION_ID ")
            sb.AppendLine(" ,NAME ")
            sb.AppendLine(" ,NAME_KANA ")
            sb.AppendLine(" ,BIRTHDAY ")
            sb.AppendLine(" ,ADDRESS ")
            sb.AppendLine(" ,COURSE ")
            sb.AppendLine(" ,APPLY_DAY ")
            sb.AppendLine(" ,FEES ")
            sb.AppendLine(" ,REDUCE_AMOUNT ")
            sb.AppendLine(" ,PLAN_PAY_AMOUNT ")
            sb.AppendLine(" ,ZANKIKAN ")
            sb.AppendLine(" ,BIKOU ")
            sb.AppendLine(" ,SCHOOL_SYU ")
            sb.AppendLine(" ,SCHOOL_ID ")
            sb.AppendLine(" ,DELETE_FLG ")

            sb.AppendLine(" ,CREDIT_FLAG ")
            sb.AppendLine(" ,REGISTER_ID ")
            sb.AppendLine(" ,CERTIFICATE_STATUS ")
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            '↑↑2014/10/07 ADD END

            sb.AppendLine(" , PLAN_BASE_AMOUNT ")
            sb.AppendLine(" , PLAN_ADD_AMOUNT ")
            sb.AppendLine(" , START_DT ")
            sb.AppendLine(" , CERTIFICATION_ID_FLG ")

            ' There are 26 columns, and the VALUES list supplies 26 values in the same order.
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")

            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")
            ' BIRTHDAY and APPLY_DAY are passed to funcCnvDateToDBDate as raw strings. Unlike
            ' START_DT, they get no CDate parse or month adjustment first.
            sb.AppendLine(" ," & funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString))
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")
            sb.AppendLine(" ," & funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString))

            ' Numeric amounts go through funcCnvToDBData and are appended unquoted, so that
            ' function's output forms the whole literal.
            sb.AppendLine(" ," & funcCnvToDBData(dtRow("FEES")))
            sb.AppendLine(" ," & funcCnvToDBData(dtRow("REDUCE_AMOUNT")))
            '予定支払額
            sb.AppendLine(" ," & funcCnvToDBData(ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString, kasan, 0, "")))

            ' ZANKIKAN is converted the same way as the other amounts. BIKOU, which follows, is
            ' quoted text.
            sb.AppendLine(" ," & funcCnvToDBData(dtRow("ZANKIKAN")))
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            ' The school type and school ID come from the shared clsDefine settings, not from the
            ' row, so every inserted row gets the current session's school.
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")

            sb.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            ' DELETE_FLG and CREDIT_FLAG are both fixed at 0; CERTIFICATE_STATUS at 317 is fixed
            ' at 1.
            sb.AppendLine(" ,0 ")
            sb.AppendLine(" ,0 ")
            sb.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID")) & "' ")
            sb.AppendLine(" ,1 ")
            '↓↓2014/10/07 ADD BEGIN
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            '↑↑2014/10/07 ADD END

            '加算前　授業料計

            sb.AppendLine(" ," & funcCnvToDBData(ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString, kasan, 0, "")))
            '加算後　授業料計
            sb.AppendLine(" ," & funcCnvToDBData(ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString, kasan, 1, "")))


            ' START_DT must hold a parseable date. An empty or DBNull value becomes "", and CDate
            ' throws before funcStMonthFirst runs.
            sb.AppendLine(" ," & funcCnvDateToDBDate(funcStMonthFirst(CDate(dtRow("START_DT").ToString))))
            ' ToString turns a DBNull flag into an empty string before conversion.
            sb.AppendLine(" ," & funcCnvToDBData(dtRow("CERTIFICATION_ID_FLG").ToString()))

            sb.AppendLine(" ) ")

            strSql = sb.ToString()

            Return strSql

        Catch ex As Exception
            Throw ex
        End Try
    End Function





    ''' <summary>
    ''' CreateSQL_IncWorkJyuState:SQL文生成処理
    ''' 　受給資格状況ワーク挿入
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncWorkJyuState(ByVal dtRow As DataRow) As String
        Try
            Dim sb As New Text.StringBuilder
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO W_JKSDAITYO_STATE")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            ' Emits the column names JUKYU_STATE_1 to JUKYU_STATE_12. The values loop at 383 uses
            ' the same range, so column n always receives the row's JUKYU_STATE_n.
            For i As Integer = 1 To 12
                sb.AppendLine(" , JUKYU_STATE_" & i.ToString())
            Next
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' ToString before RpKg turns DBNull into an empty string, so a missing value is stored
            ' as '' rather than NULL. The same applies to each monthly state below.
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            ' DELETE_FLG is fixed at 0 for the new row.
            sb.AppendLine(" , 0 ")
            For i As Integer = 1 To 12
                sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("JUKYU_STATE_" & i.ToString()).ToString()) & "' ")
            Next
            sb.AppendLine(" ) ")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' CreateSQL_IncWorkJyuKasan:SQL文生成処理
    ''' 　受給資格加算区分ワーク挿入
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncWorkJyuKasan(ByVal dtRow As DataRow) As String
        Try
            Dim sb As New Text.StringBuilder
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO W_JKSDAITYO_KASAN")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            ' Names KASAN_KBN_1 to KASAN_KBN_12. The loop at 427 fills them in the same order, so
            ' the column for month n gets the row's value for n.
            For i As Integer = 1 To 12
                sb.AppendLine(" , KASAN_KBN_" & i.ToString())
            Next
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,0 ")
            For i As Integer = 1 To 12
                ' Each monthly value is quoted text after ToString and RpKg, so an empty value is
                ' stored as ''.
                sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & i.ToString()).ToString()) & "' ")
            Next
            sb.AppendLine(" ) ")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' CreateSQL_IncWorkJyuDtl:SQL文生成処理
    ''' 　受給資格明細ワーク挿入
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_IncWorkJyuDtl(ByVal dtRow As DataRow) As String
        Try
            Dim sb As New Text.StringBuilder
            ' A single counter serves both loops, so every column-list loop has a matching values
            ' loop over the same range.
            Dim i As Integer
            sb.AppendLine("")
            sb.AppendLine("INSERT INTO W_JKSDAITYO_DETAIL ")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            ' Each month adds five columns. With 7 fixed columns and 5 totals, the list has 7 + 60
            ' + 5 = 72 columns.
            For i = 1 To 12
                sb.AppendLine(" , FEES_AMOUNT_" & i.ToString())
                sb.AppendLine(" , REDUCE_AMOUNT_" & i.ToString())
                sb.AppendLine(" , PAY_AMOUNT_" & i.ToString())
                sb.AppendLine(" , ADD_AMOUNT_" & i.ToString())
                sb.AppendLine(" , TOTAL_AMOUNT_" & i.ToString())
            Next
            sb.AppendLine(" , FEES_TOTAL ")
            sb.AppendLine(" , REDUCE_TOTAL ")
            sb.AppendLine(" , PAY_TOTAL ")
            sb.AppendLine(" , ADD_TOTAL ")
            sb.AppendLine(" , ALL_TOTAL ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString()) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString()) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,0 ")
            ' Values run month by month in the order FEES, REDUCE, PAY, ADD, TOTAL, matching the
            ' column loop at 459. Changing either loop alone would shift every later value into
            ' the wrong column.
            For i = 1 To 12
                sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_" & i.ToString())))
                sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & i.ToString())))
                sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_" & i.ToString())))
                sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_" & i.ToString())))
                sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & i.ToString())))
            Next
            ' The five totals are read from the row as given; this builder does not sum the
            ' monthly amounts.
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ALL_TOTAL")))
            sb.AppendLine(" ) ")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' ワークテーブルをクリアする
    ''' </summary>
    ''' <param/>
    ''' <returns>処理終了コード</returns>
    ''' <remarks></remarks>
    Private Function DeleteWorkTable() As Boolean

        ' This stays False unless every delete and the commit succeed, so the caller can tell from
        ' the result whether the tables were cleared.
        Dim pblnRet As Boolean = False

        ' Using disposes the connection object once the Finally block has closed it.
        Using clsDBClass As New clsDBCommon

            Try

                ' Opens the database file at strSchoolFile.
                clsDBClass.Open(strSchoolFile)

                'トランザクション制御開始
                clsDBClass.BeginTransaction()

                'Work受講料テーブルデータの削除処理
                clsDBClass.Execute("DELETE FROM W_JKSDAITYO_BASE")
                ' Each of the five work tables is emptied completely, with no WHERE clause, inside
                ' one transaction. W_SHINSEIINFO is not touched here; the SQL from
                ' CreateSQL_WorkShinseiInfoDelete removes only its STATUS 1 rows.
                clsDBClass.Execute("DELETE FROM W_JKSDAITYO_SYUNYU")
                clsDBClass.Execute("DELETE FROM W_JKSDAITYO_DETAIL")
                clsDBClass.Execute("DELETE FROM W_JKSDAITYO_KASAN")
                clsDBClass.Execute("DELETE FROM W_JKSDAITYO_STATE")

                'コミット
                clsDBClass.Commit()

                ' Set only after Commit returns, so a failure at any step leaves the result False.
                pblnRet = True

            Catch exp As Exception

                ' The exception is logged and not rethrown, so callers see only the False result.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", exp)

                ' Rolling back undoes any deletes that already ran, so the tables are either all
                ' cleared or left as they were.
                clsDBClass.Rollback()

            Finally

                ' Close runs on both the success path and the failure path.
                clsDBClass.Close()

            End Try

        End Using

        ' True means all five tables were committed empty; False means the error was logged and
        ' the transaction rolled back.
        Return pblnRet

    End Function

End Class
