' Builds and drives the change-grant application screen. Each button handler asks for
' confirmation, then calls clearDispData, dataSearch, dataInsert or dataCancel, and afterwards
' setDispData rebuilds the grid and totals while dispParts shows or hides controls for the current
' g_iDispMode. The handlers share form state: g_dstData holds the loaded tables, g_alCertification
' lists the IDs whose grid rows get highlighted, and g_lChgApplyAmount and g_lPreDecideAmount feed
' the total and balance text boxes. Each record takes exactly four grid rows, and the border
' painting, row highlighting and cell placement all depend on that layout.
Option Explicit On


Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    '=============================================
    '処理名：[変更交付申請]集計ボタン押下処理
    '機能　：[変更交付申請]集計ボタン押下処理
    '引数　：sender　：[変更交付申請(frmSCGD020001)]で設定されたサブルーチン(btnSum_Click)を呼び出し
    '引数　：e　　　 ：EventArgs
    '戻り値：
    '備考　：
    '=============================================
    Private Sub btnSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSum.Click
        ' The button handlers share one pattern: a trace log entry, the progress display, a
        ' confirmation prompt, and work only when the user answers OK. The Finally block hides the
        ' progress display and logs the end even when the body exits early or throws.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnSum_Click：開始")
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ呼び出し
            'Return値によって処理を分岐
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_012")) = DialogResult.OK Then
                '基本表示データを格納するクラスの定義をクリア
                clearDispData()

                ' setDataGridView highlights rows from g_alCertification, so the list is emptied
                ' before each reload to keep earlier highlights off the new grid.
                g_alCertification.Clear()

                '一覧表示モードを取得
                Dim iDispMode As Integer = dataSearch(g_dstData, enDispMode.eSearch)
                ' A return of 0 means data was found. 3 and 5 are two empty outcomes with separate
                ' messages. Any other code leaves g_iDispMode unchanged, although the displayed
                ' data has already been cleared by then.
                If iDispMode = 0 Then
                    Me.g_iDispMode = enDispMode.eSearch
                    ' setDispData rebuilds the grid and also resets the entry fields, because bSet
                    ' defaults to True.
                    setDispData(enDispMode.eSearch)
                ElseIf iDispMode = 3 Then
                    'メッセージボックス表示()
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_013"))
                    g_iDispMode = enDispMode.eDefault
                ElseIf iDispMode = 5 Then
                    'メッセージボックス表示()
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_019"))
                    g_iDispMode = enDispMode.eDefault
                End If

                'ボタン制御
                dispParts(Me.g_iDispMode)
            End If

        Catch ex As Exception
            ' Errors are passed to the shared handler instead of escaping the event, so the form
            ' stays open.
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnSum_Click：終了")
        End Try
    End Sub

    '=============================================
    '処理名：[変更交付申請]表示ボタン押下処理
    '機能　：[変更交付申請]表示ボタン押下処理
    '引数　：sender　：[変更交付申請(frmSCGD020001)]で設定されたサブルーチン(btnDisp_Click)を呼び出し
    '引数　：e　　　 ：EventArgs
    '戻り値：
    '備考　：
    '=============================================
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        Dim iDispMode As Integer        '一覧表示モード

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnDisp_Click：開始")
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ呼び出し
            'Return値によって処理を分岐
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006")) = DialogResult.OK Then

                '基本表示データを格納するクラスの定義をクリア
                clearDispData()

                g_alCertification.Clear()

                'データサーチ処理
                iDispMode = dataSearch(g_dstData, enDispMode.eDisp)

                'エラーなし
                If iDispMode = 0 Then
                    'グリッドビューの再作成
                    Me.g_iDispMode = enDispMode.eDisp
                    'データセット
                    setDispData(g_iDispMode)
                    '変更一覧0件
                ElseIf iDispMode = 3 OrElse iDispMode = 5 Then
                    'メッセージボックス表示(T_KOUFUINFO0件時)
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007"))
                    ' Unlike btnSum_Click, codes 3 and 5 share one message here. Both fall back to
                    ' the default mode, so dispParts hides the decision and output buttons.
                    g_iDispMode = enDispMode.eDefault
                End If

                'ボタン制御
                dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnDisp_Click：終了")
        End Try
    End Sub

    '=============================================
    '処理名：[変更交付申請]決定ボタン押下処理
    '機能　：[変更交付申請]決定ボタン押下処理
    '引数　：sender　：[変更交付申請(frmSCGD020001)]で設定されたサブルーチン(btnDecide_Click)を呼び出し
    '引数　：e　　　 ：EventArgs
    '戻り値：
    '備考　：
    '=============================================
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' iInsertCertification receives dataInsert's result code. strCategoryId is handed to
        ' dataInsert and reaches the user only through the code-6 warning.
        Dim iInsertCertification As Integer = 0
        Dim strCategoryId As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnDecide_Click：開始")
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ呼び出し
            'Return値によって処理を分岐
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008")) = DialogResult.OK Then

                '対象年度とデータ紐づけ情報をクリア
                g_alCertification.Clear()

                'フォルダの存在チェック
                If clsCommon.funcCheckFolder(g_OutputPath) = False Then Exit Sub

                '入力チェック
                If chkDispData() = True Then
                    ' Checks run in order: chkDispData, then tab characters anywhere on the form,
                    ' then inside pnlKanendo. Any failure leaves through Exit Sub, which still
                    ' runs the Finally block, before getDispData moves values or anything is
                    ' written.
                    If clsCommon.ContainsVbTabInTextControl(Me) = True Then Exit Sub
                    If clsCommon.ContainsVbTabInTextControl(pnlKanendo) = True Then Exit Sub
                Else
                    Exit Sub
                End If

                '表示データを格納するクラスに値を移送する
                getDispData()

                'CSVフィレル名-学校コード_西暦式年月日_時分秒を生成する
                clsCsvCommon.funcMakeCSVFileName(g_strCsvFileName)

                'CSVフルパス-ファイル名にCSVファイル名称を追記する
                g_strCsvFullFileName = g_strCsvFileName & "_B-17.csv"

                'データ更新処理
                iInsertCertification = dataInsert(strCategoryId)

                '戻り値=4(排他エラー)の時
                If iInsertCertification = 4 Then
                    'メッセージコード:MSG_017(ログインメッセージボックス)
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017"))
                    '戻り値=5(消し込み排他エラー)の時
                ElseIf iInsertCertification = 5 Then
                    'メッセージコード:MSG_018(ログインメッセージボックス)
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_018"))
                    '戻り値=6(児童台帳情報取得失敗時)の時
                ElseIf iInsertCertification = 6 Then
                    ' Code 6 passes strCategoryId as the message argument, so the warning shows
                    ' the category ID that came back from dataInsert.
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_025", strCategoryId))
                    '戻り値=1(異常時)の時
                ElseIf iInsertCertification = 1 Then
                    'メッセージコード:MSG_010(決定処理排他チェックエラー時)
                    Call clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010"))
                End If

                ' The grid and totals are rebuilt whatever code dataInsert returned, using the
                ' mode current at this point. Any IDs placed in g_alCertification by then get
                ' their four-row blocks colored.
                setDispData(Me.g_iDispMode)

                'ボタン制御
                dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnDecide_Click：終了")
        End Try
    End Sub

    '=============================================
    '処理名：[変更交付申請]クリアボタン押下処理
    '機能　：[変更交付申請]クリアボタン押下処理
    '引数　：sender　：[変更交付申請(frmSCGD020001)]で設定されたサブルーチン(btnClear_Click)を呼び出し
    '引数　：e　　　 ：EventArgs
    '戻り値：
    '備考　：
    '=============================================
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' No progress display is shown and no data is read. The handler resets the mode to default
        ' and clears the held data, so dispParts then hides the decision and output buttons and
        ' disables the entry fields.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnClear_Click：開始")

            '確認メッセージ呼び出し
            'Return値によって処理を分岐
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014")) = DialogResult.OK Then
                '一覧表示モードをもとに戻す
                Me.g_iDispMode = enDispMode.eDefault

                '基本表示データを格納するクラスの定義をクリア
                clearDispData()

                g_alCertification.Clear()

                'ボタン制御
                dispParts(Me.g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnClear_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the detail dialog for a clicked record, then rebuilds only the grid so the user's
    ''' typed entries survive.
    ''' </summary>
    Private Sub dgvRegister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "dgvRegister_CellContentClick：開始")

            ' Only clicks in column 0 on data rows open the dialog; RowIndex -1 is the header row.
            If e.ColumnIndex = 0 AndAlso e.RowIndex > -1 Then
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

                ' The dialog receives this form's dataset, the totals table and the
                ' CERTIFICATION_ID cell of the clicked row, and the grid below is rebuilt from
                ' that same dataset once it closes.
                Dim frm As New frmSCGD020002(g_dstData, g_dtKojinKoufuGokeiInfo, dgvRegister.Rows(e.RowIndex).Cells("CERTIFICATION_ID").Value)
                frm.ShowDialog()
                ' ShowDialog does not dispose the form when it closes, so it is disposed
                ' explicitly here.
                frm.Dispose()

                ' With bSet False, only the grid and g_lChgApplyAmount are refreshed. The office
                ' number, prior-year amount, remarks and total text boxes keep their current
                ' contents.
                setDispData(Me.g_iDispMode, False)

                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' The cursor is restored in Finally whether or not the dialog path completed.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "dgvRegister_CellContentClick：終了")
        End Try
    End Sub

    ' =============================================
    '機能：dgvRegister.CellPaintingイベント(明細部と総計部の罫線を制御)
    '
    '引数：sender, e : cellPaint
    '
    '戻値：
    '
    '備考：
    '
    ' =============================================
    Public Sub dgvList_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvRegister.CellPainting
        ' Each record spans four rows, so the bottom border is removed on rows 0 to 2 of every
        ' block, merging the block visually. Column 6 and columns 10 to 23 hold a separate value
        ' on each of the four rows and keep their borders. For example, row 5 (5 Mod 4 = 1) in
        ' column 2 loses its bottom border, while row 7 (7 Mod 4 = 3) keeps it and closes the
        ' block.
        Try
            If e.RowIndex > -1 And
                e.RowIndex Mod 4 < 3 And
                e.ColumnIndex <> 6 And
                (e.ColumnIndex < 10 Or e.ColumnIndex > 23) Then

                e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
            End If
        Catch ex As Exception
            'エラー処理呼び出し(共通)
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets through only '-', backspace and the half-width digits 0 to 9. A '-' is accepted at any
    ''' position, so text like "12-3" can be typed; the LostFocus handler then fails to parse it and
    ''' uses 0 in the totals.
    ''' </summary>
    Private Sub txtKanendoSum_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKanendoSum.KeyPress
        Try

            If e.KeyChar = "-" Then

                Exit Sub

            ElseIf e.KeyChar = vbBack Then
                Exit Sub
            ElseIf (e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c) Then       '[半角]数値
                Exit Sub
            Else
                ' Marking the event handled drops the keystroke before it reaches the text box.
                e.Handled = True
            End If

        Catch ex As Exception
            'エラー処理呼び出し(共通)
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    Private Sub txtKanendoSum_GetFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKanendoSum.GotFocus
        Try
            ' Strips the display formatting so the user edits a plain number. The first character
            ' of zero formatted with the display pattern is the literal backslash prefix, so
            ' "\1,234" becomes "1234" and "\-1,234" becomes "-1234".
            Me.txtKanendoSum.Text = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)
        Catch ex As Exception
            'エラー処理呼び出し(共通)
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    Private Sub txtKanendoSum_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKanendoSum.LostFocus
        Try
            ' lWork stays 0 when the box is empty or does not parse, so the totals below are still
            ' recalculated, treating the amount as zero.
            Dim lWork As Long = 0

            If clsCommon.CheckSetValue(txtKanendoSum.Text) Then
                If Long.TryParse(txtKanendoSum.Text, lWork) Then
                    ' Only parsable input is reformatted. Unparsable text is left as typed.
                    txtKanendoSum.Text = lWork.ToString("\\#,0;\\-#,0")
                End If
            End If

            ' These are the same formulas setDispData uses: total = change amount + prior-year
            ' amount, and balance = total − previous decided amount. For example, 500000 + 20000 =
            ' 520000, and 520000 − 480000 = 40000.
            txtChgApplySum.Text = (g_lChgApplyAmount + lWork).ToString("\\#,0;\\-#,0")
            txtBalance.Text = (g_lChgApplyAmount + lWork - g_lPreDecideAmount).ToString("\\#,0;\\-#,0")
        Catch ex As Exception
            'エラー処理呼び出し(共通)
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    '=============================================
    '処理名：[変更交付申請]キャンセルボタン押下処理
    '機能　：[変更交付申請]キャンセルボタン押下処理
    '引数　：sender　：[変更交付申請(frmSCGD020001)]で設定されたサブルーチン(btnCancel_Click)を呼び出し
    '引数　：e　　　 ：EventArgs
    '戻り値：
    '備考　：
    '=============================================
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim iCancel As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnCancel_Click：開始")
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ呼び出し
            'Return値によって処理を分岐
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_026")) = DialogResult.OK Then
                g_alCertification.Clear()
                'フォルダの存在チェック
                If clsCommon.funcCheckFolder(g_OutputPath) = False Then Exit Sub

                'CSVフィルキャンセル-学校コード_西暦式年月日_時分秒を生成する
                clsCsvCommon.funcMakeCSVFileName(g_strCsvFileName)

                'CSVフルパス-ファイル名にCSVファイル名称を追記する
                g_strCsvFullFileName = g_strCsvFileName & "_B-17D.csv"

                ' After the cancel, only button visibility is updated from the current mode. The
                ' grid and the totals are not rebuilt here.
                iCancel = dataCancel()
                dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "btnCancel_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' One-time screen setup: maximizes the form, shows the target year and school name, and
    ''' formats the grid headers. Errors are rethrown to the caller.
    ''' </summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "subInit：開始")

            '画面最大表示
            Me.WindowState = FormWindowState.Maximized

            '処理対象年度
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo

            '支払者名称
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '測定結果一覧(2*4)フォーマット反映
            clsCommon.dgvInitialize(dgvRegister, 1)
            dgvRegister.ReadOnly = True         '読み取り専用

            ' A 42-pixel header height gives room for the two- and three-line captions set next.
            dgvRegister.ColumnHeadersHeight = 42
            dgvRegister.Columns.Item(0).HeaderCell.Value = "詳細" & vbNewLine & "情報"
            dgvRegister.Columns.Item(6).HeaderCell.Value = "授業料額（月額）" & vbNewLine & _
                                                           "減免額（月額）" & vbNewLine & _
                                                           "支給予定額（月額）"
            dgvRegister.Columns.Item(8).HeaderCell.Value = "既交付決定額" & vbNewLine & "（個人）"

            ' The entry controls start disabled; dispParts enables them only in the search and
            ' display modes.
            Me.txtCBunSyoNo.Enabled = False                                     'C分掌課
            Me.dtpApplyDay.Enabled = False                                      '日付
            Me.pnlKanendo.Enabled = False

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a display mode to button visibility and the enabled state of the entry controls. A mode
    ''' matching no Case changes nothing except the four buttons that are always shown at the end.
    ''' </summary>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = 0)
        Try
            Select Case iDispMode
                ' Default and cancelled modes hide all decision and output buttons and lock the
                ' entry fields.
                Case enDispMode.eDefault, enDispMode.eCancel
                    Me.btnStore.Hide()
                    Me.btnDecide.Hide()                                     '決定
                    Me.btnFileOut.Hide()                                    'ファイル出力
                    Me.btnCancel.Hide()                                     'キャンセル
                    Me.dgvRegister.Columns(0).Visible = True              '選択
                    Me.pnlKanendo.Enabled = False
                    Me.txtCBunSyoNo.Enabled = False                                     'C分掌課
                    Me.dtpApplyDay.Enabled = False                                      '日付

                ' After a search, the user can store or decide, but output and cancel stay hidden.
                Case enDispMode.eSearch                                                      '変更あり
                    Me.btnStore.Show()
                    Me.btnDecide.Show()                                     '決定
                    Me.btnFileOut.Hide()                                    'ファイル出力
                    Me.btnCancel.Hide()                                     'キャンセル
                    Me.dgvRegister.Columns(0).Visible = True              '選択
                    Me.pnlKanendo.Enabled = True
                    Me.txtCBunSyoNo.Enabled = True                                     'C分掌課
                    Me.dtpApplyDay.Enabled = True                                      '日付

                ' After a decision, only output and cancel are offered. Column 0 is hidden, so the
                ' detail dialog cannot be opened.
                Case enDispMode.eDecide                                                      '出力あり
                    Me.btnStore.Hide()
                    Me.btnDecide.Hide()                                     '決定
                    Me.btnFileOut.Show()                                    'ファイル出力
                    Me.btnCancel.Show()                                     'キャンセル
                    Me.dgvRegister.Columns(0).Visible = False             '選択
                    Me.pnlKanendo.Enabled = False
                    Me.txtCBunSyoNo.Enabled = False                                     'C分掌課
                    Me.dtpApplyDay.Enabled = False                                      '日付

                ' Display mode offers every action and unlocks the entry fields.
                Case enDispMode.eDisp
                    Me.btnStore.Show()
                    Me.btnDecide.Show()                                     '決定
                    Me.btnFileOut.Show()                                    'ファイル出力
                    Me.btnCancel.Show()                                     'キャンセル
                    Me.dgvRegister.Columns(0).Visible = True              '選択
                    Me.pnlKanendo.Enabled = True
                    Me.txtCBunSyoNo.Enabled = True                                     'C分掌課
                    Me.dtpApplyDay.Enabled = True                                      '日付
            End Select

            ' These four buttons are shown in every mode, including modes that match no Case
            ' above.
            Me.btnRestore.Show()
            Me.btnSum.Show()
            Me.btnDisp.Show()
            Me.btnClose.Show()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Always rebuilds the grid and stores its amount sum in g_lChgApplyAmount. When bSet is True,
    ''' it also refills the entry and total text boxes from g_dstData.
    ''' </summary>
    Private Sub setDispData(ByVal iDispMode As Integer, Optional ByVal bSet As Boolean = True)
        Dim lKanendo As Long = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "setDispData：開始")

            'データ一覧表示
            g_lChgApplyAmount = setDataGridView()

            ' If T_KANENDO_SIKYU_INFO has no row or no amount, lKanendo stays 0 and the total
            ' equals g_lChgApplyAmount.
            If bSet = True Then
                If iDispMode = enDispMode.eDecide OrElse _
                   iDispMode = enDispMode.eDisp OrElse _
                   iDispMode = enDispMode.eSearch Then
                    ' The modification category text appears only in the decide, display and
                    ' search modes; all other modes blank it.
                    txtModifyKbn.Text = GetModifyKbnStr()
                Else
                    txtModifyKbn.Text = String.Empty
                End If

                ' These fields are blanked on every refresh before being reloaded. dtpApplyDay is
                ' not reset, so outside decide mode it keeps its previous value.
                Me.txtCBunSyoNo.Text = String.Empty
                Me.txtKanendoSum.Text = String.Empty
                Me.txtBikou.Text = String.Empty
                ' In decide mode, the office number and apply date come from the first T_KOUFUINFO
                ' row, and each is set only when clsCommon.CheckSetValue accepts it.
                If iDispMode = enDispMode.eDecide _
                       AndAlso g_dstData.Tables("T_KOUFUINFO").Rows.Count > 0 Then
                    Dim drSet As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)

                    If clsCommon.CheckSetValue(drSet("APPLY_BUNSYO_NO")) Then
                        Me.txtCBunSyoNo.Text = CStr(drSet("APPLY_BUNSYO_NO"))                           'C分掌課
                    End If
                    If clsCommon.CheckSetValue(drSet("APPLY_DAY").ToString) Then
                        Me.dtpApplyDay.Value = CDate(drSet("APPLY_DAY").ToString)                              '申請確定日
                    End If
                End If

                If (iDispMode = enDispMode.eDecide OrElse
                    iDispMode = enDispMode.eDisp OrElse
                    iDispMode = enDispMode.eSearch) Then
                    ' The prior-year amount and remarks come from the first T_KANENDO_SIKYU_INFO
                    ' row. The amount also feeds the total and balance computed below.
                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                        Dim drSet As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

                        If clsCommon.CheckSetValue(drSet("APPLY_KINGAKU")) Then
                            lKanendo = CLng(drSet("APPLY_KINGAKU"))

                            txtKanendoSum.Text = lKanendo.ToString("\\#,0;\\-#,0")
                        End If

                        If clsCommon.CheckSetValue(drSet("BIKOU")) Then
                            txtBikou.Text = CStr(drSet("BIKOU"))
                        End If
                    End If
                End If

                '学生数
                txtStudentNum.Text = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString & "人"

                '前回交付決定額(個人)
                txtPreDecideAmount.Text = g_lPreDecideAmount.ToString("\\#,0;\\-#,0")

                '変更交付申請額(個人)
                txtChgApplyAmount.Text = g_lChgApplyAmount.ToString("\\#,0;\\-#,0")

                '変更交付申請額(個人+前年度)
                txtChgApplySum.Text = (g_lChgApplyAmount + lKanendo).ToString("\\#,0;\\-#,0")

                '残額
                txtBalance.Text = (g_lChgApplyAmount + lKanendo - g_lPreDecideAmount).ToString("\\#,0;\\-#,0")
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "setGridsetDispDataDataView：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid with four rows per T_JKSDAITYO_BASE record and returns the sum of element 8
    ''' of each record's data, which is also shown in grid column 9.
    ''' </summary>
    Private Function setDataGridView() As Long
        Dim lRtnPreDecideAmount As Long = 0               '前回交付決定額(戻り値)
        Dim alData As ArrayList
        Dim iRow As Integer
        Dim iCol As Integer, iBuff As Integer
        Dim strCertificationId As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "setGridDataView：開始")

            ' Clearing the grid first is required, because rows are addressed as iRow * 4 +
            ' offset. Scroll bars stay off during the fill and are switched back on only after it
            ' succeeds.
            dgvRegister.Rows.Clear()
            dgvRegister.ScrollBars = ScrollBars.None

            For iRow = 0 To g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1
                alData = getRowData(g_dstData, g_dtKojinKoufuGokeiInfo, iRow)

                ' Converted with CLng for the sum, while the grid displays the same value through
                ' CInt.
                lRtnPreDecideAmount += CLng(alData(8))

                With dgvRegister
                    ' The first row of each block holds the single-valued fields plus item 0 of
                    ' every list-valued field: elements 5, 9 and 10 through 22 of alData.
                    .Rows.Add("編集",
                              CStr(alData(0)),
                              CStr(alData(1)),
                              CStr(alData(2)),
                              CStr(alData(3)),
                              CStr(alData(4)),
                              CType(alData(5), List(Of String)).Item(0),
                              CStr(alData(6)),
                              clsCommon.convArbchar(CInt(alData(7)).ToString),
                              clsCommon.convArbchar(CInt(alData(8)).ToString),
                              CType(alData(9), List(Of String)).Item(0),
                              CType(alData(10), List(Of Integer)).Item(0),
                              CType(alData(11), List(Of String)).Item(0),
                              CType(alData(12), List(Of String)).Item(0),
                              CType(alData(13), List(Of String)).Item(0),
                              CType(alData(14), List(Of String)).Item(0),
                              CType(alData(15), List(Of String)).Item(0),
                              CType(alData(16), List(Of String)).Item(0),
                              CType(alData(17), List(Of String)).Item(0),
                              CType(alData(18), List(Of String)).Item(0),
                              CType(alData(19), List(Of String)).Item(0),
                              CType(alData(20), List(Of String)).Item(0),
                              CType(alData(21), List(Of String)).Item(0),
                              CType(alData(22), List(Of String)).Item(0),
                              CStr(alData(23)))

                    ' Three more rows are added per record, and these take items 1 to 3 of the
                    ' same lists. Each of those lists must therefore hold at least four items, or
                    ' Item raises an out-of-range error.
                    For iCol = 1 To 3
                        .Rows.Add()

                        '授業料額
                        .Rows(iRow * 4 + iCol).Cells(6).Value = DirectCast(alData(5), List(Of String)).Item(iCol)
                        '管理番号
                        .Rows(iRow * 4 + iCol).Cells(10).Value = DirectCast(alData(9), List(Of String)).Item(iCol)
                        '月数
                        .Rows(iRow * 4 + iCol).Cells(11).Value = DirectCast(alData(10), List(Of Integer)).Item(iCol)

                        '前年度小計額、交付区分、法外減免対象児童生徒数、法外減免、法外措置分、非公表理及び未交付等、校内LANの対象校、新教育ビジョン拠点事業援助対象数
                        For iBuff = 1 To 12
                            ' alData elements 11 to 22 go to cells 12 to 23. For example, iBuff =
                            ' 1 puts alData(11) in cell 12, and iBuff = 12 puts alData(22) in cell
                            ' 23.
                            .Rows(iRow * 4 + iCol).Cells(iBuff + 11).Value = CType(alData(iBuff + 10), List(Of String)).Item(iCol)
                        Next
                    Next

                    ' Rows 1 to 3 of each block get plain text cells in column 0, replacing that
                    ' column's own cell type, so only the block's first row carries the "編集"
                    ' entry.
                    .Rows(iRow * 4 + 1).Cells(0) = New DataGridViewTextBoxCell
                    .Rows(iRow * 4 + 2).Cells(0) = New DataGridViewTextBoxCell
                    .Rows(iRow * 4 + 3).Cells(0) = New DataGridViewTextBoxCell

                End With
            Next

            ' Each ID in g_alCertification is compared with column 1 of block-start rows only
            ' (step 4). The first matching block has all four rows recolored, and then the search
            ' moves on to the next ID.
            If g_alCertification.Count > 0 Then
                For Each strCertificationId In g_alCertification
                    For iBuff = 0 To dgvRegister.Rows.Count - 1 Step 4
                        If dgvRegister.Rows(iBuff).Cells(1).Value = strCertificationId Then
                            clsCommon.dgvChangeRowsColor(dgvRegister, iBuff, 2)
                            clsCommon.dgvChangeRowsColor(dgvRegister, iBuff + 1, 2)
                            clsCommon.dgvChangeRowsColor(dgvRegister, iBuff + 2, 2)
                            clsCommon.dgvChangeRowsColor(dgvRegister, iBuff + 3, 2)
                            Exit For
                        End If
                    Next
                Next
            End If

            dgvRegister.ScrollBars = ScrollBars.Both

            ' This sum is what setDispData stores as g_lChgApplyAmount.
            Return lRtnPreDecideAmount

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[変更交付申請 ]" & "setGridDataView：終了")
        End Try
    End Function

End Class
