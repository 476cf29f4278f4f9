' Builds and checks the working data for the registration screen and writes a student CSV from it.
' InitMakeTable replaces the shared dstData with eight empty tables shaped from the school
' database file. The SQL builders produce SELECT statements whose results fit those tables.
' chkParam checks the loaded base rows and, in display mode (bDispFlg), calls DuplicateDataSearch,
' which compares them with data read from strSchoolFile and marks a match with STATUS 2.
' CsvOutTempStudent joins base and income rows into CSV lines, so InitMakeTable must run before
' any method that indexes dstData.Tables by name.
Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

#Region "定数宣言"

#End Region

#Region "変数宣言"

#End Region

#Region "Subルーチン宣言"

#Region "CSV出力・再出力"

    ''' <summary>
    ''' [機能]収入認定・就学状況の画面入力（下書き）用の一時ファイル作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CsvOutTempStudent()
        'テーブルデータ
        Dim tblData1 As DataTable
        ' Outer rows come from the base table and inner rows from the income table; the two are
        ' paired on CERTIFICATION_ID.
        Dim tblDataRow1 As DataRow

        Dim tblData2 As DataTable
        Dim tblDataRow2 As DataRow

        ' arrStudentData collects one Object() per CSV line, and arrStudentRecord is a buffer that
        ' is reused for each line.
        Dim arrStudentData As ArrayList
        Dim arrStudentRecord As ArrayList

        'パス、ファイル名
        Dim strPath As String = Nothing
        Dim strFile As String = Nothing
        Dim strFileSavePath As String = Nothing

        ' Holds the result of the folder check; when it is False the method stops before any file
        ' is written.
        Dim blnRet As Boolean
        Dim strMsg As String

        Try
            'トレースログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CsvOutTempStudent：開始", Nothing)

            ' Both lists are created on each call, so a second export never carries rows over from
            ' an earlier one.
            arrStudentData = New ArrayList
            arrStudentRecord = New ArrayList


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'データ取得
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'クリア
            arrStudentRecord.Clear()

            '「収入認定・就学状況の情報」をループ
            For Each tblDataRow1 In dstData.Tables(T_JKSDAITYO_BASE).Rows

                '収入認定・就学状況の主キーと奨学金申請情報の主キーが等しい場合
                For Each tblDataRow2 In dstData.Tables(T_JKSDAITYO_SYUNYU).Rows

                    ' Each base row scans the income rows for the first one with the same
                    ' CERTIFICATION_ID. A base row with no match produces no CSV line, and only
                    ' the first match is used. With N base rows and M income rows, the scan costs
                    ' up to N×M comparisons.
                    If tblDataRow1("CERTIFICATION_ID") = tblDataRow2("CERTIFICATION_ID") Then

                        ' The order of these seventeen Add calls is the CSV column order: nine
                        ' base fields, then seven income fields, then the base BIKOU. Reordering
                        ' them changes the layout of the file.
                        arrStudentRecord.Add(tblDataRow1("REGISTER_ID"))
                        arrStudentRecord.Add(tblDataRow1("NAME"))
                        arrStudentRecord.Add(tblDataRow1("NAME_KANA"))
                        ' Birthday and apply date go through clsCommon.cnvDateTime before output,
                        ' while the other fields are written as they are read.
                        arrStudentRecord.Add(clsCommon.cnvDateTime(tblDataRow1("BIRTHDAY")))
                        arrStudentRecord.Add(tblDataRow1("ADDRESS"))
                        arrStudentRecord.Add(clsCommon.cnvDateTime(tblDataRow1("APPLY_DAY")))
                        arrStudentRecord.Add(tblDataRow1("FEES"))
                        arrStudentRecord.Add(tblDataRow1("REDUCE_AMOUNT"))
                        arrStudentRecord.Add(tblDataRow1("ZANKIKAN"))
                        ' From here through GUARDIAN_2_INCOME_2 the values come from the matched
                        ' income row, not from the base row.
                        arrStudentRecord.Add(tblDataRow2("SHINSEI_SHINAI_FLG"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_1_KAKUNIN"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_1_INCOME"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_1_INCOME_2"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_2_KAKUNIN"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_2_INCOME"))
                        arrStudentRecord.Add(tblDataRow2("GUARDIAN_2_INCOME_2"))
                        ' BIKOU is taken from the base row but placed last, after the income
                        ' fields.
                        arrStudentRecord.Add(tblDataRow1("BIKOU"))

                        '配列にレコードを追加する
                        arrStudentData.Add(arrStudentRecord.ToArray())

                        ' ToArray copies the buffer into a new array, so clearing the buffer here
                        ' does not empty the record just stored.
                        arrStudentRecord.Clear()
                        ' Stops at the first matching income row, so duplicate income rows for one
                        ' certification never produce extra CSV lines.
                        Exit For
                    End If
                Next
            Next


            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' ファイル操作
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            '再作成または初回作成用のフォルダパスを作成する
            strPath = Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報")

            'フォルダが存在するかをチェックする
            blnRet = clsCommon.funcCheckFolder(strPath)
            ' On a failed folder check the method returns without writing a file and without
            ' showing the completion message. The file name used below includes a timestamp to the
            ' second, so two exports made within the same second get the same name.
            If blnRet = False Then Exit Sub


            'ファイル名を作成する
            strFile = "student_" & Date.Now.ToString("yyyyMMddHHmmss") & ".csv"

            'ファイルのフルパスを作成する
            strFileSavePath = Path.Combine(strPath, strFile)

            ' 生徒情報CSV出力
            clsCsvCommon.OutputCSV(strFileSavePath, arrStudentData, False, False)

            '正常終了メッセージ
            strMsg = clsMsgCommon.GetMessage(FRM_ID, "MSG_024", "", "", "")
            ' The completion message is reached only when OutputCSV returns without throwing.
            clsMsgCommon.funcShowMsgInformation(strMsg, MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' Errors are reported through subException and not rethrown, so the caller continues
            ' as if the export ended.
            clsCommon.subException(Me, ex)
        Finally
            'トレースログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CsvOutTempStudent：開始", Nothing)
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' [機能]表示モード処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(ByVal dispFLG As Integer)
        ' Columns are addressed by index, so moving columns 2 or 3 in dgvRegister would show or
        ' hide the wrong one.
        Try
            'グリッド表示制御
            If dispFLG = -1 Then
                '登録時は申請番号マスク
                dgvRegister.Columns(2).Visible = True
                ' A value of -1 shows column 2 and hides column 3; every other value, including 0,
                ' does the reverse.
                dgvRegister.Columns(3).Visible = False
            Else
                '再表示時は申請番号表示
                dgvRegister.Columns(2).Visible = False
                ' Display mode shows column 3 instead of column 2.
                dgvRegister.Columns(3).Visible = True
            End If
            '再発行ボタン非表示
            btnRecoverCsvOut.Hide()
        Catch ex As Exception
            ' Rethrows so the caller's handler deals with the failure.
            Throw ex
        End Try
    End Sub

#End Region

#Region "Function"

    ''' <summary>
    ''' [機能]重複データチェック
    ''' </summary>
    ''' <param name="registerId">重複していた登録番号</param>
    ''' <returns>True:存在しない/False:存在する</returns>
    ''' <remarks></remarks>
    Private Function DuplicateDataSearch(ByRef registerId As String) As Boolean
        Dim strConfXmlFile As String
        Dim strSql As String

        Dim tbl1 As DataTable
        Dim tblRow1 As DataRow
        Dim strCertificationId As String
        Dim tblRows1() As DataRow
        Dim ds As DataSet

        ' Loads comparison data into a private DataSet so that the rows in dstData are not mixed
        ' with it.
        Try
            ' The table built next gets the same ROW_ID and STATUS columns that InitMakeTable
            ' adds, so its shape matches the shared base table.
            ds = New DataSet

            'データ設定
            tbl1 = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)

            ' タスク連番を追加
            tbl1.Columns.Add("ROW_ID", GetType(System.Decimal))

            '処理状態追加
            tbl1.Columns.Add("STATUS", GetType(System.Decimal))

            ' The table is added under the name T_JKSDAITYO_BASE, which lets Fill and Select below
            ' look it up by the same constant.
            ds.Tables.Add(tbl1)

            'DBフィールド有無チェック
            Using oDB As New clsDBCommon
                ' The Using block disposes oDB even when the fill throws; Close is reached only on
                ' success.
                Try
                    '古い生徒情報のマスタDBファイルを開く
                    oDB.Open(strSchoolFile)

                    '前々年度のデータから取得する
                    'SQL作成
                    strSql = CreateSQL_OldJksData_Search()
                    ' Fills the comparison table from the school file using
                    ' CreateSQL_OldJksData_Search.
                    oDB.Fill(strSql, ds.Tables(T_JKSDAITYO_BASE))

                    'DBクローズ
                    oDB.Close()
                Catch ex As Exception
                    ' Rethrown to the outer handler, which reports the error and throws it again.
                    Throw ex
                End Try
            End Using

            '各レコード毎に他のレコードと重複していないことを確認する
            For Each tblRow1 In dstData.Tables(T_JKSDAITYO_BASE).Rows

                '廃止対象は除く
                If tblRow1("STATUS") <> 4 Then

                    '各行のCertification_IDを取得
                    strCertificationId = tblRow1("CERTIFICATION_ID")

                    '前々年度のデータより、認定番号を検索する
                    tblRows1 = ds.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID = '" & strCertificationId.Replace("'", "''") & "'")

                    ' The Select filter above doubles single quotes, so an ID such as A'1 is
                    ' searched as 'A''1' and stays one literal. Rows with STATUS 4 are skipped
                    ' before this search.
                    If tblRows1.Length <> 0 Then
                        '前々年度のデータがある場合
                        registerId = tblRows1(0)("REGISTER_ID")
                        ' Only the first current row found in the comparison data is marked STATUS
                        ' 2, because the method returns at once. registerId receives the
                        ' REGISTER_ID of the comparison row, not of the current row.
                        tblRow1("STATUS") = 2
                        Return False
                    End If

                End If

            Next

        Catch ex As Exception
            ' The error is both reported here and rethrown, so a caller that also reports errors
            ' may show it twice.
            clsCommon.subException(Me, ex)
            '呼び出し元の例外キャッチ部へ移行
            Throw ex

        End Try

        ' Reached only when no row other than a STATUS 4 row matched, or when the base table is
        ' empty.
        Return True

    End Function

    ''' <summary>
    ''' [機能]パラメータチェック用
    ''' </summary>
    ''' <returns>True:正常/False:エラーあり</returns>
    ''' <remarks></remarks>
    Private Function chkParam() As Boolean

        Dim strMessage As String
        Dim intIndex As Integer

        ' The first check blocks when any base row already has STATUS 2, which is the value
        ' DuplicateDataSearch sets on a match. It shows MSG_016 and returns False.
        Try
            '●新規受給資格者情報を収入認定・就学状況データが更新できる状態かどうか
            If dstData.Tables(T_JKSDAITYO_BASE).Select("STATUS=" & CStr(2)).Length > 0 Then
                'データ追加エラーメッセージ表示
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '変更・取消・取消取消の場合
            If bDispFlg = True Then
                ' In display mode every REGISTER_ID must be non-empty and numeric. A null value
                ' turns into an empty string and fails the length test; a value such as 12A fails
                ' IsNumeric. The first failing row shows MSG_017.
                With dstData.Tables(T_JKSDAITYO_BASE)
                    '申請番号、窓口ID、窓口コードが未入力の場合もしくは申請番号、窓口ID、窓口コードが数値でない場合、エラーメッセージを表示する
                    For intIndex = 0 To .Rows.Count - 1
                        ' OrElse skips IsNumeric when the length is already zero.
                        If .Rows(intIndex).Item("REGISTER_ID").ToString.Length = 0 OrElse _
                                IsNumeric(.Rows(intIndex).Item("REGISTER_ID").ToString) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Next
                End With

                '変更・取消・取消取消対象者が前年度でない場合、エラーメッセージを表示する
                Dim registerId As String
                ' registerId is filled only when the result is False, so it is read only on that
                ' path.
                If DuplicateDataSearch(registerId) = False Then
                    ' The matched REGISTER_ID is passed as the first message parameter of MSG_018.
                    strMessage = clsMsgCommon.GetMessage(FRM_ID, "MSG_018", registerId, "", "")
                    clsMsgCommon.funcShowMsgWarning(strMessage, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Only this error path hides the progress bar; the other False returns leave
                    ' it as it was.
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Return False
                End If

            End If


        Catch ex As Exception
            ' Rethrown to the caller, including any exception that DuplicateDataSearch already
            ' reported.
            Throw ex
        End Try

        ' True means neither the STATUS check nor, in display mode, the register-number and
        ' duplicate checks found a problem.
        Return True

    End Function

#End Region

#Region "一時DBファイルの作成処理"

    ''' <summary>
    ''' [機能]一時DBファイルの初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()

        ' The other methods in this form look up tables in dstData by these same name constants.
        Try
            ' Assigning a new DataSet discards all previously loaded rows. If a schema read fails
            ' before the Add calls, dstData stays an empty DataSet.
            dstData = New DataSet

            '状態管理テーブル
            Dim tblState As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_STATE_MANAGE)
            ' タスク連番を追加
            tblState.Columns.Add("ROW_ID", GetType(System.Decimal))
            '申請情報テーブル
            Dim tblShinsei As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_SHINSEIINFO)
            ' タスク連番を追加
            tblShinsei.Columns.Add("ROW_ID", GetType(System.Decimal))
            '年度別収入テーブル
            Dim tblJksDtNendoSyunyu As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_SYUNYU)
            ' タスク連番を追加
            tblJksDtNendoSyunyu.Columns.Add("ROW_ID", GetType(System.Decimal))
            '処理状態追加
            tblJksDtNendoSyunyu.Columns.Add("STATUS", GetType(System.Decimal))
            '給付奨学金ベース情報テーブル
            Dim tblJksDtBase As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            ' タスク連番を追加
            tblJksDtBase.Columns.Add("ROW_ID", GetType(System.Decimal))
            '処理状態追加
            tblJksDtBase.Columns.Add("STATUS", GetType(System.Decimal))
            '給付奨学金年度ステータステーブル
            Dim tblJksDtState As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_STATE)
            ' タスク連番を追加
            tblJksDtState.Columns.Add("ROW_ID", GetType(System.Decimal))
            '給付奨学金年度加算テーブル
            Dim tblJksDtKasan As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_KASAN)
            ' タスク連番を追加
            tblJksDtKasan.Columns.Add("ROW_ID", GetType(System.Decimal))
            '対象者情報テーブル
            Dim tblJksDtDetail As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_DETAIL)
            ' タスク連番を追加
            tblJksDtDetail.Columns.Add("ROW_ID", GetType(System.Decimal))
            '支払停止学生情報テーブル
            Dim tblJksDtTeishi As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_TEISHI)
            ' タスク連番を追加
            tblJksDtTeishi.Columns.Add("ROW_ID", GetType(System.Decimal))

            ' The tables are added only after all eight schemas have been read. ROW_ID exists on
            ' every table, but STATUS exists only on the income and base tables.
            dstData.Tables.Add(tblState)
            dstData.Tables.Add(tblShinsei)
            dstData.Tables.Add(tblJksDtNendoSyunyu)
            dstData.Tables.Add(tblJksDtBase)
            dstData.Tables.Add(tblJksDtState)
            dstData.Tables.Add(tblJksDtKasan)
            dstData.Tables.Add(tblJksDtDetail)
            dstData.Tables.Add(tblJksDtTeishi)
        Catch ex As Exception
            ' The exception is reported and not rethrown, so callers go on even when tables are
            ' missing.
            clsCommon.subException(Me, ex)
        End Try

    End Sub

#End Region

#Region "SQL生成処理"

#Region "SELECT"

    ''' <summary>
    ''' SQL生成：収入認定・就学状況情報 (bDisp：T_JKSDAITYO_BASE)
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks>申請情報の窓口種別(apply_kubun)は「01」に限ることに注意</remarks>
    Private Function CreateSQL_JksBaseSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String
        Dim strSql As String

        ' Trace messages here use the name CreateSQL_JksDataSearch, so log entries from the two
        ' builders that share it cannot be told apart.
        Try
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：開始", Nothing)

            'SQL設定
            Dim sb As New StringBuilder

            ' Besides the base columns, the query returns ROWID as ROW_ID and a literal '1' as
            ' STATUS, filling the two columns InitMakeTable adds. Every loaded row therefore
            ' starts with STATUS 1.
            sb.AppendLine("select ") '収入認定・就学状況情報(基本情報)
            sb.AppendLine("  T_JKSDAITYO_BASE.* ")
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("  ,'1' AS STATUS ")
            sb.AppendLine("from ")
            ' The base row is joined twice to T_SHINSEIINFO (_1 and _2) on CERTIFICATION_ID. _2
            ' must also match an income row on both CERTIFICATION_ID and SERIAL_NUMBER. Both
            ' applications must point to the same T_STATE_MANAGE row through SCHOOL_SERIAL_NUMBER.
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            ' The clsDefine values are inserted as quoted text literals; the integer year is
            ' compared as a string, so a value of 5 yields TARGET_YEAR='5'.
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            ' Only state-manage rows with SYORI_KBN '01' qualify.
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            '表示の場合追加
            If bDisp Then
                ' With bDisp set, the rows are narrowed to the single state-manage row whose
                ' SERIAL_NUMBER equals iSinseiNo.
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            ' A certification qualifies only with an active '01' application and an active '04'
            ' application. Two such '01' rows would return the base row twice, once for each
            ' combination.
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')") '郵送に限る
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            ' Base rows with any CREDIT_FLAG other than '0' are excluded.
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')") '審査保留フラグ更新
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' This ordering sets the row order in the filled table, which CsvOutTempStudent then
            ' follows.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            strSql = sb.ToString

        Catch ex As Exception
            ' Rethrown to the caller; the trace log in Finally still records the end.
            Throw ex
        Finally
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：終了", Nothing)
        End Try

        ' Returns the SQL text built above.
        Return strSql

    End Function

    ''' <summary>
    ''' SQL生成：収入認定・就学状況情報 (bDisp：T_JKSDAITYO_SYUNYU)
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks>申請情報の窓口種別(apply_kubun)は「01」に限ることに注意</remarks>
    Private Function CreateSQL_JksSyuSinseiData_Search(Optional ByVal bDisp As Boolean = False) As String
        Dim strSql As String

        Try
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：開始", Nothing)

            'SQL設定
            Dim sb As New StringBuilder

            ' The joins and filters match the base query, so the same certifications are returned
            ' here with their income rows.
            sb.AppendLine("select ") '収入認定・就学状況情報(基本情報)
            sb.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            ' ROW_ID comes from the base row's ROWID, so each income row carries the ROW_ID of its
            ' base row. No STATUS is selected.
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            ' The income row returned is the one tied by SERIAL_NUMBER to the '04' application
            ' (_2).
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            '表示の場合追加
            If bDisp Then
                ' Uses the same iSinseiNo narrowing as the base query, so base and income results
                ' cover the same screen.
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')") '郵送に限る
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')") '審査保留フラグ更新
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Ordering matches the base query, so income rows come out in the same REGISTER_ID
            ' order.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID")

            strSql = sb.ToString

        Catch ex As Exception
            ' Rethrown to the caller after the Finally block logs the end.
            Throw ex
        Finally
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]CreateSQL_JksDataSearch：終了", Nothing)
        End Try

        ' Returns the SQL text built above.
        Return strSql

    End Function

    ''' <summary>
    ''' SQL生成：収入認定・就学状況情報 (bDisp：T_JKSDAITYO_STATE)
    ''' </summary>
    ''' <returns>SQL文字列</returns>
    ''' <remarks>申請情報の窓口種別(apply_kubun)は「01」らに限ることに注意</remarks>
    Private Function Search_JksDaityo_State(Optional ByVal bDisp As Boolean = False) As String
        Dim strSql As String

        ' Builds the same filtered certification set and adds the year status rows for each base
        ' row.
        Try
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_State：開始", Nothing)

            'SQL設定
            Dim sb As New StringBuilder

            sb.AppendLine("select ") '収入認定・就学状況情報(授業料等徴収状況情報)
            sb.AppendLine("  T_JKSDAITYO_STATE.* ")
            ' As in the income query, ROW_ID is the base row's ROWID, which ties each status row
            ' back to its base row.
            sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("from ")
            sb.AppendLine("  ( ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ( ")
            sb.AppendLine("      ( ")
            sb.AppendLine("        T_JKSDAITYO_BASE ")
            sb.AppendLine("          INNER JOIN ")
            sb.AppendLine("            T_SHINSEIINFO AS T_SHINSEIINFO_1 ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID ")
            sb.AppendLine("      ) ")
            sb.AppendLine("        INNER JOIN ")
            sb.AppendLine("          T_SHINSEIINFO AS T_SHINSEIINFO_2 ")
            sb.AppendLine("        ON ")
            sb.AppendLine("          T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID ")
            sb.AppendLine("    ) ")
            sb.AppendLine("      INNER JOIN ")
            sb.AppendLine("        T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("      ON ")
            sb.AppendLine("        (T_SHINSEIINFO_2.CERTIFICATION_ID  = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine("  ) ")
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_STATE_MANAGE ")
            sb.AppendLine("    ON ")
            sb.AppendLine("      (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("      AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("    ) ")
            ' With a LEFT JOIN, a base row that has no status rows still returns one row whose
            ' status columns are null. A base row with three status rows returns three rows.
            sb.AppendLine("      LEFT JOIN T_JKSDAITYO_STATE ")
            sb.AppendLine("          ON ")
            sb.AppendLine("            T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sb.AppendLine(" ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("    ((T_STATE_MANAGE.TDFK_ID)='" & clsDefine._strTDFKCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & clsDefine._strSchoolShu & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SCHOOL_ID)='" & clsDefine._strSchoolCode & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.COURSE)='" & clsDefine._strSchoolCource & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            sb.AppendLine("    AND ((T_STATE_MANAGE.SYORI_KBN)='01')")
            '表示の場合追加
            If bDisp Then
                ' Same iSinseiNo narrowing as the other two builders when bDisp is True.
                sb.AppendLine("    AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & iSinseiNo.ToString & "')")
            End If
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01')") '郵送に限る
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.STATUS)='1')")
            sb.AppendLine("    AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04')")
            sb.AppendLine("    AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0')") '審査保留フラグ更新
            sb.AppendLine("  ) ")
            sb.AppendLine("ORDER BY ")
            ' Within each REGISTER_ID, status rows are ordered by TARGET_YEAR.
            sb.AppendLine("    T_JKSDAITYO_BASE.REGISTER_ID,T_JKSDAITYO_STATE.TARGET_YEAR")

            strSql = sb.ToString

        Catch ex As Exception
            ' Rethrown to the caller; the Finally block still writes the end trace.
            Throw ex
        Finally
            'トレースログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]Search_JksDaityo_State：終了", Nothing)
        End Try

        ' Returns the SQL text built above.
        Return strSql

    End Function

#End Region

#End Region

End Class
