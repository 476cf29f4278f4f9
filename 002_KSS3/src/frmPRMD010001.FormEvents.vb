' Drives a screen that imports a CSV, lists records, confirms them into the database and opens a
' report dialog. Load fills the labels, sets the display mode, reads the amount, builds the report
' IDs and parameters, then creates g_dstData as an empty DataSet of table schemas. The button
' handlers refill that DataSet, and setDataGridView rebuilds dgvList from it. g_intDispMode is
' shared state: each handler sets it and passes it to setDisplayMode, which decides whether the
' confirm and report buttons are visible. The report parameters built at Load go to the report
' dialog, and one element is updated after a successful confirm.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.IO

Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

#End Region

#Region "変数定義"

#End Region

#Region "Form イベント"

    ''' <summary>
    ''' フォームが開かれた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPRMD010001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Any exception from the steps below ends Load early and is reported through
        ' clsCommon.subException, so later steps such as InitMakeTable are skipped after an
        ' earlier failure; the Finally still writes the end trace.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]frmPRMD010001_Load：開始", Nothing)

            '********************************
            ' 初期処理
            '********************************
            Call subInit()

            '__________
            ' 表示モード設定
            g_intDispMode = enDispMode.eDefault
            ' Starting in eDefault hides both the confirm and report buttons until a CSV import or
            ' a display succeeds.
            Call setDisplayMode(g_intDispMode)

            '________
            ' ＤｇｖＩｎｉ
            Call clsCommon.dgvInitialize(dgvList, 1)

            '__________
            ' システム(日付)取得
            Call clsCommon.sysInitialize(Me)

            '__________
            ' 金額等を設定
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first returned row's MONTH_GENDO is kept, as a string; an empty result
            ' makes this index throw, and the Catch below reports it.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString()
            '__________
            ' 出力帳票IDの生成
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKAKU_SYOUMETSU_ICHIRAN, clsDefine._strSchoolShu, "02"))
            ' The two report IDs are added in this order, and this list goes unchanged to
            ' frmCMFP020001 in btnFileOut_Click.
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKAKU_SYOUMETSU_TSUUCHI, clsDefine._strSchoolShu, "02"))
            ' Positions in this list matter: btnDecide_Click overwrites index 4 by position, so
            ' the Adds before that element must keep this order.
            g_alReportsParam.Add(clsDefine._strTDFKCode)
            g_alReportsParam.Add(clsDefine._strSchoolShu)
            g_alReportsParam.Add(clsDefine._strSchoolCode)
            g_alReportsParam.Add(clsDefine._strSchoolCource)
            ' Index 4 starts as 0 and becomes g_intStateSerialNo only after UpdateDB succeeds in
            ' btnDecide_Click; a report opened before any confirm receives 0 there.
            g_alReportsParam.Add(0)
            g_alReportsParam.Add("06")

            '__________
            ' テーブル作成する
            Call InitMakeTable()

        Catch ex As Exception
            ' Load errors are shown through the shared handler and not rethrown, so the form still
            ' opens in whatever state the completed steps left it.
            Call clsCommon.subException(Me, ex)
        Finally

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]frmPRMD010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 「ＣＳＶ取込」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(sender As Object, e As EventArgs) Handles btnCsvIn.Click

        ' clsCsvCommon.funcMakeCSVFileName fills this variable; it then holds the search pattern
        ' and finally the path of the newest matching file.
        Dim strCsvName As String = ""

        ' Each Exit Sub inside this Try still runs the Finally, so the progress bar shown below is
        ' hidden and the end trace written on every path.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnCsvIn_Click：開始", Nothing)

            '__________
            ' プログレスバー
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '****************************************
            ' ＣＳＶ取込処理
            '****************************************
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                   MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then    ' ★メッセージ番号

                '__________
                ' DGVクリア
                dgvList.Rows.Clear()
                '__________
                ' データセットクリア
                g_dstData.Clear()

                '__________
                ' フォルダ存在チェック
                If clsCommon.funcCheckFolder(g_strCsvInputPath) = False Then
                    ' A missing input folder returns the screen to eDefault and hides the confirm
                    ' button, because the grid and DataSet were already cleared above.
                    g_intDispMode = enDispMode.eDefault
                    Call setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                ' The import also requires a 99_取込済みCSV subfolder under the input path; if it is
                ' missing, the import stops in the same way.
                If clsCommon.funcCheckFolder(Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                    g_intDispMode = enDispMode.eDefault
                    Call setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                clsCsvCommon.funcMakeCSVFileName(strCsvName)
                ' The first 15 characters of the generated name are kept and joined to a wildcard
                ' and the _A-10.csv suffix. For a generated name ABCDEFGHIJKLMNOPQ, the pattern
                ' becomes ABCDEFGHIJKLMNO*_A-10.csv. The generated name must have at least 15
                ' characters, or Substring throws.
                strCsvName = strCsvName.Substring(0, 15) & "*_A-10.csv"
                ' getLatestFilePath picks one path in the input folder for this pattern; the
                ' File.Exists check below stops the import when that path names no existing file.
                strCsvName = clsCommon.getLatestFilePath(g_strCsvInputPath, strCsvName)
                If File.Exists(strCsvName) = False Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), _
                                                    MessageBoxIcon.Warning, _
                                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    Call setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '__________
                ' ＣＳＶ取込処理呼び出し
                If CsvFileInput(strCsvName) = True Then
                    ' A successful import switches to eCsvIn, which shows the confirm button and
                    ' keeps the report button hidden.
                    g_intDispMode = enDispMode.eCsvIn
                    Call setDisplayMode(g_intDispMode)
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), _
                                    MessageBoxIcon.Information, _
                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else    ' 取り込み済みCSVファイルが存在しない場合など
                    ' After a failed import the screen returns to eDefault, so the confirm button
                    ' is not offered.
                    g_intDispMode = enDispMode.eDefault
                    Call setDisplayMode(g_intDispMode)
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), _
                                                    MessageBoxIcon.Exclamation, _
                                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' Cancelling leaves the grid and DataSet as they were, because both are cleared
                ' only after OK.
                Exit Sub
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnCsvIn_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 「表示」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        ' As in the other handlers, errors go to clsCommon.subException, and the Finally hides the
        ' progress bar on every path.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnDisp_Click：開始", Nothing)

            '__________
            ' プログレスバー
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '****************************************
            ' 表示処理
            '****************************************
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), _
                   MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then    ' ★メッセージ番号

                '__________
                ' DGVクリア
                dgvList.Rows.Clear()
                '__________
                ' データセットクリア
                g_dstData.Clear()

                '****************************************
                ' 一覧表示用データ取得
                '****************************************
                g_intDispMode = enDispMode.eDisp

                ' DataSearch fills g_dstData using the mode just set and g_strCreditFlag. The
                ' check below reads T_JKSDAITYO_BASE, while setDataGridView builds its rows from
                ' T_SHINSEIINFO.
                Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, "")

                '__________
                ' 検索結果（０件）の場合
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' With no base rows the mode falls back to eDefault, which hides the report
                    ' button; setDataGridView still runs and rebuilds the grid from whatever
                    ' T_SHINSEIINFO holds.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                                                        MessageBoxIcon.Information, _
                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                End If

                '__________
                ' 表示処理
                Call setDataGridView()
                ' The mode is applied after the grid is filled; when rows were found it is eDisp,
                ' which shows the report button.
                Call setDisplayMode(g_intDispMode)
            Else
                Exit Sub
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            '__________
            ' プログレスバーを閉じる
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 「確定」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click
        ' Passed to UpdateDB; this handler does not read its value again.
        Dim intUpdCnt As Integer = 0
        Dim intDispMode As Integer

        ' The mode on entry is kept so that a failed UpdateDB can restore it below.
        intDispMode = g_intDispMode

        Try

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnDecide_Click：開始", Nothing)

            '__________
            ' プログレスバー
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '****************************************
            ' 確定処理
            '****************************************
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), _
                   MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then    ' ★メッセージ番号

                '****************************
                ' フォルダ存在チェック
                '****************************
                If clsCommon.funcCheckFolder(g_strCsvOutputPath) = False Then
                    ' The output folder is checked before any input validation; the handler stops
                    ' here and shows no message of its own.
                    Exit Sub
                End If

                '****************
                ' 文書番号必須チェック
                '****************
                If clsCommon.CheckSetValue(txtCBunSyoNoOk.Text) = False Then

                    ' The checks run in a fixed order, and the first failure stops the confirm: a
                    ' required document number, then a 40-byte limit, then tab characters in the
                    ' form's text controls.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号", "", ""), _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub

                End If

                '****************
                ' 文書番号長さチェック
                '****************
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then

                    ' The 40 passed to CheckByteCount is the same value substituted into the
                    ' MSG_008 text.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "文書番号", "40", ""), _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub

                End If

                '********************************
                ' タブ文字チェック
                '********************************
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    ' ContainsVbTabInTextControl inspects this form's text controls; when it
                    ' returns True the confirm stops before any file name is set or backup made.
                    Exit Sub
                End If

                '__________
                ' CSV出力ファイル名設定
                clsCsvCommon.funcMakeCSVFileName(g_strOutCsvName)
                ' g_strOutCsvName keeps the base name and g_strCSVFullFileName gets the _A-12.csv
                ' suffix; both are set before the backup and the update that follow.
                g_strCSVFullFileName = g_strOutCsvName & "_A-12.csv"

                '****************************************
                ' バックアップ
                '****************************************
                Call clsDBCommon.DbFileBackUp(g_strSchoolFile)

                ' DbFileBackUp on the school file is always called before UpdateDB on this path.
                ' On success the grid is rebuilt from g_dstData and the current mode is applied.
                If UpdateDB(intUpdCnt) = True Then
                    ' This is the only place index 4 of the report parameters changes; any report
                    ' dialog opened afterwards receives this serial number.
                    g_alReportsParam(4) = g_intStateSerialNo
                    Call setDataGridView()
                    Call setDisplayMode(g_intDispMode)
                Else
                    Call clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), _
                                                     MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Restoring the entry mode undoes any mode change made during the attempt, so
                    ' the buttons match their state before the click.
                    g_intDispMode = intDispMode
                    Call setDisplayMode(g_intDispMode)
                End If
            Else
                Exit Sub
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            '__________
            ' プログレスバーを閉じる
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnDecide_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 「戻る」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        ' This handler uses no progress bar and no Try block, unlike the other handlers; the form
        ' closes only on OK.
        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnClose_Click：開始", Nothing)

        ' Button2 makes Cancel the default, so pressing Enter keeps the form open.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), _
                   MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then    ' ★メッセージ番号
            Me.Close()
        End If

        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnClose_Click：終了", Nothing)

    End Sub

    ''' <summary>
    ''' 「帳票出力」ボタンをクリックした時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFileOut_Click(sender As Object, e As EventArgs) Handles btnFileOut.Click

        Dim frmForm As frmCMFP020001
        ' Starts as True, and only the eDisp branch below sets it to False, so every mode except
        ' eDisp passes True to the report dialog.
        Dim blnDispSakuseiHidden As Boolean = True

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnFileOut_Click：開始", Nothing)

            '__________
            ' プログレスバー
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '****************************************
            ' 帳票出力処理(表示と同時に印刷する)
            '****************************************

            '1816_20150707_資格消滅登録処理_KSS_機能要件修正 ほか no.2
            If g_intDispMode = enDispMode.eDisp Then
                ' The update of the application information is offered only in eDisp mode.
                ' Answering No skips the update, but the report dialog below still opens.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                   MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then    ' ★メッセージ番号

                    ' 文書番号未入力の場合
                    If IsNothing(txtCBunSyoNoOk.Text) OrElse Trim(txtCBunSyoNoOk.Text) = "" Then
                        ' An empty or whitespace-only text counts as missing here; it is tested
                        ' directly and not with CheckSetValue as in btnDecide_Click.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号", "", ""), _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '****************
                    ' 文書番号長さチェック
                    '****************
                    If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                        ' A failed check exits before the report dialog is created, so invalid
                        ' input blocks both the update and the report.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", _
                                                                                "MSG_008", _
                                                                                "文書番号", "40", ""), _
                                                        MessageBoxIcon.Warning, _
                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '********************************
                    ' タブ文字チェック
                    '********************************
                    If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                        Exit Sub
                    End If

                    '__________
                    ' 申請情報テーブルをアップデートする
                    If UpdateShinseiInfo() = True Then
                        ' Whether UpdateShinseiInfo succeeds changes only the message shown; the
                        ' report dialog opens in both cases.
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), _
                                                            MessageBoxIcon.Information, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), _
                                                    MessageBoxIcon.Error, _
                                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If


            ' In modes other than eDecide and eDisp, neither branch matches and the initial True
            ' is kept.
            If g_intDispMode = enDispMode.eDecide Then
                blnDispSakuseiHidden = True
            ElseIf g_intDispMode = enDispMode.eDisp Then
                blnDispSakuseiHidden = False
            End If

            ' The dialog receives the same ArrayList instances built at Load, including any index
            ' 4 value set by a confirm.
            frmForm = New frmCMFP020001(g_alReportID, _
                                        g_alReportsParam, _
                                        blnDispSakuseiHidden)
            ' ShowDialog blocks until the report dialog closes. A form shown modally is not
            ' disposed when it closes, so Dispose is called explicitly.
            frmForm.ShowDialog()
            frmForm.Dispose()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' The cursor is reset to the default on every exit path, including the early exits
            ' after failed checks.
            Cursor.Current = Cursors.Default
            '__________
            ' プログレスバーを閉じる
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]btnFileOut_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "メソッド"

    ''' <summary>
    ''' 画面内コントロール(初期表示)
    ''' </summary>
    ''' <param></param>
    ''' <remarks></remarks>
    Private Sub subInit()

        ' Errors are rethrown to Load, whose Catch reports them; the Finally still writes the end
        ' trace.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]subInit：開始", Nothing)

            '***************************
            ' 初期処理
            '***************************
            '__________
            '画面サイズ
            Me.WindowState = FormWindowState.Maximized

            '__________
            ' 都道府県
            lblTDFKName.Text = CStr("都道府県名：" & clsDefine._strTDFKName)

            '__________
            ' 処理対象年度
            lblTargetYear.Text = CStr("処理対象年度：" & clsDefine._strShoriNendo)

            '__________
            ' 学校名称
            lblSchool.Text = CStr("学校名称：" & clsDefine._strSchoolName)

            '__________
            ' 文書番号
            txtCBunSyoNoOk.Clear()

            '__________
            ' 届出日
            dtpNoticeDay.Text = ""

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]subInit：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' コントロールの制御を行う
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード値</param>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)

        ' A mode value that no Case lists leaves button visibility and column freezing unchanged.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]setDisplayMode：開始", Nothing)

            '________
            ' 表示モードを参照
            Select Case p_intDispMode

                ' 初期状態
                Case enDispMode.eDefault
                    ' eDefault hides both action buttons. Only eCsvIn shows the confirm button,
                    ' and eDecide and eDisp both show only the report button.
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    ' Freezing column 3 also freezes columns 0 to 2, because a DataGridView
                    ' freezes every column to the left of a frozen one. Every mode sets it, so the
                    ' first four columns stay in place during horizontal scrolling.
                    dgvList.Columns(3).Frozen = True
                    ' データ入力
                Case enDispMode.eCsvIn
                    btnDecide.Show()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True
                    ' 帳票印刷
                Case enDispMode.eDecide
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True
                    ' 一覧表示モード
                Case enDispMode.eDisp
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]setDisplayMode：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 一覧に表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        Dim strRowId As String = ""
        Dim aryTKSDAITYO() As DataRow   ' T_JKSDAITYO_BASEテーブル用
        Dim aryTKSDAITYO_BK() As DataRow
        Dim strCreditFlag As String = ""

        ' One grid row is built for each T_SHINSEIINFO row. The row's CERTIFICATION_ID is looked
        ' up in T_JKSDAITYO_BASE in both g_dstData and g_dstCopy.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]setDataGridView：開始", Nothing)

            '__________
            ' DGVクリア
            dgvList.Rows.Clear()

            '__________
            ' ScrollBarをオフ(非表示に)する
            dgvList.ScrollBars = ScrollBars.None

            '****************************************
            ' DataGridViewに一覧表示行を作成
            '****************************************
            Dim dt As DataTable = g_dstData.Tables("T_SHINSEIINFO")
            ' Rows are added in the order of the T_SHINSEIINFO table. With zero rows the grid is
            ' left empty, and scroll bars are still restored below.
            For i As Integer = 0 To dt.Rows.Count - 1

                strRowId = dt.Rows(i)("CERTIFICATION_ID").ToString()
                ' Only the first match is used. If an ID has no row in either base table, indexing
                ' with (0) throws, and the exception passes up to the calling handler.
                aryTKSDAITYO = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strRowId & "'")
                ' The status column is read from g_dstCopy, while the name, course, credit flag
                ' and date come from g_dstData, so the status shown is the one held in the copy.
                aryTKSDAITYO_BK = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strRowId & "'")
                ' Only a credit flag of "1" is converted to display text through the code master;
                ' any other value, including empty, leaves a blank cell.
                If aryTKSDAITYO(0)("CREDIT_FLAG").ToString() = "1" Then
                    strCreditFlag = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, aryTKSDAITYO(0)("CREDIT_FLAG").ToString())
                Else
                    strCreditFlag = ""
                End If

                '__________
                ' 行に明細をセットする
                dgvList.Rows.Add(strRowId, _
                                 clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, dt.Rows(i)("APPLY_KUBUN").ToString()), _
                                 clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, aryTKSDAITYO_BK(0)("CERTIFICATE_STATUS").ToString()), _
                                 aryTKSDAITYO(0)("NAME").ToString(), _
                                 clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, aryTKSDAITYO(0)("COURSE").ToString()), _
                                 strCreditFlag, _
                                 clsCommon.cnvDateYearMonth(dt.Rows(i)("SETVALUE5").ToString()), _
                                 clsCommon.cnvDateYearMonth(dt.Rows(i)("START_YM").ToString()), _
                                 clsCommon.cnvDateYearMonth(aryTKSDAITYO(0)("DATE1").ToString()), _
                                 clsCommon.ConvCodeMaster(C_CATEGORY_SYOUMETSU_RIYUU, dt.Rows(i)("SETVALUE").ToString()), _
                                 dt.Rows(i)("BIKOU").ToString(), _
                                 dt.Rows(i)("SETVALUE2").ToString(), _
                                 dt.Rows(i)("SETVALUE3").ToString())
            Next

            ' Only the local reference is cleared; the table itself stays in g_dstData.
            dt = Nothing

            '__________
            ' ScrollBarをオン(表示に)する
            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]setDataGridView：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()

        ' A new DataSet replaces g_dstData, so any earlier tables and rows are dropped. The
        ' handlers later call Clear on it, which keeps these tables and removes only their rows.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]InitMakeTable：開始", Nothing)

            '__________
            g_dstData = New DataSet

            '__________
            '状態管理テーブル
            Dim dtNewState As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                         "T_STATE_MANAGE")
            ' Each table gets an extra decimal ROW_ID column; if the fetched schema already held a
            ' column of that name, Add would throw a duplicate-name exception.
            dtNewState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '申請情報テーブル
            Dim dtNewShinseiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                               "T_SHINSEIINFO")
            dtNewShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(課程)テーブル
            Dim dtNewJKSDaityoBase As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                 "T_JKSDAITYO_BASE")
            dtNewJKSDaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' Only the base table also gets a decimal STATUS column.
            dtNewJKSDaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(台帳状態記録)テーブル
            Dim dtNewJKSDaityoState As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                  "T_JKSDAITYO_STATE")
            dtNewJKSDaityoState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(台帳申請内容記録)テーブル
            Dim dtNewJKSDaityoDetail As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                   "T_JKSDAITYO_DETAIL")
            dtNewJKSDaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(台帳停止・再開記録)テーブル
            Dim dtNewJKSDaityoTeishi As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                   "T_JKSDAITYO_TEISHI")
            dtNewJKSDaityoTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(台帳付加情報記録)テーブル
            Dim dtNewJKSDaityoKasan As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                  "T_JKSDAITYO_KASAN")
            dtNewJKSDaityoKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '受給資格台帳(台帳居住単位テーブル)テーブル
            Dim dtNewJKSDaityoUnits As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                                  "T_JKSDAITYO_UNITS")
            dtNewJKSDaityoUnits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '手帳団体管理テーブル
            Dim dtNewGroupInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                             "T_GROUP_INFO")
            dtNewGroupInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '申請情報（昨年度・金額）テーブル
            Dim dtNewShinseiInfo_BK_Sum As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                             "T_SHINSEIINFO_BEF_KINGAKU")
            dtNewShinseiInfo_BK_Sum.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            '申請情報（昨年度・金額内訳）テーブル
            Dim dtNewShinseiInfo_BK_Ttl As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, _
                                                                             "T_SHINSEIINFO_BEF_KINGAKU_DTL")
            dtNewShinseiInfo_BK_Ttl.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '__________
            'データセットに追加
            g_dstData.Tables.Add(dtNewState)
            g_dstData.Tables.Add(dtNewShinseiInfo)
            g_dstData.Tables.Add(dtNewJKSDaityoBase)
            g_dstData.Tables.Add(dtNewJKSDaityoState)
            g_dstData.Tables.Add(dtNewJKSDaityoDetail)
            g_dstData.Tables.Add(dtNewJKSDaityoTeishi)
            g_dstData.Tables.Add(dtNewJKSDaityoKasan)
            g_dstData.Tables.Add(dtNewJKSDaityoUnits)
            g_dstData.Tables.Add(dtNewGroupInfo)
            g_dstData.Tables.Add(dtNewShinseiInfo_BK_Sum)
            g_dstData.Tables.Add(dtNewShinseiInfo_BK_Ttl)

        Catch ex As Exception
            ' InitMakeTable is the last step of Load, so an error here leaves g_dstData partly
            ' built; Load's Catch then reports it.
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][資格消滅登録]InitMakeTable：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "ローカル変数定義"

#End Region

End Class
