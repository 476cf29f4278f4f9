' Drives the grant application screen: confirming and registering a decision, withdrawing it,
' opening the report output dialog, showing one student's detail, and closing. Each action handler
' writes start and end trace logs, shows a progress bar and sends exceptions to subException.
' After an action the screen is refreshed through two helpers. setDispData rebuilds the grid
' through setDataGridView and fills the amount fields from the tables in the shared dataset
' g_dstData. dispParts shows or hides buttons and enables inputs according to g_iDispMode. The
' grid shows each student as a block of four rows, which setDataGridView builds and
' dgvRegister_CellPainting joins visually.
Option Explicit On

Imports KSS.Common
Imports KSS.Com
Imports KSS.FORM
Imports KSS.DB
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.Data.SQLite

Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    '**********************************************************************************
    '処  理  名：交付申請画面処理
    '関  数  名：
    '引      数：     
    '戻  り  値：
    '処理説明　：
    '**********************************************************************************

#Region "宣言部"
    ''画面ＩＤ

    ''データセット
    ''画面表示モード ( 0:構成初期表示以下:モード)
    ''帳票用ID配列

    ''出力先
    ''CSVファイル名

    ''承認済中請

#End Region

#Region "ボタンクリック"
    '*********************************************************************************
    '処  理  名：決定ボタンクリック処理
    '関  数  名：btnDecide_Click
    '引      数：sender,e
    '戻  り  値：なし
    '処理説明　：入力項目妥当性チェック、データ登録、項目クリア、表示
    '*********************************************************************************
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' Return code of dataInsert. Besides the codes listed here, 4, 5 and 6 are also handled
        ' below, each with its own warning message.
        Dim iRes As Integer ''  0:成功、1:失敗、3:決定一覧データが存在するよう警告メッセージ表示
        ' Passed to dataInsert and later inserted into message MSG_025 when the result code is 5.
        Dim strMessage As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnDecide_Click：開始", Nothing)

            ''開始
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Work starts only when the answer is OK. Button2 is passed as the default, which is
            ' the Cancel side of the OK/Cancel pair.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ''申請対象者項目クリア
                g_alCertification.Clear()

                ''CSVファイル吐き出しフォルダの存在チェック

                If funcCheckFolder(g_OutputPath) = False Then
                    ' Exit Sub inside Try still runs the Finally block, so the progress bar is
                    ' hidden and the end trace is written on this early return too.
                    Exit Sub
                End If

                ''入力項目妥当性チェック
                If chkDispData() = True Then
                    ' The tab check runs on the form and on pnlKanendo separately. A True result
                    ' from either one stops the decision before getDispData reads the inputs or
                    ' dataInsert writes anything.
                    If ContainsVbTabInTextControl(Me, False) = True OrElse ContainsVbTabInTextControl(pnlKanendo, False) = True Then
                        Exit Sub
                    End If

                    ''入力項目情報を取得
                    getDispData()

                    ''CSVファイル名生成
                    funcMakeCSVFileName(g_strCsvFileName)
                    ' A decision CSV gets the suffix _B-11, while btnCancel_Click appends _B-11D
                    ' to the same generated base name. This keeps the decision file and the
                    ' withdrawal file apart.
                    g_strCsvFullFileName = g_strCsvFileName & "_B-11.csv"

                    ''入力項目登録
                    iRes = dataInsert(strMessage)

                    ' Each non-zero code shows its own message and 0 shows none. Whatever the
                    ' code, setDispData and dispParts run afterwards, so a rejected decision still
                    ' rebuilds the grid and applies any error highlighting from g_alCertification,
                    ' which was cleared before this run.
                    If iRes = 3 Then
                        '' すでに交付申請が行われているため登録できません。
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ElseIf iRes = 4 Then
                        '' 申請対象になる学生のが１人も設定されていないので、決定ができません。
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_020", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ElseIf iRes = 5 Then
                        '' 振込額が基準額を満たさない生徒がいるため決定できません。
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_025", strMessage, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ElseIf iRes = 6 Then
                        '' 交付決定後処理未実施があるため決定できません。
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ElseIf iRes = 1 Then
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If

                    ''獲得した情報を表示
                    setDispData(g_iDispMode)

                    ''画面制御処理
                    dispParts(g_iDispMode)

                End If
            End If

        Catch exp As Exception
            subException(Me, exp)
        Finally
            ''終了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnDecide_Click：終了", Nothing)
        End Try

    End Sub

    '*********************************************************************************
    '処  理  名：終了ボタンクリック処理
    '関  数  名：btnClose_Click
    '引      数：sender,e
    '戻  り  値：なし
    '処理説明　：画面を閉じ交付申請メニューに遷移
    '*********************************************************************************
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnClose_Click：開始", Nothing)
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ''メニューに戻る
                Me.Close()
            End If

        Catch exp As Exception
            subException(Me, exp)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnClose_Click：終了", Nothing)
        End Try

    End Sub

    '*********************************************************************************
    '処  理  名：帳票出力ボタンクリック処理
    '関  数  名：btnFileOut_Click
    '引      数：sender,e：非使用
    '戻  り  値：なし
    '処理説明　：データファイル出力実行
    '*********************************************************************************
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click
        Dim frmCMFP_010001 As frmCMFP010001
        Dim h As New Hashtable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnFileOut_Click：開始", Nothing)

            ''出力指示（設定処理）
            '' 開始
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ''画面起動
            frmCMFP_010001 = New frmCMFP010001(g_arReportID, g_arReportsParam, True)

            ' ShowDialog blocks until the output dialog closes. A form shown modally is not
            ' disposed when it closes, so it is disposed explicitly here.
            frmCMFP_010001.ShowDialog()
            frmCMFP_010001.Dispose()

        Catch exp As Exception
            subException(Me, exp)
        Finally
            ' Restores the normal cursor even when the dialog or its construction threw.
            Cursor.Current = Cursors.Default
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnFileOut_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "イベント関係処理"

    '*********************************************************************************
    '処  理  名：一覧県個別クリック
    '関  数  名：dgvRegister_CellContentClick
    '引      数：
    '　　        sender : 呼出元情報
    '　　        e : イベント情報
    '戻  り  値：なし
    '処理説明　：選択明細行データセット
    '********************************************************************************
    Private Sub dgvRegister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Dim frmGrntDisp_Entry As frmSCGD010002
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]dgvRegister_CellContentClick：開始", Nothing)

            ''選択セルが表示内容が有る場所ならば
            If e.ColumnIndex = 0 AndAlso e.RowIndex > -1 Then

                ''開始
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

                '' 選択行（申請済）の表示
                frmGrntDisp_Entry = New frmSCGD010002(g_dstData, CStr(dgvRegister.Rows(e.RowIndex).Cells("CERTIFICATION_ID").Value))
                ' Only a click in column 0 of a data row reaches here, because RowIndex -1 is the
                ' header. The detail form gets the whole dataset and the CERTIFICATION_ID value of
                ' the clicked row.
                frmGrntDisp_Entry.ShowDialog()
                ' After the detail form closes, setDispData is called with bSet False. Only the
                ' grid is rebuilt, and the document number, amounts and remarks keep whatever is
                ' currently typed.
                frmGrntDisp_Entry.Dispose()

                ''獲得した情報を表示
                setDispData(g_iDispMode, False)

                ''終了
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If
        Catch exp As Exception
            subException(Me, exp)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]dgvRegister_CellContentClick：終了", Nothing)
        End Try
    End Sub

    '*********************************************************************************
    '処  理  名：申請対象者ＤｇＶの明細行の罫線を結合する
    '関  数  名：dgvRegister_CellPainting
    '引      数：
    '　　        sender : 呼出元情報
    '　　        e : イベント情報
    '戻  り  値：無し
    '処理説明　：
    '********************************************************************************
    Public Sub dgvRegister_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvRegister.CellPainting

        Try

            ' Rows come in blocks of four per student (see setDataGridView). Rows at positions 0,
            ' 1 and 2 in a block lose their bottom border, so the block reads as one record. The
            ' fourth row keeps its border as the separator. Column 6 and columns 9–22 hold a
            ' different value on each of the four lines, so they keep their borders. Example:
            ' RowIndex 5 gives 5 Mod 4 = 1, so its border is removed; RowIndex 7 gives 3, so it
            ' keeps its border.
            If e.RowIndex > -1 And e.RowIndex Mod 4 < 3 _
                And Not e.ColumnIndex = 6 _
                And Not (e.ColumnIndex >= 9 And e.ColumnIndex <= 22) Then
                ''上の行と罫線を結合する
                e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
            End If

        Catch exp As Exception
            subException(Me, exp)
        End Try
    End Sub

#End Region

#Region "フォーカスID列計算結果"

#Region "KeyPress"
    '*********************************************************************************
    '処  理  名：テキストボックスKeyPress処理
    '関  数  名：txtKanendoSum_KeyPress
    '引      数：
    '　　        sender : 呼出元情報
    '　　        e : 入力コード
    '戻  り  値：無し
    '処理説明　：テキストボックスへの入力を制限する
    '　　　　　　「－」と「０～９」が入力できる
    '********************************************************************************
    Private Sub txtKanendoSum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKanendoSum.KeyPress

        Try
            ''「-」、「0～9及びBackSpaceキー」以外は入力させない
            If e.KeyChar <> "-"c Then
                ' For any key other than "-", only Backspace and the digits 0–9 get through;
                ' everything else is swallowed by setting Handled. The "-" is accepted at any
                ' position and any number of times. Text such as 1-2 therefore fails Long.TryParse
                ' on focus loss and counts as 0 in the total.
                If e.KeyChar = vbBack Then
                    Return
                End If
                If e.KeyChar >= "0"c AndAlso e.KeyChar <= "9"c Then
                    Return
                End If

                e.Handled = True
            End If

        Catch exp As Exception
            subException(Me, exp)
        End Try

    End Sub
#End Region

#Region "GotFocus"
    '*********************************************************************************
    '処  理  名：年度内金額のテキストボックスGotFocus処理
    '関  数  名：txtKanendoSum_GetFocus
    '引      数：
    '　　        sender : オブジェクト
    '　　        e : イベント情報
    '戻  り  値：無し
    '処理説明　：数値項目から千単位カンマを除く
    '********************************************************************************
    Private Sub txtKanendoSum_GetFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKanendoSum.GotFocus
        Try
            ' Removes the formatting added on LostFocus so the user edits bare digits. The first
            ' removal takes the first character of zero formatted with the same pattern, which is
            ' the literal prefix the pattern puts before the digits. The second removal takes out
            ' every comma. Both Replace calls start at position 1 and replace all occurrences.
            Me.txtKanendoSum.Text = Replace(Replace(Me.txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty, 1, , CompareMethod.Binary), ",", String.Empty, 1, , CompareMethod.Binary)

        Catch exp As Exception
            subException(Me, exp)
        End Try
    End Sub
#End Region

#Region "LostFocus"
    '*********************************************************************************
    '処  理  名：年度内金額のテキストボックスLostFocus処理
    '関  数  名：txtKanendoSum_LostFocus
    '引      数：
    '　　        sender : オブジェクト
    '　　        e : イベント情報
    '戻  り  値：無し
    '処理説明　：数値項目へ千単位カンマを入れる
    '********************************************************************************
    Private Sub txtKanendoSum_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKanendoSum.LostFocus

        Dim dKanendoSum As Long
        Dim dApplyAmount As Long
        Dim strApplyAmount As String

        Try
            ''年度内給付
            dKanendoSum = 0
            dApplyAmount = 0

            ' If the text does not parse, it is left as typed. Long.TryParse then leaves
            ' dKanendoSum at 0, so the total below is computed without the year amount.
            If CheckSetValue(Me.txtKanendoSum.Text) Then

                If Long.TryParse(Me.txtKanendoSum.Text, dKanendoSum) Then
                    ' Reformats with the same pattern used everywhere on this screen, so GotFocus
                    ' can strip it again symmetrically.
                    Me.txtKanendoSum.Text = dKanendoSum.ToString("\\#,0;\\-#,0")
                End If
            End If

            ''今回申請分
            strApplyAmount = Replace(Replace(Me.txtApplyAmount.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty, 1, , CompareMethod.Binary), ",", String.Empty, 1, , CompareMethod.Binary)
            ' txtApplyAmount holds formatted text from setDispData, so it is stripped the same way
            ' as in GotFocus before parsing. The total is only rewritten when that amount parses.
            ' Example: a year amount of 1500 and an apply amount of 12,000 give a total shown as
            ' 13,500 with the prefix.
            If Long.TryParse(strApplyAmount, dApplyAmount) Then
                Me.txtApplySum.Text = (dKanendoSum + dApplyAmount).ToString("\\#,0;\\-#,0")
            End If

        Catch exp As Exception
            subException(Me, exp)
        End Try
    End Sub
#End Region

#End Region

#Region "取下処理押下処理"

    '*********************************************************************************
    '処  理  名：取下ボタンクリック処理
    '関  数  名：btnCancel_Click
    '引      数：sender,e
    '戻  り  値：なし
    '処理説明　：確認メッセージを出した上データ取下実行
    '*********************************************************************************
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Receives the dataCancel result. The value is not inspected in this handler, and no
        ' result message is shown from here.
        Dim iRes As Integer ''  0:成功、1:失敗、3:取下一覧データが存在しない警告メッセージ表示

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnCancel_Click：開始", Nothing)

            '' 開始
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The flow mirrors btnDecide_Click: confirm, clear g_alCertification, check the output
            ' folder, then build the file name. There is no input validation, and the CSV suffix
            ' is _B-11D.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_026", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ''申請対象者項目クリア
                g_alCertification.Clear()

                ''CSVファイル吐き出しフォルダの存在チェック

                If funcCheckFolder(g_OutputPath) = False Then
                    Exit Sub
                End If

                ''CSVファイル名生成
                funcMakeCSVFileName(g_strCsvFileName)
                ' After dataCancel, only dispParts runs. The buttons and input enabling follow
                ' g_iDispMode, but the grid and the amount fields are not redrawn here.
                g_strCsvFullFileName = g_strCsvFileName & "_B-11D.csv"

                ''データの取下
                iRes = dataCancel()

                ''画面制御処理
                dispParts(g_iDispMode)

            End If

        Catch exp As Exception
            subException(Me, exp)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]btnCancel_Click：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "内部関数"

    '**********************************************************************************
    '処  理  名：画面初期化処理
    '関  数  名：subInit
    '引      数：無し
    '戻  り  値：無し
    '処理説明　：
    '**********************************************************************************
    Private Sub subInit()
        Try
            ' The two labels use _strShoriNendo and _strSchoolName, so those must be set before
            ' subInit runs. Exceptions are rethrown to the caller rather than shown here.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]subInit：開始", Nothing)

            ''画面を最大化する
            Me.WindowState = FormWindowState.Maximized

            ''処理対象年度表示
            lblTargetYear.Text = "処理対象年度：" & _strShoriNendo

            ''学校名表示
            lblSchool.Text = "学校名称：" & _strSchoolName

            ''一覧初期化処理
            dgvInitialize(dgvRegister, 1)

            ''申請対象者ＤｇＶの操作を不可にする
            dgvRegister.ReadOnly = True

            ''申請対象者ＤｇＶのカラムヘッダー高さ確保
            dgvRegister.ColumnHeadersHeight = 42

            ''申請対象者ＤｇＶの詳細カラムのカラムヘッダーに文字列を設定
            dgvRegister.Columns(0).HeaderCell.Value = "詳細" & vbCrLf & "情報"
            ' The three-line header matches the column-6 cells, which show one line per row of a
            ' student block. ColumnHeadersHeight 42 above makes room for these multi-line headers.
            dgvRegister.Columns(6).HeaderCell.Value = "授業料額（月額）" & vbCrLf & "減免額（月額）" & vbCrLf & "支給予定額（月額）"

            ''支給情報関係の操作を不可にする

            txtCBunSyoNo.Enabled = False
            ' The inputs start locked. Only dispParts in eSearch or eDisp mode enables them.
            dtpApplyDay.Enabled = False
            pnlKanendo.Enabled = False


        Catch exp As Exception
            Throw exp
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]subInit：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Sets which buttons are visible and which inputs are enabled for the given mode. Restore,
    ''' subtotal, display and close are shown after the Select in every case. For a mode value
    ''' matching no case, the other controls keep their previous state.
    ''' </summary>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = 0)
        Try
            Select Case iDispMode

                ' Default and withdrawn states are read-only: no action buttons are shown, but the
                ' detail column stays clickable.
                Case enDispMode.eDefault, enDispMode.eCancel
                    ''登録ﾎﾞﾀﾝ 無
                    ''決定ﾎﾞﾀﾝ 無
                    btnStore.Hide()
                    btnDecide.Hide()

                    ''帳票出力 無
                    btnFileOut.Hide()
                    ''取下ボタン　無
                    btnCancel.Hide()

                    dgvRegister.Columns(0).Visible = True

                    pnlKanendo.Enabled = False
                    txtCBunSyoNo.Enabled = False
                    dtpApplyDay.Enabled = False

                ' Search state allows editing and registering or deciding, but not output or
                ' withdrawal.
                Case enDispMode.eSearch

                    ''登録ﾎﾞﾀﾝ 有
                    ''決定ﾎﾞﾀﾝ 有
                    btnStore.Show()
                    btnDecide.Show()
                    ''帳票出力 無
                    btnFileOut.Hide()
                    ''取下ボタン　無
                    btnCancel.Hide()

                    dgvRegister.Columns(0).Visible = True

                    pnlKanendo.Enabled = True
                    txtCBunSyoNo.Enabled = True
                    dtpApplyDay.Enabled = True

                ' Decided state locks the inputs and hides the detail column 0, so the detail form
                ' cannot be opened. Output and withdrawal are offered instead.
                Case enDispMode.eDecide
                    ''登録ﾎﾞﾀﾝ 無
                    ''決定ﾎﾞﾀﾝ 無
                    btnStore.Hide()
                    btnDecide.Hide()

                    ''帳票出力 有
                    btnFileOut.Show()
                    ''取下ボタン　有
                    btnCancel.Show()

                    dgvRegister.Columns(0).Visible = False

                    pnlKanendo.Enabled = False
                    txtCBunSyoNo.Enabled = False
                    dtpApplyDay.Enabled = False

                ' Display state shows all four action buttons and enables every input.
                Case enDispMode.eDisp

                    btnStore.Show()
                    btnDecide.Show()
                    btnFileOut.Show()
                    btnCancel.Show()
                    dgvRegister.Columns(0).Visible = True

                    pnlKanendo.Enabled = True
                    txtCBunSyoNo.Enabled = True
                    dtpApplyDay.Enabled = True

            End Select

            ''復元ボタン　有
            btnRestore.Show()

            ''小計更新ボタン　有
            btnSum.Show()

            ''表示ボタン　有
            btnDisp.Show()

            ''終了ボタン　有
            btnClose.Show()

        Catch exp As Exception
            Throw exp
        End Try

    End Sub

    '*********************************************************************************
    '処  理  名：データセット済データの画面表示処理
    '関  数  名：setDispData
    '引      数：
    '    　　　：iDispMode -> 0:表示モード、'1:操作モード（登録）'2:操作モード（取下）
    '	　　　：bSet('True:設定処理実施、'False:設定処理を行わない）
    '戻  り  値：無し
    '処理説明　：項目表示を設定する
    '********************************************************************************
    Private Sub setDispData(ByVal iDispMode As Integer, Optional ByVal bSet As Boolean = True)
        ' With bSet False only the grid is rebuilt. With bSet True the text fields are also
        ' cleared and refilled from g_dstData, and the student count and amount totals are
        ' recomputed. dtpApplyDay is not cleared, so it keeps its earlier value unless APPLY_DAY
        ' is loaded.
        Dim dr As DataRow
        Dim drKanendo As DataRow
        Dim drKozinSikyu As DataRow
        ' Stays 0 unless a year amount is loaded, which happens only in eDecide, eDisp or eSearch
        ' mode. In any other mode the total below equals the current apply amount.
        Dim dKanendoSum As Long = 0
        Dim dRetVal As Long = 0
        Dim dApplySum As Long = 0
        Dim bApplySumFlg As Boolean = False
        Dim distStudentCnt As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]setDispData：開始", Nothing)

            ''********************************
            ''一覧データ表示
            ''********************************
            setDataGridView()

            ''項目のクリア
            If bSet = True Then
                txtCBunSyoNo.Text = String.Empty
                txtKanendoSum.Text = String.Empty
                txtBikou.Text = String.Empty

                ' Only the first row of T_KOUFUINFO and of T_KANENDO_SIKYU_INFO is read. An empty
                ' table leaves the related fields blank after the clearing above.
                If iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eSearch Then
                    ''T_KOUFUINFOデータを取得

                    If g_dstData.Tables("T_KOUFUINFO").Rows.Count > 0 Then
                        dr = g_dstData.Tables("T_KOUFUINFO").Rows(0)

                        ''文書番号
                        If CheckSetValue(dr("APPLY_BUNSYO_NO")) Then
                            Me.txtCBunSyoNo.Text = dr("APPLY_BUNSYO_NO")
                        End If

                        ''申請年月日
                        If CheckSetValue(dr("APPLY_DAY").ToString) Then
                            ' APPLY_DAY is converted through its string form with CDate, so the
                            ' stored text must be a date that CDate can parse, or an exception
                            ' goes to the caller.
                            Me.dtpApplyDay.Value = CDate(dr("APPLY_DAY").ToString)
                        End If

                    End If

                    ''T_KANENDO_SIKYU_INFOデータを取得
                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                        drKanendo = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

                        ''申請金額
                        If CheckSetValue(drKanendo("APPLY_KINGAKU")) Then
                            dKanendoSum = drKanendo("APPLY_KINGAKU")
                            Me.txtKanendoSum.Text = dKanendoSum.ToString("\\#,0;\\-#,0")
                        End If

                        ''備考
                        If CheckSetValue(drKanendo("BIKOU")) Then
                            Me.txtBikou.Text = drKanendo("BIKOU")
                        End If

                    End If
                End If

                ''生徒数
                distStudentCnt = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count
                ' The count is the number of T_JKSDAITYO_BASE rows, the same rows setDataGridView
                ' turns into grid blocks, followed by the suffix 人.
                txtStudentNum.Text = distStudentCnt.ToString & "人"

                ''今回申請金額
                For Each drKozinSikyu In g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows
                    ' Rows whose DECIDE_SUM is unset or does not parse as Long are skipped, not
                    ' counted as errors.
                    If CheckSetValue(drKozinSikyu("DECIDE_SUM")) Then
                        If Long.TryParse(drKozinSikyu("DECIDE_SUM"), dRetVal) Then
                            dApplySum = dApplySum + dRetVal
                            bApplySumFlg = True
                        End If
                    End If
                Next

                ' If no row parsed, the apply amount shows 0. The total below is then the year
                ' amount plus the apply amount. Example: a year amount of 30000 and DECIDE_SUM
                ' values of 10000 and 20000 show 30,000 as the apply amount and 60,000 as the
                ' total.
                If bApplySumFlg Then
                    txtApplyAmount.Text = dApplySum.ToString("\\#,0;\\-#,0")
                Else
                    txtApplyAmount.Text = 0.ToString("\\#,0;\\-#,0")
                End If

                '' 年度内＋今回
                txtApplySum.Text = (dApplySum + dKanendoSum).ToString("\\#,0;\\-#,0")

            End If

        Catch exp As Exception
            Throw exp
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]setDispDataDataView：終了", Nothing)
        End Try
    End Sub

    '*********************************************************************************
    '処  理  名：一覧データ表示処理
    '関  数  名：setDataGridView
    '引      数：無し
    '戻  り  値：申請金額の合計
    '処理説明　：
    '********************************************************************************
    Private Function setDataGridView() As Long
        ' Rebuilds dgvRegister from g_dstData and returns the sum of item 7 over all students.
        ' Each student from getRowData becomes four rows. The first row holds the scalar items and
        ' element 0 of each list item, and three detail rows hold list elements 1–3. The row
        ' arithmetic i * 4 + j depends on the grid being cleared first and on exactly four rows
        ' being added per student.
        Dim drLists As ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dRetVal As Long = 0
        Dim strCertificationID As String

        ' Item 10 through item 21 are copied into cells 11 through 22 on the detail rows, which is
        ' 12 list items.
        Const DISP_ROOP_CNT As Integer = 12     ''１レコードの詳細繰返し処理

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]setGridDataView：開始", Nothing)

            ''一覧クリア
            dgvRegister.Rows.Clear()

            ''一覧のスクロールバー表示無
            dgvRegister.ScrollBars = ScrollBars.None

            ' Scroll bars are turned off while rows are added and turned back on at the end. An
            ' exception in between leaves them off, because the Catch rethrows without restoring
            ' them.
            For i = 0 To g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count - 1
                ''一覧データ取得
                drLists = getRowData(g_dstData, i)

                ''申請金額
                dRetVal = dRetVal + CLng(drLists.Item(7))

                ''一覧データ表示
                dgvRegister.Rows.Add( _
                                         "編集", _
                                         CStr(drLists.Item(0)), _
                                         CStr(drLists.Item(1)), _
                                         CStr(drLists.Item(2)), _
                                         CStr(drLists.Item(3)), _
                                         CStr(drLists.Item(4)), _
                                         CType(drLists.Item(5), List(Of String)).Item(0), _
                                         CStr(drLists.Item(6)), _
                                         clsCommon.convArbchar((CType(drLists.Item(7), Integer).ToString)), _
                                         CType(drLists.Item(8), List(Of String)).Item(0), _
                                         CType(drLists.Item(9), List(Of Integer)).Item(0), _
                                         CType(drLists.Item(10), List(Of String)).Item(0), _
                                         CType(drLists.Item(11), List(Of String)).Item(0), _
                                         CType(drLists.Item(12), List(Of String)).Item(0), _
                                         CType(drLists.Item(13), List(Of String)).Item(0), _
                                         CType(drLists.Item(14), List(Of String)).Item(0), _
                                         CType(drLists.Item(15), List(Of String)).Item(0), _
                                         CType(drLists.Item(16), List(Of String)).Item(0), _
                                         CType(drLists.Item(17), List(Of String)).Item(0), _
                                         CType(drLists.Item(18), List(Of String)).Item(0), _
                                         CType(drLists.Item(19), List(Of String)).Item(0), _
                                         CType(drLists.Item(20), List(Of String)).Item(0),
                                         CType(drLists.Item(21), List(Of String)).Item(0),
                                         CStr(drLists.Item(22)))


                ''一覧データ表示
                For j = 1 To 3
                    ' Items 5 and 8 through 21 must each hold at least four elements (indexes
                    ' 0–3), because the first row reads element 0 and the detail rows read
                    ' elements 1–3. Example: student i = 2 occupies rows 8 to 11, and j = 3 writes
                    ' row 11.
                    dgvRegister.Rows.Add()
                    dgvRegister.Rows(i * 4 + j).Cells(6).Value = CType(drLists.Item(5), List(Of String)).Item(j)   ''個人情報導出元名
                    dgvRegister.Rows(i * 4 + j).Cells(9).Value = CType(drLists.Item(8), List(Of String)).Item(j)   ''維持管理コード
                    dgvRegister.Rows(i * 4 + j).Cells(10).Value = CType(drLists.Item(9), List(Of Integer)).Item(j)     ''科目コース
                    For k = 1 To DISP_ROOP_CNT
                        ' With k from 1 to 12, cell k + 10 gets item k + 9. For example, k = 1
                        ' puts item 10 into cell 11, and k = 12 puts item 21 into cell 22.
                        dgvRegister.Rows(i * 4 + j).Cells(k + 10).Value = CType(drLists.Item(k + 9), List(Of String)).Item(j)
                    Next k
                Next j

                ''詳細行の罫線を消す
                dgvRegister.Rows(i * 4 + 1).Cells(0) = New DataGridViewTextBoxCell
                ' Replacing column 0 on the three detail rows with plain text cells leaves the
                ' "編集" content only on each student's first row.
                dgvRegister.Rows(i * 4 + 2).Cells(0) = New DataGridViewTextBoxCell
                dgvRegister.Rows(i * 4 + 3).Cells(0) = New DataGridViewTextBoxCell

            Next

            ''不整合、未申請理由 配列へデータが有る場合
            If g_alCertification.Count > 0 Then
                ' Each ID in g_alCertification is looked up in column 1 of the first rows only,
                ' stepping by 4. A match colours that row and its three detail rows with the error
                ' state. Exit For stops at the first matching block for each ID.
                For Each strCertificationID In g_alCertification
                    ''一覧をスキャンし不整合、未申請理由に設定された申請中ＩＤと一致する部分の行色を変更する
                    For k = 0 To dgvRegister.Rows.Count - 1 Step 4
                        If dgvRegister.Rows(k).Cells(1).Value = strCertificationID Then
                            dgvChangeRowsColor(dgvRegister, k, clsCommon.DGV_ROWS_STATE_ERROR)
                            dgvChangeRowsColor(dgvRegister, k + 1, clsCommon.DGV_ROWS_STATE_ERROR)
                            dgvChangeRowsColor(dgvRegister, k + 2, clsCommon.DGV_ROWS_STATE_ERROR)
                            dgvChangeRowsColor(dgvRegister, k + 3, clsCommon.DGV_ROWS_STATE_ERROR)
                            Exit For
                        End If
                    Next k
                Next
            End If

            ''一覧のスクロールバー表示有
            dgvRegister.ScrollBars = ScrollBars.Both

            ' setDispData ignores this return value and recomputes the apply amount from
            ' DECIDE_SUM instead.
            Return dRetVal

        Catch exp As System.Exception

            Throw exp

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請 ]setGridDataView：終了", Nothing)

        End Try
    End Function

#End Region

End Class
