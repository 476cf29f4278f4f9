' Handles the events of a maximized form that searches, shows, confirms and imports
' change-of-grant application data for the prefecture, school and year held in clsDefine. Load
' prepares the controls and the report ID and parameter lists. The Display button fills g_dstData
' through dataSearch and sets g_iDispMode. The Decide button validates the screen and passes it to
' dataInsert. The CSV button picks a regular or a cancellation CSV found by getLatestFilePath and
' sends it to CsvFileInput or dataCancel, while the past-year adjustment box keeps the total and
' balance boxes in step with g_lChgApplyAmount and g_lPreDecideAmount.
Option Explicit On

Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

#Region "フォームロード、初期処理"

    '******************************************************************************
    '機能：フォームロード時の処理
    '******************************************************************************
    Private Sub frmPRGD020001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An exception in any setup step goes to clsCommon.subException, and the Finally trace
        ' line is written whether or not setup finished.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]frmPRGD020001_Load：開始", Nothing)

            '変更交付申請確認（Form,ボタン等の初期化）
            Call subInit()

            '描画モード(初期モード)
            g_iDispMode = enDispMode.eDefault

            ' 共通の初期処理
            Call clsCommon.sysInitialize(Me)

            'パブリック変数へ設定
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, "02"))              'From_ID

            ' These five entries, with the report ID above, are the lists handed unchanged to the
            ' preview form in btnFileOut_Click, so their order here is the order the preview
            ' receives; the fifth entry is the number 0.
            g_arReportsParam.Add(clsDefine._strTDFKCode)        '都道府県コード
            g_arReportsParam.Add(clsDefine._strSchoolShu)       '学校種コード
            g_arReportsParam.Add(clsDefine._strSchoolCode)      '学校コード
            g_arReportsParam.Add(clsDefine._strSchoolCource)    '校種コード
            g_arReportsParam.Add(0)

            ' 変更交付手数料欄作成
            Call initMakeTable()

            ' dispParts runs last, after the fee table exists, so the controls are enabled or
            ' disabled for the default mode set above.
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]frmPRGD020001_Load：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "各コントロールのイベント処理"

    '******************************************************************************
    '機能：btnDisp_Click　表示ボタンクリック
    '******************************************************************************
    Private Sub btnDisp_Click(sender As Object, e As System.EventArgs) Handles btnDisp.Click
        ' Exit Sub inside this Try still runs the Finally block, so the progress display shown
        ' below is hidden even when the user cancels.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnDisp_Click：開始", Nothing)

            ' 処理進行表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel (Button2) is the default button, so pressing Enter on the dialog leaves the
            ' current screen untouched.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' 画面の情報、データを消す
            Call clearDispData()

            ' データ取得
            Call dataSearch(g_dstData, enDispMode.eDisp)

            ' テーブルに１行以上データあるなら
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 _
                AndAlso g_dstData.Tables("T_KOUFUINFO").Rows.Count > 0 AndAlso g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                ' The mode only becomes eDisp when all four tables returned at least one row; if
                ' any is empty, for example T_KANENDO_SIKYU_INFO with zero rows, the no-data
                ' message appears and the mode falls back to eDefault.
                g_iDispMode = enDispMode.eDisp
                Call setDispData(g_iDispMode)
            Else
                '対象データがない旨のメッセージを表示
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), System.Windows.Forms.MessageBoxIcon.Information, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                g_iDispMode = enDispMode.eDefault
            End If

            ' Runs after either branch, so the enabled controls always match the mode just chosen.
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' 処理進行表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    '******************************************************************************
    '機能：btnDecide_Click　確定ボタンクリック
    '******************************************************************************
    Private Sub btnDecide_Click(sender As Object, e As System.EventArgs) Handles btnDecide.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnDecide_Click：開始", Nothing)

            ' 処理進行表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancelling here leaves before any check or write; Finally still hides the progress
            ' display.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' フォルダが存在しない場合、Exit Sub
            If clsCommon.funcCheckFolder(g_OutputPath) = False Then
                ' If g_OutputPath does not exist the handler stops before validation, data
                ' collection or the insert.
                Exit Sub
            End If

            ' chkDispData must pass first; after that, a tab character in any text control of the
            ' form or of pnlKanendo also stops the update before getDispData runs.
            If chkDispData() Then
                If clsCommon.ContainsVbTabInTextControl(Me, False) OrElse clsCommon.ContainsVbTabInTextControl(pnlKanendo, False) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            '各項目にデータセット
            Call getDispData()

            ' CSV出力ファイル名
            Call clsCsvCommon.funcMakeCSVFileName(g_strCsvFileName)
            ' The full CSV name is the base name left in g_strCsvFileName by funcMakeCSVFileName
            ' with "_B-20.csv" appended, and it is set before dataInsert is called.
            g_strCsvFullFileName = g_strCsvFileName & "_B-20.csv"

            ' 登録処理
            Dim resInsert As Integer = 0
            resInsert = dataInsert(g_iDispMode)

            ' Return codes 3, 4 and 5 each show their own warning and 1 shows the update-failure
            ' error; any other value, including 0, shows no message here.
            If resInsert = 3 Then
                ' メッセージ出力（該当データが異なっている旨） 
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)

            ElseIf resInsert = 4 Then
                ' メッセージ出力（該当データが異なっている旨） 
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)

            ElseIf resInsert = 5 Then
                ' メッセージ出力（該当データが異なっている旨） 
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)

            ElseIf resInsert = 1 Then
                'メッセージ出力（更新が失敗した旨）
                clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            End If

            ' Runs after every result code; g_iDispMode is not assigned anywhere in this handler.
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' 処理進行表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    '******************************************************************************
    '機能：btnClose_Click　閉じるボタンクリック
    '******************************************************************************
    Private Sub btnClose_Click(sender As Object, e As System.EventArgs) Handles btnClose.Click
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnClose_Click：開始", Nothing)
        ' There is no Try block here; OK closes the form, Cancel keeps it open, and both trace
        ' lines are written either way.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            ' 閉じる
            Me.Close()
        End If
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnClose_Click：終了", Nothing)
    End Sub

    '******************************************************************************
    '機能：ファイル出力ボタンクリック時処理
    '******************************************************************************
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click
        Dim frm As frmCMFP020001 = Nothing
        Dim frmData As New Collections.Hashtable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnFileOut_Click：開始", Nothing)

            '==プログレスバー表示（開始）==
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '***ファイルプレビュー***
            frm = New frmCMFP020001(g_arReportID, g_arReportsParam, True)
            ' ShowDialog blocks until the preview closes.
            frm.ShowDialog()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '== プログレスバー非表示（終了） ==
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' A form shown with ShowDialog is not disposed when it closes, so Finally disposes it,
            ' skipping the call when construction failed and frm is still Nothing.
            If frm IsNot Nothing Then
                frm.Dispose()
            End If
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub

    '******************************************************************************
    '機能：btnCsvIn_Click　CSV取込ボタンクリック
    '******************************************************************************
    Private Sub btnCsvIn_Click(sender As Object, e As System.EventArgs) Handles btnCsvIn.Click
        Dim strCSVFileName As String = String.Empty

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnCsvIn_Click：開始", Nothing)

            '処理進行表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '実行前にメッセージボックスを出して、OK: 続行　キャンセル：中断
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.OK Then
                ' Exit Try jumps straight to Finally, so the progress display is hidden and the
                ' trace line written on this and every later early exit.
                Exit Try
            End If

            ' 一覧、入力部分クリア
            clearDispData()

            ' CSV取込フォルダの存在確認
            Dim CsvInPath As String
            ' Both the import folder and its already-imported subfolder must exist; if either is
            ' missing, the screen, already cleared above, returns to the default mode and nothing
            ' is read.
            CsvInPath = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "14_変更交付_学校_県")
            If clsCommon.funcCheckFolder(CsvInPath) = False Then
                g_iDispMode = enDispMode.eDefault
                Call dispParts(g_iDispMode)
                Exit Try
            End If
            If clsCommon.funcCheckFolder(System.IO.Path.Combine(CsvInPath, "99_取込済みCSV")) = False Then
                g_iDispMode = enDispMode.eDefault
                Call dispParts(g_iDispMode)
                Exit Try
            End If

            ' CSV取込
            Dim cancelFlg As Boolean = False         ' CSV取消フラグ
            ' Only the first 15 characters of the generated name are kept as the prefix for the
            ' wildcard searches, so a shorter name makes Substring throw and the error goes to
            ' subException.
            Call clsCsvCommon.funcMakeCSVFileName(strCSVFileName)

            Dim filePath As String = strCSVFileName.Substring(0, 15) & "*_B-17.csv"
            ' getLatestFilePath resolves the regular pattern, and the next search does the same
            ' for the cancellation pattern ending in "_B-17D.csv".
            filePath = clsCommon.getLatestFilePath(CsvInPath, filePath)

            Dim filePathD As String = strCSVFileName.Substring(0, 15) & "*_B-17D.csv"
            filePathD = clsCommon.getLatestFilePath(CsvInPath, filePathD)

            ' When both files exist the two full paths are compared as strings: if the regular
            ' path sorts at or before the cancellation path the regular import runs, otherwise the
            ' cancellation file is used and cancelFlg is set. Both share the folder and the
            ' 15-character prefix, so the outcome rests on the characters after that prefix.
            If System.IO.File.Exists(filePath) AndAlso System.IO.File.Exists(filePathD) Then
                If filePath <= filePathD Then
                    strCSVFileName = filePath
                Else
                    cancelFlg = True
                    strCSVFileName = filePathD
                End If
            ElseIf System.IO.File.Exists(filePath) Then
                strCSVFileName = filePath
            ElseIf System.IO.File.Exists(filePathD) Then
                cancelFlg = True
                strCSVFileName = filePathD
            Else
                ' With neither file present a warning is shown, the mode returns to eDefault and
                ' the handler stops without importing.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                g_iDispMode = enDispMode.eDefault
                Call dispParts(g_iDispMode)
                Exit Try
            End If

            ' A cancellation file needs a second confirmation before dataCancel runs, and
            ' declining stops without importing anything; a regular file goes to CsvFileInput with
            ' no further prompt.
            If cancelFlg = True Then
                ' 取消メッセージボックス（Yesなら次へ、ＮＯなら処理を中止で返す）
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxDefaultButton.Button2) <> System.Windows.Forms.DialogResult.OK Then
                    Exit Try
                Else
                    dataCancel(strCSVFileName)              ' 取消用CSVの取込処理
                End If
            Else
                CsvFileInput(strCSVFileName)
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' 処理進行表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub

    '******************************************************************************
    '機能：txtKanendoSum_KeyPress　過年度交付額調整欄で半角数字と-以外入力禁止にする。
    '******************************************************************************
    Private Sub txtKanendoSum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKanendoSum.KeyPress
        Try
            ' The minus sign is accepted at any position and any number of times, backspace and
            ' the digits 0 to 9 pass through, and every other key is dropped by setting Handled.
            ' Pasted text does not pass through KeyPress, so text that still does not parse is
            ' handled in LostFocus.
            If CStr(e.KeyChar) <> "-" Then
                If CStr(e.KeyChar) = vbBack Then
                    '-と半角数字の場合のImputを受け入れる
                    Exit Sub
                ElseIf ((e.KeyChar >= "0"c) AndAlso (e.KeyChar <= "9"c)) Then
                    Exit Sub
                Else
                    e.Handled = True
                End If
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

    '******************************************************************************
    '機能：txtKanendoSum_GetFocus　過年度交付額調整欄がフォーカスを得たときに通貨書式＋-と区切り文字またはVBTAB 区切り文字を削除。
    '******************************************************************************
    Private Sub txtKanendoSum_GetFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.GotFocus
        Try
            ' The character removed is the first character of zero formatted with the same pattern
            ' LostFocus uses, which is the literal prefix that pattern puts before the number, so
            ' both handlers stay tied to one format string. With commas also removed, a shown
            ' value of the prefix followed by "-12,345" becomes "-12345" for editing.
            txtKanendoSum.Text = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

    '******************************************************************************
    '機能：txtKanendoSum_LostFocus　過年度交付額調整欄がフォーカスを失った場合　通貨書式に設定
    '******************************************************************************
    Private Sub txtKanendoSum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.LostFocus
        Try
            ' lKanendoSum stays 0 when the text is empty, fails CheckSetValue or does not parse as
            ' a Long; the box then keeps its text as typed while both totals are computed as if
            ' the adjustment were 0.
            Dim lKanendoSum As Long = 0
            If clsCommon.CheckSetValue(txtKanendoSum.Text) Then
                If Long.TryParse(txtKanendoSum.Text, lKanendoSum) Then
                    ' Example: typing "-5000" gives lKanendoSum -5000, and the box shows the
                    ' prefix followed by "-5,000"; with g_lChgApplyAmount 100000 and
                    ' g_lPreDecideAmount 120000, the total becomes 95,000 and the balance -25,000.
                    txtKanendoSum.Text = lKanendoSum.ToString("\\#,0;\\-#,0")
                End If
            End If

            'txtChgApplySum　変更交付申請額計＝変更交付申請額＋過年度交付額調整
            txtChgApplySum.Text = (g_lChgApplyAmount + lKanendoSum).ToString("\\#,0;\\-#,0")

            'txtBalance 過不足額＝変更交付申請額計－交付確定済額
            txtBalance.Text = ((g_lChgApplyAmount + lKanendoSum) - g_lPreDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

#End Region

#Region "サブルーチン"

    '******************************************************************************
    '機能：Form、ボタン等の初期化
    '引数：なし
    '戻値：なし
    '******************************************************************************
    Private Sub subInit()
        ' Called first in Load, before the mode is set and before sysInitialize and dispParts run.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]subInit：開始", Nothing)

            'フォームサイズ最大
            Me.WindowState = FormWindowState.Maximized

            '都道府県、処理対象年度、学校を画面に表示
            Me.lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            ' The three labels are filled once here from clsDefine and are not refreshed by any
            ' handler in this class.
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            ' dgv 初期化
            clsCommon.dgvInitialize(dgvCsvIn, 1)
            ' The grid is made read-only, so the rows it holds can only be viewed, not edited.
            Me.dgvCsvIn.ReadOnly = True

            ' 右上の項目
            Me.txtDBunsyoNo.Enabled = False                    ' 文書番号(交付システム発）
            ' These date pickers and the past-year panel start disabled, like the document number
            ' box above; dispParts, called at the end of Load, then applies the current mode.
            Me.dtpDecideDay.Enabled = False                  ' 決裁日
            Me.dtpNotifyDay.Enabled = False                  '　申請通知日
            Me.pnlKanendo.Enabled = False                    ' 過年度交付額調整

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRGD020001][変更交付申請確認 ]subInit：終了", Nothing)
        End Try
    End Sub

#End Region
End Class
