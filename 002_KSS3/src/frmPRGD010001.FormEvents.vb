' Runs the 交付申請確認 screen. On load it sets labels, fills the report ID and parameter lists, builds
' tables and starts in input mode. The buttons then move the screen between the modes held in
' g_iDispMode: CSV取込 picks a B-11 import file or a B-11D cancel file from a fixed folder and
' imports it or deletes imported data; 結果表示 fills g_dstData and shows it only when four tables all
' have rows; 決定 validates the screen, reads it back and calls dataInsert. After each mode change
' dispParts shows or hides 決定 and ファイル出力 and enables or disables the detail fields. The 過年度額 box
' drops its "\#,0" formatting while being edited, and when it loses focus it reformats and
' recalculates the total.
Option Strict On
Option Explicit On

Imports KSS3.clsDefine
Imports GrapeCity.ActiveReports

''' <summary>
''' 交付申請確認
''' </summary>
''' <remarks></remarks>
Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

#End Region

#Region "メインロード処理"
    ''' <summary>
    ''' フォームロード時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPRGD010001_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]frmPRGD010001_Load：開始", Nothing)

            'プロパティ設定を行う
            Call subInit()

            ' The mode is set before sysInitialize and the table build, and dispParts reads it at
            ' the end of the load, so the screen opens with 決定 and ファイル出力 hidden.
            g_iDispMode = C_INPUT_MODE

            '初期処理
            Call sysInitialize(Me)

            'レポートIDを追加
            Call g_arReportID.Add(ConvReportId(C_REPORT_ID_01, _strSchoolShu, "02"))
            'パラメータをセットする
            g_arReportsParam.Add(_strTDFKCode)              '都道府県コード
            ' These parameters go into g_arReportsParam in a fixed order, and btnFileOut passes
            ' the list unchanged to the output dialog, so the order must not change.
            g_arReportsParam.Add(_strSchoolShu)             '学種
            g_arReportsParam.Add(_strSchoolCode)            '学校コード
            g_arReportsParam.Add(_strSchoolCource)          '校舎コース
            ' The fifth parameter is always the integer 0.
            g_arReportsParam.Add(0)

            'テーブル作成
            Call initMakeTable()

            'パーツ表示処理
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            ' This sits in Finally, so the end-trace line is written even when subException has
            ' handled a failure.
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]frmPRGD010001_Load：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "CSV取込"
    ''' <summary>
    ''' 「CSV取込」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnCsvIn.Click
        ' The generated file name is stored here, and only its first 15 characters are used later,
        ' as a search prefix.
        Dim strFindFullPath As String = String.Empty        'ファイルパス

        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnCsvIn_Click：開始", Nothing)

            'プログレスバー スタート
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'CSV取込しますか
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_002", "", "", ""), _
                                    MessageBoxIcon.Question, _
                                    MessageBoxButtons.OKCancel, _
                                    MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                ' Exit Sub inside Try still runs the Finally block, so the progress bar started
                ' above is hidden on cancel.
                Exit Sub
            End If

            'データをクリアする
            Call clearDispData()

            'フォルダの存在チェック
            Dim strCsvInRootPath As String = IO.Path.Combine(_strConfCsvInFolder, "06_交付申請_学校_県")   'CSV入力フォルダの配下

            ' The root import folder must exist. If it does not, the screen goes back to input
            ' mode and nothing is cleared beyond what clearDispData already removed.
            If funcCheckFolder(strCsvInRootPath) = False Then
                g_iDispMode = C_INPUT_MODE
                Call dispParts(g_iDispMode)
                Exit Sub
            End If

            ' The "99_取込済みCSV" subfolder under the root must also exist before any file is chosen,
            ' even though this method never refers to it again.
            If funcCheckFolder(IO.Path.Combine(strCsvInRootPath, "99_取込済みCSV")) = False Then
                g_iDispMode = C_INPUT_MODE
                Call dispParts(g_iDispMode)
                Exit Sub
            End If

            'フォルダのファイル存在チェック
            Dim isCancel As Boolean = False
            Dim strFindDeleteFlgFullPath As String = String.Empty
            Dim strFindInputFullPath As String = String.Empty
            ' If the generated name is shorter than 15 characters, the Substring calls below
            ' throw, and the Catch block reports the error.
            Call funcMakeCSVFileName(strFindFullPath)

            'B-11 と B-11D のファイルの有無確認
            strFindInputFullPath = strFindFullPath.Substring(0, 15) + "*_B-11.csv"         'フルパス
            strFindInputFullPath = getLatestFilePath(strCsvInRootPath, strFindInputFullPath)

            ' The same prefix is used with the _B-11D.csv ending to look for a cancel file.
            strFindDeleteFlgFullPath = strFindFullPath.Substring(0, 15) + "*_B-11D.csv"        'フルパス
            strFindDeleteFlgFullPath = getLatestFilePath(strCsvInRootPath, strFindDeleteFlgFullPath)

            '両方のCSVが返ってきた場合は、ファイル名を比較して採用するCSVを決める
            If IO.File.Exists(strFindInputFullPath) AndAlso IO.File.Exists(strFindDeleteFlgFullPath) Then
                ' When both files exist, their full paths are compared as strings. B-11 is used
                ' only when its path sorts before or equal to the B-11D path; otherwise the B-11D
                ' file wins and the run becomes a cancel.
                If (strFindInputFullPath <= strFindDeleteFlgFullPath) Then
                    strFindFullPath = strFindInputFullPath               'B-11のCSVを取込みCSVとして使用
                Else
                    ' isCancel sends control to the delete-confirmation branch below instead of
                    ' CsvFileInput.
                    isCancel = True
                    strFindFullPath = strFindDeleteFlgFullPath      'B-11DのCSVを取消しデータとして使用
                End If
            ElseIf (IO.File.Exists(strFindInputFullPath)) Then
                strFindFullPath = strFindInputFullPath                   'B-11のCSVを取込みCSVとして使用
            ElseIf (IO.File.Exists(strFindDeleteFlgFullPath)) Then
                isCancel = True
                strFindFullPath = strFindDeleteFlgFullPath          'B-11DのCSVを取消しデータとして使用
            Else
                ' Neither file was found, so the user is warned and the screen drops back to input
                ' mode.
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, _
                                                                    MessageBoxButtons.OK, _
                                                                    MessageBoxDefaultButton.Button1)
                g_iDispMode = C_INPUT_MODE
                Call dispParts(g_iDispMode)
                Exit Sub
            End If

            '取消しデータのCSVが選択された場合、確認メッセージを出して、OKならば取込み済みデータを削除する
            If (isCancel = True) Then
                '取込み済みデータを削除しますか
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_022", "", "", ""), _
                                            MessageBoxIcon.Question, _
                                            MessageBoxButtons.OKCancel, _
                                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                    ' The imported data is deleted only after a second OK. If the user cancels,
                    ' nothing is removed and g_iDispMode stays as it was.
                    Call dataCancel(strFindFullPath)
                End If
            Else
                ' A normal B-11 import. This method does not call dispParts afterwards.
                Call CsvFileInput(strFindFullPath) 'CSVファイルの取込
            End If

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            'プログレスバー ストップ
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "データ表示"
    ''' <summary>
    ''' 「結果表示」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnDisp.Click
        ' 結果表示 runs the search, checks that data exists, then either shows the data in display
        ' mode or returns to input mode.
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnDisp_Click：開始", Nothing)

            'プログレスバー スタート
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancelling here leaves the current display untouched, because clearDispData has not
            ' yet run.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_006", "", "", ""), _
                                   MessageBoxIcon.Question, _
                                   MessageBoxButtons.OKCancel, _
                                   MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            'データをクリアする
            Call clearDispData()

            '件数のカウント(0の場合はエラー 1件以上はOK)
            Call dataSearch(g_dstData, C_DISP_MODE)
            ' These tables, including those read for display, must have at least one row before the screen is filled.
            If (g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0) AndAlso _
                                                        (g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0) AndAlso _
                                                        (g_dstData.Tables("T_KOUFUINFO").Rows.Count > 0) AndAlso _
                                                        (g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0) Then

                'データが存在する場合は、画面表示する
                g_iDispMode = C_DISP_MODE
                ' In C_DISP_MODE, setDispData takes 過年度額 from DECIDE_KINGAKU rather than
                ' APPLY_KINGAKU and fills the document fields.
                Call setDispData(g_iDispMode)

            Else
                'データが存在しない場合は、画面にデータは表示しない
                Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Asterisk, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxDefaultButton.Button1)
                ' When any of the four tables is empty, the screen returns to input mode, and the
                ' clear done above leaves nothing on screen.
                g_iDispMode = C_INPUT_MODE
            End If

            'パーツ表示処理
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            'プログレスバー ストップ
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnDisp_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "決定"
    ''' <summary>
    ''' 「決定」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnDecide.Click
        ' 決定 goes through confirmation, a folder check, validation, a read of the screen, the B-13
        ' file name and dataInsert, in that order. A failure at any step ends the method before
        ' saving.
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnDecide_Click：開始", Nothing)

            'プログレスバー スタート
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancelling here ends the method before any check or write, and the Finally block
            ' still hides the progress bar.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_008", "", "", ""), _
                                   MessageBoxIcon.Question, _
                                   MessageBoxButtons.OKCancel, _
                                   MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                '処理終了
                Exit Sub
            End If

            'フォルダの存在チェック
            If funcCheckFolder(g_OutputPath) = False Then
                ' If the output folder check fails, the method ends without calling dispParts, so
                ' the mode and controls stay as they were.
                Exit Sub
            End If

            ' OrElse short-circuits: when chkDispData fails, the tab-character checks on the form
            ' and on pnlKanendo are skipped. A tab in either one stops the save.
            If (chkDispData() = False) OrElse _
                ((ContainsVbTabInTextControl(Me, False)) OrElse (ContainsVbTabInTextControl(CType(pnlKanendo, Control), False))) Then
                '入力データに誤りがある場合は処理終了
                Exit Sub
            End If

            'キャッシュメモリ上からデータを取得する
            getDispData()

            'CSVファイル名 作成
            Call funcMakeCSVFileName(g_strCsvFileName)
            ' The output name ends in _B-13.csv, while the imports read _B-11 and _B-11D files.
            g_strCsvFullFileName = g_strCsvFileName + "_B-13.csv"        'フルパス

            'データを登録する
            Dim iCheck As Integer = dataInsert(g_iDispMode)
            ' Only the return codes 7, 4, 5, 3 and 1 show a message. Any other value shows nothing
            ' and goes straight on to dispParts.
            If iCheck = 7 Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_018", "", "", ""), _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
            ElseIf iCheck = 4 Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_017", "", "", ""), _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
            ElseIf iCheck = 5 Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_019", "", "", ""), _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
            ElseIf iCheck = 3 Then
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_013", "", "", ""), _
                                        MessageBoxIcon.Exclamation, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
            ElseIf iCheck = 1 Then
                ' Code 1 is the only case shown as an error dialog; the other codes are shown as
                ' warnings.
                Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_010", "", "", ""), _
                                        MessageBoxIcon.Error, _
                                        MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
            End If

            'パーツ表示処理
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            'プログレスバー ストップ
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnDecide_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "閉じる"
    ''' <summary>
    ''' 「終了」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
       Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnClose_Click：開始", Nothing)

            ' The form closes only after the user confirms with OK.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                                    MessageBoxIcon.Question, _
                                    MessageBoxButtons.OKCancel, _
                                    MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            'フォームを閉じる
            Call Me.Close()

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "ファイル出力クリック処理"
    ''' <summary>
    ''' 「ファイル出力」ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles btnFileOut.Click
        ' The output dialog below gets only the report ID list and parameter list filled in on
        ' load.
        Dim hstParam As New Hashtable

        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnFileOut_Click：開始", Nothing)

            'プログレスバー スタート
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'レポートID以外は設定済み
            Using dlgSubForm As New frmCMFP020001(g_arReportID, g_arReportsParam, True)
                ' ShowDialog blocks until the dialog closes, and Using disposes the dialog
                ' afterwards, before the Finally block resets the cursor.
                dlgSubForm.ShowDialog()
            End Using

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
            '(カーソル戻し)
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

            'プログレスバー ストップ
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "過年度額の入力チェック(半角数値・半角マイナス以外を受け付けない)"
    ''' <summary>
    ''' 過年度額の入力チェック(半角数値・半角マイナス以外を受け付けない)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtKanendoSum.KeyPress

        Try
            ' Backspace and "-" are accepted anywhere in the text, so "--5" can be typed. When
            ' focus is lost, Long.TryParse rejects such text, and the total is then calculated
            ' with 0 for this amount.
            If CStr(e.KeyChar) = "-" OrElse CStr(e.KeyChar) = Chr(Keys.Back) Then
                '半角マイナス、BackSpaceは有効とする
                Exit Sub
            ElseIf e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c Then
                '半角数値は有効とする
                Exit Sub
            Else
                '数値以外なら無効にする
                e.Handled = True
            End If

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "過年度額フォーカス取得時の処理"
    ''' <summary>
    ''' 過年度額フォーカス取得時に体裁を整える(通貨記号等外す)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_GetFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.GotFocus
        Try
            ' The first character of 0 formatted with "\\#,0;\\-#,0" is the literal prefix the
            ' format adds. Removing it and the commas gives plain text to edit; for example
            ' "\12,345" becomes "12345" and "\-500" becomes "-500".
            txtKanendoSum.Text = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "過年度額フォーカスロスト"
    ''' <summary>
    ''' 過年度額フォーカスロスト時に通貨記号等を整え数値が入っていれば交付額に合算する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.LostFocus
        Dim lngKanendoSum As Long
        Dim lngApplyAmount As Long
        Dim strApplyAmount As String

        Try
            ' Both amounts start at 0, so a value that cannot be parsed counts as zero in the
            ' total.
            lngKanendoSum = 0
            lngApplyAmount = 0

            '過年度額の体裁を整える
            If CheckSetValue(txtKanendoSum.Text) = True Then
                ' Only text that parses as a Long is reformatted; for example "-3000" becomes
                ' "\-3,000". Text that fails to parse is left as typed, and TryParse sets
                ' lngKanendoSum to 0.
                If Long.TryParse(txtKanendoSum.Text, lngKanendoSum) = True Then
                    txtKanendoSum.Text = lngKanendoSum.ToString("\\#,0;\\-#,0")
                End If
            End If

            '数値整形
            strApplyAmount = Replace(txtApplyAmount.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty)
            ' The 交付額 text is stripped the same way as on focus, so "\120,000" becomes "120000"
            ' before parsing.
            strApplyAmount = Replace(strApplyAmount, ",", String.Empty)

            '交付額が数値変換出来る場合
            If Long.TryParse(strApplyAmount, lngApplyAmount) = True Then
                ' Worked example: 過年度額 -3000 plus 交付額 120000 gives "\117,000". If 交付額 does not
                ' parse, the total box keeps its old value.
                txtApplySum.Text = (lngKanendoSum + lngApplyAmount).ToString("\\#,0;\\-#,0")
            End If

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Call subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "プロパティ設定"
    ''' <summary>
    ''' プロパティ設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        'ログ出力開始
        Try
            ' Exceptions here are rethrown to the load handler, which reports them through
            ' subException.
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]subInit：開始", Nothing)

            Me.WindowState = FormWindowState.Maximized
            '------------------------------
            'ラベルに値を代入
            '------------------------------
            lblTDFKName.Text = "都道府県名：" & _strTDFKName
            lblTargetYear.Text = "処理対象年度：" & _strShoriNendo
            lblSchool.Text = "学校名称：" & _strSchoolName

            '-----------------------------
            'DataGridViewの初期設定
            '-----------------------------
            Call dgvInitialize(dgvCsvIn, 1)
            ' The grid is read-only; it only shows the single summary row that setDispData adds.
            dgvCsvIn.ReadOnly = True                    'データグリッドを読み込み専用に

            '-----------------------------
            '詳細部
            '-----------------------------
            '文書番号
            txtDBunsyoNo.Enabled = False

            '決定日
            dtpDecideDay.Enabled = False

            '文書発行日
            dtpNotifyDay.Enabled = False

            '過年度設定
            pnlKanendo.Enabled = False

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Throw ex
        Finally
            'ログ出力終了
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]subInit：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "ボタン制御"
    ''' <summary>
    ''' ボタン制御
    ''' </summary>
    ''' <param name="iDispMode">現在表示しているデータのモード</param>
    ''' <remarks></remarks>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = C_INPUT_MODE)
        ' Any mode value that matches no Case leaves the detail controls as they are, but the
        ' three buttons below are still shown.
        Try
            Select Case iDispMode
                Case C_INPUT_MODE       '0
                    btnDecide.Hide()
                    btnFileOut.Hide()

                    '全てのテキストボックスを入力不可にする
                    txtDBunsyoNo.Enabled = False
                    dtpDecideDay.Enabled = False
                    dtpNotifyDay.Enabled = False

                    pnlKanendo.Enabled = False         '過年度設定(全てのパーツが入力不可)

                Case C_ENTRY_MODE      '1
                    btnDecide.Show()
                    btnFileOut.Hide()
                    '全てのテキストボックスを入力可にする
                    txtDBunsyoNo.Enabled = True
                    dtpDecideDay.Enabled = True
                    dtpNotifyDay.Enabled = True

                    pnlKanendo.Enabled = True         '過年度設定(全てのパーツを入力可)

                Case C_REPORT_MODE   '2
                    btnDecide.Hide()
                    btnFileOut.Show()

                    '全てのテキストボックスを入力不可にする
                    txtDBunsyoNo.Enabled = False
                    dtpDecideDay.Enabled = False
                    dtpNotifyDay.Enabled = False

                    pnlKanendo.Enabled = False         '過年度設定(全てのパーツが入力不可)

                ' Display mode enables the document number and the two dates but keeps the 過年度
                ' panel locked and 決定 hidden, so these edits cannot be saved from this screen.
                Case C_DISP_MODE        '3
                    btnDecide.Hide()
                    btnFileOut.Show()
                    '全てのテキストボックスを入力可にする
                    txtDBunsyoNo.Enabled = True
                    dtpDecideDay.Enabled = True
                    dtpNotifyDay.Enabled = True

                    pnlKanendo.Enabled = False         '過年度設定(全てのパーツが入力不可)
            End Select

            ' CSV取込, 結果表示 and 終了 are shown in every mode.
            btnCsvIn.Show()
            btnDisp.Show()
            btnClose.Show()

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Throw ex
        End Try
    End Sub
#End Region

#Region "画面表示"
    ''' <summary>
    ''' DBから抽出したデータを表示する
    ''' </summary>
    ''' <param name="iDispMode">現在表示しているデータのモード</param>
    ''' <remarks></remarks>
    Private Sub setDispData(ByVal iDispMode As Integer)
        Dim lngData As Long
        Dim lngApplyAmount As Long
        Dim lngKanendoSum As Long
        Dim strStatus As String

        ' Only the first row of T_KOUFUINFO and of T_KANENDO_SIKYU_INFO is read. btnDisp_Click
        ' checks that both have rows before calling this, because Rows(0) on an empty table
        ' throws.
        Try
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]setDispData：開始", Nothing)

            '---------------------------------
            '入力データ
            '---------------------------------
            Dim dr As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            Dim drNSIK As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            '決定の有無
            strStatus = ConvCodeMaster(C_CATEGORY_DECIDE_FLAG, dr("STATUS").ToString)

            '交付額(T_KOUFUINFO.APPLY_KINGAKU)
            lngApplyAmount = 0
            ' CheckSetValue guards the column before parsing. An unset or unparsable value leaves
            ' the amount at 0.
            If CheckSetValue(dr("APPLY_KINGAKU")) = True Then
                If Long.TryParse(CStr(dr("APPLY_KINGAKU")), lngData) = True Then
                    lngApplyAmount = lngData
                End If
            End If

            '過年度額(T_KANENDO_SIKYU_INFO)
            lngKanendoSum = 0
            ' In entry mode 過年度額 is the amount about to be registered (APPLY_KINGAKU); in every
            ' other mode it is the decided amount (DECIDE_KINGAKU).
            If iDispMode = C_ENTRY_MODE Then
                '入力の場合は、登録しようとしている金額
                If CheckSetValue(drNSIK("APPLY_KINGAKU")) = True Then
                    If Long.TryParse(CStr(drNSIK("APPLY_KINGAKU")), lngData) = True Then
                        lngKanendoSum = lngData
                    End If
                End If
            Else
                If CheckSetValue(drNSIK("DECIDE_KINGAKU")) = True Then
                    If Long.TryParse(CStr(drNSIK("DECIDE_KINGAKU")), lngData) = True Then
                        lngKanendoSum = lngData
                    End If
                End If
            End If


            'DataGridViewにバインド
            dgvCsvIn.Rows.Add(New Object() {String.Empty, strStatus, lngApplyAmount, lngKanendoSum, (lngApplyAmount + lngKanendoSum)})

            '文書発行番号
            If iDispMode = C_REPORT_MODE OrElse iDispMode = C_DISP_MODE Then
                If CheckSetValue(dr("DECIDE_BUNSYO_NO")) = True Then
                    txtDBunsyoNo.Text = CStr(dr("DECIDE_BUNSYO_NO"))
                Else
                    txtDBunsyoNo.Text = String.Empty
                End If

                '決定日
                If CheckSetValue(dr("DECIDE_DAY").ToString) = True Then
                    ' CDate parses the stored text with the current culture. When the value is
                    ' unset, the picker keeps its previous date.
                    dtpDecideDay.Value = CDate(dr("DECIDE_DAY").ToString)
                End If

                ' T_SHINSEIINFO is not among the tables the caller checks, so its row count is
                ' tested here before Rows(0) is read.
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                    '申請情報
                    Dim drSin As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(0)

                    '文書発行日
                    If CheckSetValue(drSin("SETVALUE9").ToString) = True Then
                        dtpNotifyDay.Value = CDate(drSin("SETVALUE9").ToString)
                    End If
                End If
            End If

            '備考
            If CheckSetValue(drNSIK("BIKOU")) = True Then
                ' When BIKOU is unset, the remarks box is not written here.
                txtBikou.Text = CStr(drNSIK("BIKOU"))
            End If

            '対象生徒数
            txtStudentNum.Text = dr("TARGET_STUDENT_CNT").ToString & "人"

            '交付額
            txtApplyAmount.Text = lngApplyAmount.ToString("\\#,0;\\-#,0")

            '過年度額
            txtKanendoSum.Text = lngKanendoSum.ToString("\\#,0;\\-#,0")

            '合計額
            txtApplySum.Text = (lngApplyAmount + lngKanendoSum).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            '例外があればエラーメッセージを出して落とす
            Throw ex
        Finally
            ' The text boxes use the same "\\#,0;\\-#,0" format that the 過年度額 focus handlers strip
            ' and restore, so the LostFocus recalculation can parse 交付額 again.
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRGD010001][交付申請確認 ]setDispData：終了", Nothing)
        End Try
    End Sub
#End Region

End Class
