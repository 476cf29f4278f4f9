' Drives a form whose grid shows each student as a block of four rows, totals their amounts, and
' lets the user display, confirm, cancel or clear a submission. Every button handler follows one
' path: it asks for confirmation, clears g_alCertification, calls a data method (DataSearch,
' DataInsert or DataCancel), rebuilds the screen through setDispData and setDataGridView, and then
' calls DispParts to show or hide controls for g_iDispMode. The handlers and helpers share the
' datasets g_dstData and g_dstDecide and the amounts g_lJissekiAmount and g_lKoufuDecideAmount.
' setDispData must run before the single-month box's LostFocus recalculation, because it sets both
' of those amounts.
#Region "NameSpace"


Imports System.IO  'はじめに（Fileオブジェクトを扱うため）
Imports System.Text  '次に（Encoderオブジェクトを扱うため）
#End Region

''' <summary>
''' フォーム ： 授業料減免 実績報告
''' </summary>
''' <remarks></remarks>
Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

#Region "定数/変数定義"

#End Region

#Region "コントロール"
#End Region

#Region "イベント処理"

#Region "実績報告、交付申請時イベント"

    ''' <summary>
    ''' 表示ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        ' Holds the DataSearch result. 0 means rows were found and are shown, and 3 means nothing
        ' matched. Any other value leaves g_iDispMode unchanged, so DispParts below redraws the
        ' previous mode's buttons.
        Dim iResult As Integer

        ' Every exit from this block, including Cancel in the confirmation, passes through
        ' Finally, so the progress indicator is hidden and the end trace is written.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnDisp_Click：開始", Nothing)

            ' カーソルをビジー状態にする
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 処理を行う
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' データクリア
                ClearDispData()
                ' Certification codes are dropped before the search, so setDataGridView colours
                ' only codes that are added to the list after this point.
                g_alCertification.Clear()

                ' データ抽出処理
                iResult = Me.DataSearch(g_dstData, enDispMode.eDisp)

                ' 処理結果の判定
                If iResult = 0 Then
                    ' The mode is stored before setDispData and DispParts so both use it; eDisp
                    ' enables the panel and the date picker and shows all four action buttons.
                    g_iDispMode = enDispMode.eDisp
                    ' データ表示
                    setDispData(g_iDispMode)
                ElseIf iResult = 3 Then
                    ' データ無し
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' With no data the form falls back to the default mode, which hides the save,
                    ' confirm, cancel and output buttons.
                    g_iDispMode = enDispMode.eDefault
                End If

                ' 初期状態表示処理
                DispParts(g_iDispMode)

            End If

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        Finally

            ' カーソルを通常に戻す
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnDisp_Click：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' 交付申請確定（※）ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click

        ' 処理結果
        Dim iResult As Integer = 0
        ' エラー情報(共通系に渡し、メッセージで使用)
        Dim strErrInfo As String = ""

        ' An Exit Sub inside this Try still runs Finally, so a failed folder or character check
        ' also hides the progress indicator and writes the end trace.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnDecide_Click：開始", Nothing)

            ' カーソルをビジー状態にする
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 処理を行う
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' 認証による新規追加・変更処理を行うための格納場所（ArrayList）の中身を一掃しておく
                g_alCertification.Clear()

                ' 保存先フォルダの存在を確認
                If clsCommon.funcCheckFolder(g_OutputPath) = False Then Exit Sub

                ' 禁則文字チェック（フォーム）
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then Exit Sub
                ' The panel holding the single-month amount and remarks is checked separately from
                ' the form. Either check returning True stops the confirmation before getDispData
                ' or DataInsert runs.
                If clsCommon.ContainsVbTabInTextControl(Me.pnlKanendo, False) = True Then Exit Sub


                ' データ取得
                getDispData()

                ' 同時に出力されるCSV用にファイル名を決めておく
                clsCsvCommon.funcMakeCSVFileName(g_strCsvFileName)
                ' ファイル名を作成
                g_strCsvFullFileName = g_strCsvFileName & "_X-21.csv"

                ' A return of 6 shows a warning whose text embeds strErrInfo as it stands after
                ' this call, and 1 shows the general error. Any other value shows nothing. In
                ' every case the screen is then rebuilt from g_iDispMode.
                iResult = Me.DataInsert(strErrInfo)

                ' 終了のメッセージ表示
                If iResult = 6 Then

                    ' 実行不可警告メッセージ
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_025", strErrInfo, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ElseIf iResult = 1 Then

                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                End If

                ' データ表示処理
                setDispData(g_iDispMode)

                ' 表示モードに従って初期表示処理
                DispParts(g_iDispMode)

            End If

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        Finally

            ' カーソルを通常に戻す
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnDecide_Click：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' 交付申請取り消しボタンクリック処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Unlike confirmation, cancellation reads no screen input and does not rebuild the grid;
        ' only the button layout is refreshed afterwards.
        Dim iResult As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnCancel_Click：開始", Nothing)

            ' カーソルをビジー状態にする
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 処理を行う
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_026", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' 認証による新規追加・変更処理を行うための格納場所（ArrayList）の中身を一掃しておく
                g_alCertification.Clear()

                ' 保存先フォルダの存在を確認
                If clsCommon.funcCheckFolder(g_OutputPath) = False Then Exit Sub

                ' 同時に出力されるCSV用にファイル名を決めておく
                clsCsvCommon.funcMakeCSVFileName(g_strCsvFileName)
                ' The "_X-21D.csv" suffix keeps the cancellation CSV name apart from the
                ' "_X-21.csv" name used by the confirm button.
                g_strCsvFullFileName = g_strCsvFileName & "_X-21D.csv"

                ' サイト更新
                iResult = Me.DataCancel()

                ' エラーの場合はメッセージを表示する
                If iResult = 1 Then
                    ' Only result 1 is reported; any other value goes straight on to the button
                    ' refresh.
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

                ' 表示モードに従って初期表示処理
                DispParts(g_iDispMode)

            End If

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        Finally

            ' カーソルを通常に戻す
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnCancel_Click：終了", Nothing)

        End Try
    End Sub
    ''' <summary>
    ''' クリアボタンクリック処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnClear_Click：開始", Nothing)

            ' 処理を行う
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' The mode is reset first, so DispParts below hides the save, confirm, cancel and
                ' output buttons and disables the panel and the date picker. Unlike the other
                ' buttons, this handler shows no progress indicator.
                g_iDispMode = enDispMode.eDefault

                ' データクリア
                ClearDispData()
                g_alCertification.Clear()

                ' 初期状態表示処理
                DispParts(g_iDispMode)

            End If

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "btnClear_Click：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' 生徒連番セルクリック処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub dgvList_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellContentClick

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "dgvList_CellContentClick：開始", Nothing)

            '最左列（詳細情報ボタンが表示されている列）以外がクリックされた場合、処理を中止する。
            If e.ColumnIndex <> 0 OrElse e.RowIndex <= -1 Then

                ' Column 0 holds the detail button only on the first row of each four-row block;
                ' header clicks report RowIndex -1 and are ignored.
                Exit Sub

            End If

            ' カーソルをビジー状態にする
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The detail form receives the three shared datasets and the CERTIFICATION_ID of the
            ' clicked row. Using disposes it once the modal dialog closes.
            Using frmDetail As New frmSCPR010002(g_dstData, g_dstDecide, g_dstTeishiInfo, CStr(Me.dgvList.Rows(e.RowIndex).Cells("CERTIFICATION_ID").Value))

                ' ShowDialog blocks until the detail form closes. The grid is then rebuilt with
                ' bSet False, so the single-month amount and remarks typed on this form are not
                ' overwritten.
                frmDetail.ShowDialog()

            End Using


            ' データ表示処理
            setDispData(g_iDispMode, False)

            ' カーソルを通常に戻す
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        Finally

            ' The cursor is reset here too, because an exception skips the progress hide call in
            ' the Try block.
            Cursor.Current = System.Windows.Forms.Cursors.Default

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "dgvList_CellContentClick：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' セル内オーナードロー処理（見た目の罫線の整形）
    ''' </summary>
    ''' <param name="sender">イベントオブジェクト</param>
    ''' <param name="e">セル描画イベントデータ</param>
    ''' <remarks></remarks>
    Public Sub dgvList_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvList.CellPainting

        ' RowIndex Mod 4 gives a row's position inside its student's block. Rows at positions 0, 1
        ' and 2 lose their bottom border and position 3 keeps it, so a block reads as one cell.
        ' For example, row 5 gives 1 and merges with row 6, while row 7 gives 3 and draws the line
        ' to the next student. Header cells (RowIndex -1) are untouched.
        Try
            '処理①
            '7列目でない、かつ、４行ごと、かつ、４行目でない（つまり1・2・3行目）の場合、下罫線を消す
            If e.RowIndex > -1 _
            AndAlso e.RowIndex Mod 4 < 3 _
            AndAlso e.ColumnIndex <> 6 Then

                '処理②
                With e.AdvancedBorderStyle
                    '処理③
                    If e.ColumnIndex < 9 OrElse e.ColumnIndex > 22 Then
                        ' Columns 6 and 9 to 22 keep their borders because setDataGridView writes
                        ' a separate value into them on each of the four rows; only the
                        ' single-value columns are merged.
                        .Bottom = DataGridViewAdvancedCellBorderStyle.None
                    End If
                End With

            End If

        Catch ex As Exception

            clsCommon.subException(Me, ex)

        End Try

    End Sub

    ''' <summary>
    ''' 単月（または年度）額 キー入力処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKanendoSum.KeyPress
        Try
            ' Only minus, backspace and digits reach the box; every other key is marked handled
            ' and discarded. A minus can be typed at any position, so Long.TryParse in LostFocus
            ' decides whether the text is a number.
            Select Case e.KeyChar
                ' Empty cases let the character through unchanged.
                Case "-"
                Case Microsoft.VisualBasic.vbBack
                Case "0"c To "9"c
                Case Else
                    e.Handled = True
            End Select
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' 単月（または年度）額 フォーカス取得処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.GotFocus
        ' Formatting zero with the same pattern used for display gives the leading symbol as its
        ' first character. The symbol removed here therefore matches the one that LostFocus and
        ' setDispData add. A displayed negative such as the symbol, then "-1,234", becomes
        ' "-1234", ready for Long.TryParse.
        Try
            ' 通貨記号とカンマを除去する
            txtKanendoSum.Text = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub
    ''' <summary>
    ''' 単月（または年度）額 フォーカス喪失処理
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKanendoSum.LostFocus
        Try
            ' Stays 0 when the box is empty or does not parse. The totals below are then computed
            ' as if no single-month amount were entered, while the box keeps its raw text.
            Dim lKanendo As Long = 0

            If clsCommon.CheckSetValue(Me.txtKanendoSum.Text) Then
                If Long.TryParse(Me.txtKanendoSum.Text, lKanendo) Then
                    ' 通貨書式で表示する
                    Me.txtKanendoSum.Text = lKanendo.ToString("\\#,0;\\-#,0")
                End If
            End If
            ' 計と交付不足額を再計算する
            Me.txtApplySum.Text = (g_lJissekiAmount + lKanendo).ToString("\\#,0;\\-#,0")
            ' With g_lJissekiAmount 1,200,000, an entry of 30000 and g_lKoufuDecideAmount
            ' 1,000,000, the sum shows 1,230,000 and the shortfall 230,000. A negative shortfall
            ' uses the second section of the format, with the minus after the symbol.
            Me.txtShortSum.Text = (g_lJissekiAmount + lKanendo - Me.g_lKoufuDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

#End Region

#End Region

#Region "初期表示処理"
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubInit()

        ' Errors are rethrown to the caller instead of being reported here, while the trace in
        ' Finally is still written.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "SubInit：開始", Nothing)

            ' ウィンドウサイズを最大に
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

            ' タイトル
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            ' リストビュー 初期設定
            clsCommon.dgvInitialize(Me.dgvList, 1)

            ' The grid is read-only; the only interaction is the column-0 button handled by
            ' dgvList_CellContentClick. The header height set below leaves room for the captions
            ' split with vbCrLf.
            dgvList.ReadOnly = True

            ' ヘッダ
            Me.dgvList.ColumnHeadersHeight = 42

            ' カラムの横幅・項目名が長い行は、項目名を改行するため
            ' 詳細情報（0列目）
            Me.dgvList.Columns(0).HeaderCell.Value = "詳細" & vbCrLf & "情報"
            ' 授業料額（6列目）
            Me.dgvList.Columns(6).HeaderCell.Value = "授業料額（月額）" & vbCrLf & _
                                                     "減免額（月額）" & vbCrLf & _
                                                     "支給予定額（月額）"

            ' 交付申請日
            Me.dtpReportDay.Enabled = False

            ' グリッドビュー下の実績徴収
            Me.pnlKanendo.Enabled = False

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "SubInit：終了", Nothing)

        End Try

    End Sub
#End Region

#Region "表示制御処理"

    ''' <summary>
    ''' ボタンの制御を行う
    ''' </summary>
    ''' <param name="iDispMode">表示モード(0:初期表示状態、1:新規作成状態、2:交付済状態、3:参照状態)</param>
    ''' <remarks></remarks>
    Private Sub DispParts(Optional ByVal iDispMode As Integer = 0)

        Try

            ' eSearch and eRestore give identical layouts, as do eDefault and eCancel. eDecide is
            ' the only mode that hides the detail button column.
            Select Case iDispMode

                ' An iDispMode matching none of these cases leaves the mode-dependent controls as
                ' they were; only the four common buttons below are shown.
                Case enDispMode.eDefault
                    Me.pnlKanendo.Enabled = False
                    btnStore.Hide()
                    btnDecide.Hide()
                    btnCancel.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(0).Visible = True
                    Me.dtpReportDay.Enabled = False

                Case enDispMode.eSearch
                    Me.pnlKanendo.Enabled = True
                    btnStore.Show()
                    btnDecide.Show()
                    btnCancel.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(0).Visible = True

                    Me.dtpReportDay.Enabled = True
                Case enDispMode.eRestore
                    Me.pnlKanendo.Enabled = True
                    btnStore.Show()
                    btnDecide.Show()
                    btnCancel.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(0).Visible = True

                    Me.dtpReportDay.Enabled = True
                ' After confirmation the single-month panel and the date are locked and the detail
                ' column is hidden, leaving save, cancel and output available.
                Case enDispMode.eDecide
                    Me.pnlKanendo.Enabled = False
                    btnStore.Show()
                    btnDecide.Hide()
                    btnCancel.Show()
                    btnFileOut.Show()
                    dgvList.Columns(0).Visible = False

                    Me.dtpReportDay.Enabled = False
                Case enDispMode.eDisp
                    Me.pnlKanendo.Enabled = True
                    btnStore.Show()
                    btnDecide.Show()
                    btnCancel.Show()
                    btnFileOut.Show()
                    dgvList.Columns(0).Visible = True

                    Me.dtpReportDay.Enabled = True
                Case enDispMode.eCancel
                    Me.pnlKanendo.Enabled = False
                    btnStore.Hide()
                    btnDecide.Hide()
                    btnCancel.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(0).Visible = True

                    Me.dtpReportDay.Enabled = False
            End Select

            ' These buttons are shown in every mode, after the mode-specific part.
            btnRestore.Show()
            btnSum.Show()
            btnDisp.Show()
            btnClose.Show()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' データの表示
    ''' </summary>
    ''' <param name="iDispMode">表示モード(0:初期表示状態、1:新規作成状態、2:交付済状態、3:参照状態)</param>
    ''' <param name="bSet">金額・備考を設定するか</param>
    ''' <remarks></remarks>
    Private Sub setDispData(ByVal iDispMode As Integer, Optional ByVal bSet As Boolean = True)

        ' setDataGridView rebuilds the grid and returns the sum of every student's amount, which
        ' becomes g_lJissekiAmount. This is also the base that LostFocus adds the single-month
        ' amount to. With bSet False nothing after that step runs.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "setDispData：開始", Nothing)

            Dim lTotalAmount As Long = 0    '合計額
            Dim lKoufuAmount As Long = 0        ' 交付額
            Dim strBikou As String = ""         ' 備考
            ' Column read from the T_KANENDO_SIKYU_INFO row; it switches to DECIDE_KINGAKU when
            ' the decided figure is to be shown.
            Dim strSagen As String = "APPLY_KINGAKU"    ' 減免月額
            Dim i As Integer = 0
            Dim row As DataRow

            ' 申請額の設定
            g_lJissekiAmount = Me.setDataGridView()

            ' 単月額,備考を設定
            If bSet = True Then

                '初期化
                txtKanendoSum.Text = String.Empty
                txtBikou.Text = String.Empty

                ' The decided row in g_dstDecide is used only in search mode, when
                ' g_iLatestKoufuStateSerialNo exceeds g_iSchoolSerialNo and that table has a row.
                ' Otherwise the first row of g_dstData supplies the applied amount. If neither
                ' table has rows, the amount stays 0 and the remarks stay empty.
                If iDispMode = enDispMode.eSearch AndAlso g_iLatestKoufuStateSerialNo > g_iSchoolSerialNo AndAlso g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                    ' 交付による承諾　かつ　交付以降の処理をしている　であれば、年度額は交付分を表示
                    row = g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                    strSagen = "DECIDE_KINGAKU"

                    ' The amount and remarks are copied only when CheckSetValue accepts them;
                    ' otherwise 0 and an empty string remain.
                    If clsCommon.CheckSetValue(row.Item(strSagen)) Then
                        lKoufuAmount = row.Item(strSagen)
                    End If


                    If clsCommon.CheckSetValue(row.Item("BIKOU")) Then
                        strBikou = row.Item("BIKOU")
                    End If
                ElseIf (g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count) > 0 Then
                    row = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

                    If clsCommon.CheckSetValue(row.Item(strSagen)) Then
                        lKoufuAmount = row.Item(strSagen)
                    End If

                    If clsCommon.CheckSetValue(row.Item("BIKOU")) Then
                        strBikou = row.Item("BIKOU")
                    End If

                End If

                ' 申請額
                lTotalAmount = g_lJissekiAmount + lKoufuAmount

                ' The decided total is the T_KOUFUINFO DECIDE_KINGAKU plus the
                ' T_KANENDO_SIKYU_INFO DECIDE_KINGAKU, for example 1,000,000 + 20,000 = 1,020,000.
                Dim lKoufuKetteiGaku As Long = 0
                Dim lKanendoKoufuKetteiGaku As Long = 0

                ' 既存データから取得

                If (g_dstDecide.Tables("T_KOUFUINFO").Rows.Count > 0 AndAlso g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0) Then

                    ' g_lKoufuDecideAmount is overwritten only when both decided tables have a
                    ' row. Otherwise it keeps its earlier value, which still feeds the shortfall
                    ' here and in LostFocus.
                    lKoufuKetteiGaku = clsCommon.convNullToZero(g_dstDecide.Tables("T_KOUFUINFO").Rows(0).Item("DECIDE_KINGAKU"))
                    lKanendoKoufuKetteiGaku = clsCommon.convNullToZero(g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("DECIDE_KINGAKU"))

                    ' The boxes filled next take the student count from T_JKSDAITYO_BASE rows, one
                    ' per student, while the grid holds four rows per student. The shortfall is
                    ' lTotalAmount minus this total, e.g. 1,230,000 - 1,020,000 = 210,000.
                    g_lKoufuDecideAmount = lKoufuKetteiGaku + lKanendoKoufuKetteiGaku
                End If

                ' 申請人数
                txtStudentNum.Text = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString & "人"

                ' 申請額
                txtApplyAmount.Text = g_lJissekiAmount.ToString("\\#,0;\\-#,0")        ' 申請中

                ' 単月額
                txtKanendoSum.Text = lKoufuAmount.ToString("\\#,0;\\-#,0")

                ' 計（申請額＋単月額）
                txtApplySum.Text = lTotalAmount.ToString("\\#,0;\\-#,0")

                '決定交付額
                txtDecideSum.Text = Me.g_lKoufuDecideAmount.ToString("\\#,0;\\-#,0")

                '交付不足額
                txtShortSum.Text = (lTotalAmount - g_lKoufuDecideAmount).ToString("\\#,0;\\-#,0")

                ' 備考
                txtBikou.Text = strBikou

            End If

        Catch ex As Exception

            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "setGridsetDispDataDataView：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' データグリッドビューに表示する
    ''' </summary>
    ''' <returns>金額</returns>
    ''' <remarks></remarks>
    Private Function setDataGridView() As Long

        Dim iRecordCnt As Integer
        Dim iColCnt As Integer
        Dim i As Integer
        Dim iRowCnt As Integer
        Dim strCertificationStudentCode As String
        ' One student's values from getRowData. Items 0–4, 6, 7 and 22–25 are single values, items
        ' 5 and 8–20 are List(Of String), and item 21 is a List(Of Integer), each list holding one
        ' value per grid row of the student.
        Dim al As ArrayList
        ' Sum of item 22 over all students, returned as the function result.
        Dim lTotalAmount As Long = 0

        Try

            ' The grid is emptied and refilled from g_dstData on every call, so earlier colouring
            ' is lost and reapplied from g_alCertification at the end. Scroll bars are off while
            ' rows are added and turned back on once all rows are in.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "setGridDataView：開始", Nothing)

            '2013.04.11 Upd Start ---------- 1Reqno.7

            'カラムの内容をいったん削除します。　ポイント①
            Me.dgvList.Rows.Clear()

            'ポイント③
            Me.dgvList.ScrollBars = ScrollBars.None

            'データセット内のレコード数ループする
            For iRecordCnt = 0 To g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1

                ' 1生徒分のデータを取得する
                al = Me.getRowData(g_dstData, iRecordCnt)

                ' 総額を合算
                lTotalAmount += CLng(al(22))

                ' 必要な情報をカラムに追加する
                ' ポイント②
                With dgvList

                    ' 生徒データのデータを挿入する

                    'ポイント②
                    .Rows.Add("編集", _
                              CStr(al(0)), CStr(al(1)), CStr(al(2)), _
                              CStr(al(3)), CStr(al(4)), CType(al(5), List(Of String)).Item(0), CStr(al(6)), CStr(al(7)), _
                              CType(al(8), List(Of String)).Item(0), CType(al(9), List(Of String)).Item(0), CType(al(10), List(Of String)).Item(0), CType(al(11), List(Of String)).Item(0), CType(al(12), List(Of String)).Item(0), _
                              CType(al(13), List(Of String)).Item(0), CType(al(14), List(Of String)).Item(0), CType(al(15), List(Of String)).Item(0), CType(al(16), List(Of String)).Item(0), CType(al(17), List(Of String)).Item(0), CType(al(18), List(Of String)).Item(0), CType(al(19), List(Of String)).Item(0), CType(al(20), List(Of String)).Item(0), _
                              CType(al(21), List(Of Integer)).Item(0), CInt(al(22)), CInt(al(23)), CInt(al(24)), _
                              CStr(al(25)))

                    ' The Rows.Add above wrote the student's first row using item 0 of each list.
                    ' This loop adds three rows and fills only columns 6, 9, 10–21 and 22 from
                    ' list items 1 to 3, so each list needs at least four items. Row index
                    ' iRecordCnt * 4 + iColCnt is valid because the grid was cleared first;
                    ' student 2 occupies rows 8 to 11.
                    For iColCnt = 1 To 3
                        'ポイント②
                        .Rows.Add()

                        ' iコマ目のデータ
                        '  授業料月額（授業料）
                        .Rows.Item(iRecordCnt * 4 + iColCnt).Cells(6).Value = CType(al(5), List(Of String)).Item(iColCnt)
                        .Rows.Item(iRecordCnt * 4 + iColCnt).Cells(9).Value = CType(al(8), List(Of String)).Item(iColCnt)

                        ' 発生額1～12
                        For i = 1 To 12
                            ' Cell i + 9 takes list item i + 8: i = 1 puts al(9) into cell 10, and
                            ' i = 12 puts al(20) into cell 21.
                            .Rows.Item(iRecordCnt * 4 + iColCnt).Cells(i + 9).Value = CType(al(i + 8), List(Of String)).Item(iColCnt)
                        Next

                        ' 海外フラグ
                        .Rows.Item(iRecordCnt * 4 + iColCnt).Cells(22).Value = CType(al(21), List(Of Integer)).Item(iColCnt)
                    Next

                    ' 2～4行目の詳細情報ボタンをテキストセルに置き換える

                    For iColCnt = 1 To 3
                        ' Rows added without values get column 0 cells from the column's template.
                        ' Replacing the three extra ones with text cells leaves one detail button
                        ' per student, on the first row.
                        .Rows.Item(iRecordCnt * 4 + iColCnt).Cells(0) = New DataGridViewTextBoxCell
                    Next

                End With            ' With

            Next                ' 異なる生徒分ループ

            ' 認証がされていれば、値を黄色くし、色を変える
            If (g_alCertification.Count > 0) Then

                ' Each collected code is compared with column 1 of each block's first row only,
                ' stepping by four. On a match, all four rows of that student are recoloured and
                ' the search for that code stops.
                For Each strCertificationStudentCode In g_alCertification

                    ' 一行目のみで検索するため、４行ずつ飛ばして、行の長さまでループする
                    For iRowCnt = 0 To Me.dgvList.Rows.Count - 1 Step 4
                        ' 2列目（生徒連番）と比較する
                        If (Me.dgvList.Rows(iRowCnt).Cells(1).Value = strCertificationStudentCode) Then

                            clsCommon.dgvChangeRowsColor(Me.dgvList, iRowCnt + 0, 2)
                            clsCommon.dgvChangeRowsColor(Me.dgvList, iRowCnt + 1, 2)
                            clsCommon.dgvChangeRowsColor(Me.dgvList, iRowCnt + 2, 2)
                            clsCommon.dgvChangeRowsColor(Me.dgvList, iRowCnt + 3, 2)
                            Exit For

                        End If

                    Next

                Next

            End If

            ' ポイント③
            Me.dgvList.ScrollBars = ScrollBars.Both
            '2013.04.11 Upd End ---------- 1Reqno.7

            setDataGridView = lTotalAmount

        Catch ex As Exception

            ' Rethrown so the caller's handler reports it; the end trace is still written in
            ' Finally.
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[実績報告 ]" & "setGridDataView：終了", Nothing)

        End Try

    End Function

#End Region

End Class
