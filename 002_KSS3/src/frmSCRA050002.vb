' Lets the user review and edit the income details of one application at a time. The application
' is chosen by an index into the T_SHINSEIINFO table of a DataSet shared with the caller, and its
' T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU rows are found by CERTIFICATION_ID. Each display pass
' calls subInit, setDataGridView and setCellValidated(True) in that order, filling five one-row
' grids. Edits to dgvEdit3 and the checkbox rerun setCellValidated, which locks or clears amount
' cells and recomputes the total and category in dgvEdit4; g_blnCellValidating blocks re-entry.
' The save buttons run chkDgvAllVal, then updateDataRow, which writes back and recalculates.
Imports System.Text

''' <summary>
''' [収入状況届出 詳細情報変更画面]クラス
''' </summary>
''' <remarks></remarks>
Public Class frmSCRA050002

#Region "定数定義"

    '---------------------------------------------------------------------------
    ' 定数定義
    '---------------------------------------------------------------------------
    Private Const FRM_ID As String = "frmSCRA050002"            '自身のフォームID
    ''' <summary>
    ''' Shown as the window title by subInit and written, together with FRM_ID, into each trace log
    ''' line of this form; FRM_ID is also the key under which the message texts MSG_001 to MSG_014
    ''' are looked up.
    ''' </summary>
    Private Const FRM_NAME As String = "収入状況届出 詳細情報変更画面"            '自身のフォーム名称

    ''' <summary>
    ''' Category keys handed to the clsCommon code-master helpers: the same key turns a stored code
    ''' into its display name (ConvCodeMaster) and a display name back into its code
    ''' (ConvCodeMasterValue), so what is shown and what is stored stay paired.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"
    ''' <summary>
    ''' For this category the key is also passed as the item name, so ConvCodeMasterValue yields the
    ''' one value stored in SHINSEI_SHINAI_FLG when the checkbox is ticked; any other stored value
    ''' is read as unticked.
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"
    ''' <summary>
    ''' Placeholder shown in dgvEdit4 column 1 when no limit category is known; chkDgvAllVal
    ''' compares against this exact text to decide that nothing was chosen, so changing the text
    ''' here changes that check as well.
    ''' </summary>
    Private Const C_COMBOBOX_NOSELECT As String = "選択してください"
#End Region

#Region "メンバー変数"

    '---------------------------------------------------------------------------
    ' メンバー変数
    '---------------------------------------------------------------------------
    Private g_dstData As New DataSet                                '処理対象のDataSetデータ
    ''' <summary>
    ''' Second DataSet supplied by the caller; this form does not edit it itself but passes it to
    ''' the clsCalcCommon calculation routines and to funcGetJukyuLastDate.
    ''' </summary>
    Private g_dstCopy As DataSet                                    '処理対象のDataSetデータコピー
    ''' <summary>
    ''' Row index into T_SHINSEIINFO of the record on screen. subInit, setDataGridView,
    ''' updateDataRow, chkDgvAllVal and setCellValidated all read this row, so it must lie between 0
    ''' and Rows.Count - 1 whenever they run; the constructor sets it before calling them and the
    ''' navigation buttons keep it inside that range.
    ''' </summary>
    Private g_intShinseiIndex As Integer = -1                    '支援申請のindex

    ''' <summary>
    ''' Loaded once in the constructor from the school type and course, then reused by every
    ''' calculation in updateDataRow, so changes to the master during the life of the form are not
    ''' picked up.
    ''' </summary>
    Private g_drGendoMaster() As DataRow                            '制限金額マスタ検索用
    ''' <summary>
    ''' Re-entry guard: setCellValidated writes cells, which raises CellValueChanged and would call
    ''' setCellValidated again; while this flag is True those nested calls return at once, and the
    ''' Finally in setCellValidated clears it.
    ''' </summary>
    Private g_blnCellValidating As Boolean = False                  'setCellValidated 実行中（セル値の設定による再実行をしない）
    ''' <summary>
    ''' Full path of the per-school database file: the configured folder, a backslash, then the
    ''' prefecture code, school type and school code joined without separators and ending in .db.
    ''' CheckStartYmSeries opens it and the calculation routines receive it.
    ''' </summary>
    Private g_strSchoolFile As String = clsDefine._strConfDbFolder & "\" _
               & String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="dstData">収入状況届出用のDataSetデータ</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef dstData As DataSet, dstCopy As DataSet, iRowIndex As Integer)

        ' Order matters: the designer controls must exist, the data and index must be stored and
        ' the master rows loaded before subInit reads the record at g_intShinseiIndex.
        ' setCellValidated(True) then applies the lock and clear rules to the freshly loaded cells
        ' without recomputing the stored limit category, except that a ticked box clears the
        ' category anyway.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始")

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            g_dstData = dstData
            ' Only the references are kept, so every change updateDataRow makes lands in the
            ' caller's DataSet objects; dstData is ByRef, but this constructor does not reassign
            ' it.
            g_dstCopy = dstCopy
            g_intShinseiIndex = iRowIndex

            'マスタデータの取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, _
                                                               clsDefine._strSchoolCource)

            '初期処理
            subInit()
            setDataGridView()
            setCellValidated(True)
        Catch ex As Exception
            ' Construction failures are passed on to the caller instead of being shown here; the
            ' Finally still writes the end trace.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了")
        End Try
    End Sub

#Region "イベント"

    ''' <summary>
    ''' cellクリックデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles dgvEdit3.CellBeginEdit

        ' Amount columns 2, 3, 5 and 6 are shown with the currency format C0 outside editing.
        ' Clearing the column format when an edit starts lets the user edit the plain number, and
        ' it also arms dgvEdit3_CellValidating, which checks a value only while this format is
        ' empty.
        Try
            '金額の入力項目
            If e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 _
            OrElse e.ColumnIndex = 5 OrElse e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' cellクリック終了デリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles dgvEdit3.CellEndEdit

        ' Restores C0 only when the amount cell is empty or within 0 to 9999999. For example 12000
        ' goes back to currency display with no decimals, while 10000000 keeps the empty format so
        ' CellValidating keeps checking the cell. Row 0 is read directly because each grid holds a
        ' single row.
        Try
            '金額の入力項目
            If e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 _
            OrElse e.ColumnIndex = 5 OrElse e.ColumnIndex = 6 Then
                '未入力でないかつ数値かつ数値範囲以外
                If Not clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(e.ColumnIndex).Value) _
                Or (clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(e.ColumnIndex).Value) _
                AndAlso clsCommon.CheckNumRange(dgvEdit3.Rows(0).Cells(e.ColumnIndex).Value, 0, 9999999)) Then
                    'フォーマット指定
                    dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' cellセレクトデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_CellEnter(sender As Object, e As DataGridViewCellEventArgs) _
        Handles dgvEdit5.CellEnter, dgvEdit4.CellEnter, dgvEdit3.CellEnter, dgvEdit2.CellEnter, dgvEdit1.CellEnter

        ' Entering a cell starts editing with its content selected, so typing replaces the value;
        ' dgvEdit5 column 0 is the one cell not put into edit mode on entry.
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)

        Try
            'DGVのタブキー時の動きの設定
            If senderGrid.Name = "dgvEdit5" AndAlso e.ColumnIndex = 0 Then
                Exit Sub
            Else
                senderGrid.BeginEdit(True)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' cellEnterデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_Validated(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                               Handles dgvEdit1.Validated, dgvEdit2.Validated, _
                                       dgvEdit3.Validated, dgvEdit4.Validated, _
                                       dgvEdit5.Validated
        ' Passes keyboard focus from grid to grid when a grid loses focus, giving one tab path:
        ' dgvEdit1, dgvEdit2, the checkbox, dgvEdit3, dgvEdit4, dgvEdit5. Moving forward from
        ' dgvEdit1 column 5 goes to dgvEdit2 column 0, from dgvEdit2 column 7 to the checkbox,
        ' from dgvEdit3 column 6 to dgvEdit4, and from dgvEdit4 column 1 to dgvEdit5 column 0.
        ' Shift+Tab walks the same path backwards from column 0.
        Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)

        Try
            ' A grid with no current cell, such as one whose rows were just cleared, is skipped.
            If Not IsNothing(senderGrid.CurrentCell) Then
                ' MouseButtons and ModifierKeys are shared Control properties, read late-bound
                ' through sender, giving the current global state; the focus loss is treated as
                ' keyboard navigation only when no mouse button is down, so clicking elsewhere is
                ' left alone.
                If sender.MouseButtons = Windows.Forms.MouseButtons.None Then
                    ' ModifierKeys must equal Shift exactly; Shift held together with Ctrl or Alt
                    ' takes the forward branch.
                    If sender.ModifierKeys = Keys.Shift Then
                        If senderGrid.Name = "dgvEdit2" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit1.Focus()
                            dgvEdit1.Rows(0).Cells(5).Selected = True
                        ElseIf senderGrid.Name = "dgvEdit3" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then
                            chkShinseiShinaiHito.Focus()
                        ElseIf senderGrid.Name = "dgvEdit4" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit3.Focus()
                            dgvEdit3.Rows(0).Cells(6).Selected = True
                        ElseIf senderGrid.Name = "dgvEdit5" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit4.Focus()
                            dgvEdit4.Rows(0).Cells(1).Selected = True
                        ElseIf senderGrid.Name = "dgvEdit1" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then

                        End If
                    Else
                        If senderGrid.Name = "dgvEdit1" AndAlso senderGrid.CurrentCell.ColumnIndex = 5 Then
                            dgvEdit2.Focus()
                            dgvEdit2.Rows(0).Cells(0).Selected = True
                        ElseIf senderGrid.Name = "dgvEdit2" AndAlso senderGrid.CurrentCell.ColumnIndex = 7 Then
                            chkShinseiShinaiHito.Focus()
                        ElseIf senderGrid.Name = "dgvEdit3" AndAlso senderGrid.CurrentCell.ColumnIndex = 6 Then
                            ' Focus goes to dgvEdit4 without selecting a cell; its column 0 was
                            ' made read-only in subInit.
                            dgvEdit4.Focus()
                        ElseIf senderGrid.Name = "dgvEdit4" AndAlso senderGrid.CurrentCell.ColumnIndex = 1 Then
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(0).Selected = True
                        ElseIf senderGrid.Name = "dgvEdit5" AndAlso senderGrid.CurrentCell.ColumnIndex = 0 Then

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

    '鉛筆マーク対策
    Private Sub chkBoxEdit_Validated(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) _
                               Handles chkShinseiShinaiHito.Validated
        ' The checkbox sits between dgvEdit2 and dgvEdit3 in the tab path: Shift+Tab out of it
        ' selects the last cell of dgvEdit2, column 7, and Tab selects the first cell of dgvEdit3;
        ' a focus loss while a mouse button is down is ignored.
        Try
            If sender.MouseButtons = Windows.Forms.MouseButtons.None Then
                If sender.ModifierKeys = Keys.Shift Then
                    dgvEdit2.Focus()
                    dgvEdit2.Rows(0).Cells(7).Selected = True
                Else
                    dgvEdit3.Focus()
                    dgvEdit3.Rows(0).Cells(0).Selected = True
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Calls setCellValidated without its flag, so unticking the box recomputes the limit category
    ''' and total. subInit and setDataGridView also set Checked from code, which raises this event
    ''' whenever the value actually changes, so this recomputation can run while a record is being
    ''' loaded.
    ''' </summary>
    Private Sub chkShinseiShinaiHito_CheckedChanged(sender As Object, e As EventArgs) Handles chkShinseiShinaiHito.CheckedChanged
        Try
            setCellValidated()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    '''  反映して戻るボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideFront_Click(sender As Object, e As EventArgs) _
                                    Handles btnDecideFront.Click
        ' Moves to the previous record. Validation, the tab check and the write-back all act on
        ' the current record first; the index changes only after updateDataRow, which writes
        ' through the current index. Each Exit Sub inside the Try still runs the Finally, so the
        ' screen is unlocked in every case.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideFront_Click：開始")
            '画面をロック
            clsCommon.subScreenProgress(Me, 1)

            ' 入力チェック(出るのは必須項目未入力時MSG_001もしくはデータ範囲エラー時MSG_002)
            If Not chkDgvAllVal() Then Exit Sub

            'タブキーで次の項目に移動を含む場合を考慮
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then Exit Sub

            'dataTableの反映
            updateDataRow()
            ''申請index　-1
            g_intShinseiIndex = g_intShinseiIndex - 1
            ' At the first record the index drops to -1 and is put back to 0; the current record
            ' has already been saved and stays on screen without being redisplayed.
            If g_intShinseiIndex < 0 Then
                g_intShinseiIndex = 0
                'さかのぼる情報がなかった場合は終了
                Exit Sub
            End If

            '前へ戻る詳細情報表示　項目クリア
            subInit()
            'データを表示
            setDataGridView()
            'セルクリア
            setCellValidated(True)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面をアンロック
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideFront_Click：終了")
        End Try
    End Sub


    ''' <summary>
    '''  反映して次へボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(sender As Object, e As EventArgs) _
                                    Handles btnDecideBack.Click
        ' Moves to the next record in the same way as btnDecideFront_Click: validate, write back
        ' the current record, then advance the index.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始")
            '画面をロック
            clsCommon.subScreenProgress(Me, 1)

            ' 入力チェック(出るのは必須項目未入力時MSG_001もしくはデータ範囲エラー時MSG_002)
            If Not chkDgvAllVal() Then Exit Sub

            'タブキーで次の項目に移動を含む場合を考慮
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then Exit Sub

            'dataTableの反映
            updateDataRow()

            '申請index　+1
            g_intShinseiIndex = g_intShinseiIndex + 1
            ' Past the last row the index steps back; with three rows, for example, index 2
            ' becomes 3, which is greater than 2, so it returns to 2 and the saved record stays on
            ' screen.
            If g_intShinseiIndex > g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1 Then
                g_intShinseiIndex = g_intShinseiIndex - 1
                '次の情報がなかった場合は終了
                Exit Sub
            End If

            '次へ戻る詳細情報表示　項目クリア
            subInit()
            'データを表示
            setDataGridView()
            'セルクリア
            setCellValidated(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面をアンロック
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了")
        End Try
    End Sub

    ''' <summary>
    '''  反映ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(sender As Object, e As EventArgs) _
                                    Handles btnDecideEnd.Click
        ' Validates and writes back the current record, then closes the form; when a check fails
        ' its warning has already been shown and the form stays open.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始")
            '画面をロック
            clsCommon.subScreenProgress(Me, 1)

            ' 入力チェック(出るのは必須項目未入力時MSG_001もしくはデータ範囲エラー時MSG_002)
            If chkDgvAllVal() = True Then

                'タブキーで次の項目に移動を含む場合を考慮
                If clsCommon.ContainsVbTabInTextControl(Me, True) Then Exit Sub

                'dataTableの反映
                updateDataRow()

                '閉じる
                clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
                ' The Finally calls subScreenProgress(Me, 2) again after Close, so on success the
                ' unlock runs twice.
                Me.Close()

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面をアンロック
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了")
        End Try
    End Sub


    ''' <summary>
    '''  閉じるボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) _
                                Handles btnClose.Click

        ' Closes only after the user answers OK; Cancel is the default button. Edits on the
        ' current screen are not written back, but records already saved by the navigation buttons
        ' remain changed in the shared DataSet.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始")
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                                              System.Windows.Forms.MessageBoxIcon.Question, _
                                              System.Windows.Forms.MessageBoxButtons.OKCancel, _
                                              System.Windows.Forms.MessageBoxDefaultButton.Button2) _
                                           = System.Windows.Forms.DialogResult.OK Then

            Me.Close()

        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了")
    End Sub

#End Region

#Region "メソッド"

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        ' Prepares the form and grids for the record at g_intShinseiIndex; it runs from the
        ' constructor and again after each navigation, so each step here has to be safe to repeat.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始")
            'システム全体の初期化
            clsCommon.sysInitialize(Me)

            'Form名称
            Me.Text = FRM_NAME
            'アイコン設定
            clsCommon.getSystemIcon(Me)
            '最大化ボタン制御
            Me.MaximizeBox = False
            '画面拡大禁止
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            lblName1.ForeColor = Color.Red
            'グリッドの初期化(列数セット)
            clsCommon.dgvInitialize(dgvEdit1, 1)
            clsCommon.dgvInitialize(dgvEdit2, 1)
            clsCommon.dgvInitialize(dgvEdit3, 2)
            clsCommon.dgvInitialize(dgvEdit4, 2)
            clsCommon.dgvInitialize(dgvEdit5, 2)

            '項目単位に設定
            dgvEdit3.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            ' Typed columns make the grid convert entered text itself; when a conversion fails it
            ' raises DataError, which dgvEdit_DataError handles by accepting yyyyMMdd dates and
            ' integers ending in 月.
            dgvEdit2.Columns(0).ValueType = GetType(Date)
            With dgvEdit3
                .Columns(0).ValueType = GetType(Date)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(2).ValueType = GetType(Int32)
                .Columns(3).ValueType = GetType(Int32)
                .Columns(5).ValueType = GetType(Int32)
                .Columns(6).ValueType = GetType(Int32)
            End With
            dgvEdit4.Columns(0).ValueType = GetType(Int32)

            '編集不可項目設定
            clsCommon.dgvReadOnly(dgvEdit1, True)
            clsCommon.dgvReadOnly(dgvEdit2, True)
            ' dgvEdit1 and dgvEdit2 are display-only, and dgvEdit4 column 0 is locked because
            ' setCellValidated fills it with the amount total.
            clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, True)

            '所得確認クリア
            DirectCast(dgvEdit3.Columns(1), DataGridViewComboBoxColumn).Items.clear()
            ' Each combo list is cleared and its Tag reset before being refilled below, so
            ' repeated calls do not pile up items from earlier records.
            dgvEdit3.Columns(1).Tag = Nothing
            DirectCast(dgvEdit3.Columns(4), DataGridViewComboBoxColumn).Items.clear()
            dgvEdit3.Columns(4).Tag = Nothing

            '所得制限・加算の区分クリア
            DirectCast(dgvEdit4.Columns(1), DataGridViewComboBoxColumn).Items.clear()
            dgvEdit4.Columns(1).Tag = Nothing

            '所得確認　設定
            clsCommon.MakeComboCodeMaster(dgvEdit3.Columns(1), C_CATEGORY_INCOME, True)
            clsCommon.MakeComboCodeMaster(dgvEdit3.Columns(4), C_CATEGORY_INCOME, True)

            Dim drCopy() As DataRow

            ' The Select must match at least one base row for the record's CERTIFICATION_ID, since
            ' drCopy(0) is read without a count check; with no match an exception reaches the
            ' caller.
            drCopy = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' The last argument to MakeComboSyotokuGendoMaster is False when CERTIFICATION_ID_FLG
            ' is 1 and True otherwise, so the category list offered depends on that flag.
            If drCopy(0)("CERTIFICATION_ID_FLG") = 1 Then
                clsCommon.MakeComboSyotokuGendoMaster(dgvEdit4.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, False)
            Else
                clsCommon.MakeComboSyotokuGendoMaster(dgvEdit4.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, True)
            End If

            ' With CERTIFICATION_ID_FLG 1 the box stays enabled. Otherwise it is enabled only when
            ' the stored SHINSEI_SHINAI_FLG already holds the code-master value; if not, it is
            ' unticked and disabled. In that non-1 case chkDgvAllVal rejects a ticked box with
            ' MSG_014, so the user can only untick it.
            If drCopy(0)("CERTIFICATION_ID_FLG") = 1 Then   '認定取消
                chkShinseiShinaiHito.Enabled = True
            Else

                'チェック時設定
                Dim drCopy2() As DataRow
                drCopy2 = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & _
                                                                      g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

                If drCopy2(0)("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                    chkShinseiShinaiHito.Enabled = True
                Else
                    ' Unticking before disabling keeps a tick left from the previous record from
                    ' staying on a box the user cannot reach.
                    chkShinseiShinaiHito.Checked = False
                    chkShinseiShinaiHito.Enabled = False
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 詳細情報表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        ' Fills the five one-row grids from the current record: dgvEdit1 and dgvEdit2 from the
        ' base row, dgvEdit3 from the application and income rows, dgvEdit4 with the amount total
        ' and limit category, and dgvEdit5 with the remark.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：開始")

            Dim dgvCombo As DataGridViewComboBoxCell

            '項目クリア
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()

            ' Both lookups take only the first matching row for the CERTIFICATION_ID and assume
            ' there is one.
            Dim drCopy() As DataRow
            Dim drCopy2() As DataRow
            drCopy = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")
            ' The rows found here feed the Rows.Add calls below: stored codes become display names
            ' for status, course and the two confirmations, credit flag 0 shows as blank through
            ' GetCreditFlagName, and the category shows the placeholder when KASAN_KBN is empty.
            ' IIf evaluates both branches, so ConvSyotokuGendoName is called even for an empty
            ' KASAN_KBN and its result discarded.
            drCopy2 = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            'データセット(1レコード)
            dgvEdit1.Rows.Add(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID").toString, _
                              clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drCopy(0)("CERTIFICATE_STATUS").ToString), _
                              drCopy(0)("NAME").toString, _
                              drCopy(0)("NAME_KANA").toString, _
                              clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drCopy(0)("COURSE").toString), _
                               GetCreditFlagName(drCopy(0)("CREDIT_FLAG").toString))

            'データセット(2レコード)
            dgvEdit2.Rows.Add(clsCommon.cnvDateYearMonth(drCopy(0)("APPLY_DAY").toString), _
                              clsCommon.convArbchar(drCopy(0)("FEES").toString), _
                              clsCommon.convArbchar(drCopy(0)("REDUCE_AMOUNT").toString), _
                              clsCommon.convArbchar(drCopy(0)("PLAN_BASE_AMOUNT").toString), _
                              clsCommon.convArbchar(drCopy(0)("PLAN_ADD_AMOUNT").toString), _
                              clsCommon.convArbchar(drCopy(0)("PLAN_PAY_AMOUNT").toString), _
                              drCopy(0)("ZANKIKAN").toString, drCopy(0)("ALL_UNITS").toString)

            'データセット(3レコード)
            dgvEdit3.Rows.Add(clsCommon.cnvDateYearMonth(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("START_YM").toString), _
                              clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, drCopy2(0)("GUARDIAN_1_KAKUNIN").toString), _
                              clsCommon.convArbchar(drCopy2(0)("GUARDIAN_1_INCOME").toString), _
                              clsCommon.convArbchar(drCopy2(0)("GUARDIAN_1_INCOME_2").toString), _
                              clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, drCopy2(0)("GUARDIAN_2_KAKUNIN").toString), _
                              clsCommon.convArbchar(drCopy2(0)("GUARDIAN_2_INCOME").toString), _
                              clsCommon.convArbchar(drCopy2(0)("GUARDIAN_2_INCOME_2").toString))


            'データセット(4レコード)
            dgvEdit4.Rows.Add(clsCommon.cnvMoneyArbcharTotal(drCopy2(0)("GUARDIAN_1_INCOME").toString, _
                                                             drCopy2(0)("GUARDIAN_1_INCOME_2").toString, _
                                                             drCopy2(0)("GUARDIAN_2_INCOME").toString, _
                                                             drCopy2(0)("GUARDIAN_2_INCOME_2").toString), _
                                                             IIf(drCopy2(0)("KASAN_KBN").toString.Equals(""), C_COMBOBOX_NOSELECT, _
                                                                 clsCommon.ConvSyotokuGendoName(drCopy2(0)("KASAN_KBN").toString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)))

            'データセット(5レコード)
            dgvEdit5.Rows.Add(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("BIKOU").toString)
            '画面上の制御
            If drCopy(0)("CERTIFICATION_ID_FLG") = 1 Then   '認定取消
                ' With CERTIFICATION_ID_FLG 1 the box is enabled and ticked to match the stored
                ' flag; otherwise it is ticked and enabled only when the stored flag is set,
                ' matching the rule in subInit.
                chkShinseiShinaiHito.Enabled = True
                If drCopy2(0)("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                    chkShinseiShinaiHito.Checked = True
                Else
                    chkShinseiShinaiHito.Checked = False
                End If
            Else
                If drCopy2(0)("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                    chkShinseiShinaiHito.Checked = True
                    chkShinseiShinaiHito.Enabled = True
                Else
                    chkShinseiShinaiHito.Checked = False
                    chkShinseiShinaiHito.Enabled = False
                End If
            End If

            ' With the box unticked, an empty confirmation cell gets the first item of the combo
            ' list loaded in subInit. Because dgvEdit4 now has its row, this write raises
            ' CellValueChanged and runs setCellValidated, which can recompute the limit category.
            If Not chkShinseiShinaiHito.Checked Then
                '所得確認
                If dgvEdit3.Rows(0).Cells(1).Value = "" Then
                    dgvCombo = DirectCast(dgvEdit3.Rows(0).Cells(1), DataGridViewComboBoxCell)
                    dgvEdit3.Rows(0).Cells(1).Value = dgvCombo.Items(0)
                End If
                '所得確認
                If dgvEdit3.Rows(0).Cells(4).Value = "" Then
                    dgvCombo = DirectCast(dgvEdit3.Rows(0).Cells(4), DataGridViewComboBoxCell)
                    dgvEdit3.Rows(0).Cells(4).Value = dgvCombo.Items(0)
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setGridDataView：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データテーブルに値を反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDataRow()
        ' Writes the edited screen back into the current record: confirmations, amounts, limit
        ' category, target year and the no-application flag into the income row, and the remark
        ' and start month into T_SHINSEIINFO. Every caller runs chkDgvAllVal first, so the values
        ' arriving here have passed its checks.
        Dim strRole As String = String.Empty

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始")
            Dim drCompare() As DataRow
            Dim drCopy() As DataRow
            drCompare = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")
            drCopy = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")
            '所得確認 ※ 保護者1
            'コンボボックスはコードマスタの値を保持する
            If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = True Then
                ' A chosen confirmation is stored as its code-master value and an empty one as an
                ' empty string; the amount cells below are copied as their typed values, empty
                ' ones included.
                drCopy(0)("GUARDIAN_1_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(1, 0).Value)
            Else
                drCopy(0)("GUARDIAN_1_KAKUNIN") = String.Empty
            End If
            '市町村民税所得割額
            drCopy(0)("GUARDIAN_1_INCOME") = dgvEdit3.Rows(0).Cells(2).Value
            '道府県民税所得割額
            drCopy(0)("GUARDIAN_1_INCOME_2") = dgvEdit3.Rows(0).Cells(3).Value
            '所得確認 ※ 保護者2
            'コンボボックスはコードマスタの値を保持する
            If clsCommon.CheckSetValue(dgvEdit3(4, 0).Value) = True Then
                drCopy(0)("GUARDIAN_2_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(4, 0).Value)
            Else
                drCopy(0)("GUARDIAN_2_KAKUNIN") = String.Empty
            End If
            '市町村民税所得割額
            drCopy(0)("GUARDIAN_2_INCOME") = dgvEdit3.Rows(0).Cells(5).Value
            '道府県民税所得割額
            drCopy(0)("GUARDIAN_2_INCOME_2") = dgvEdit3.Rows(0).Cells(6).Value

            '所得制限・加算の区分はコードマスタの値を保持する
            drCopy(0)("KASAN_KBN") = clsCommon.ConvSyotokuGendoCode(dgvEdit4.Rows(0).Cells(1).Value, _
                                                                    clsDefine._strSchoolShu, _
                                                                    clsDefine._strSchoolCource)

            ' KASAN_KBN above is the displayed category name turned back into its code;
            ' TARGET_YEAR is overwritten with the processing year whatever year the row held
            ' before.
            drCopy(0)("TARGET_YEAR") = clsDefine._intShoriNendo

            g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("BIKOU") = dgvEdit5.Rows(0).Cells(0).Value
            '申請しない人（希望しない人） 　　規定値を保持する

            '変数初期化
            strRole = String.Empty

            If chkShinseiShinaiHito.Checked = True Then
                ' Ticked stores the code-master value for the category; unticked stores an empty
                ' string, which subInit and setDataGridView read back as unticked.
                strRole = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If

            'データセット
            drCopy(0)("SHINSEI_SHINAI_FLG") = strRole

            '開始年月
            If Not dgvEdit3.Rows(0).Cells(0).Value.ToString = "" Then

                ' With a start month set, the period division and income period are derived from
                ' the date, START_YM is stored as a date-only short date string, and the income
                ' calculation runs. With an empty start month none of these steps runs and those
                ' fields keep their earlier values.
                Dim dtmTmp As Date
                ' FormatDateTime returns a string that is converted back to Date on assignment, so
                ' any time of day is dropped before the period helpers see it.
                dtmTmp = FormatDateTime(dgvEdit3.Rows(0).Cells(0).Value, DateFormat.ShortDate)
                drCopy(0)("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dtmTmp)
                drCopy(0)("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtmTmp)
                g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("START_YM") = FormatDateTime(dgvEdit3.Rows(0).Cells(0).Value, DateFormat.ShortDate)

                '所得計算
                If g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                           g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")(0)("CREDIT_FLAG").ToString.Equals("0") Then
                    ' CREDIT_FLAG 0 selects subCalcDataForSyunyu and any other value
                    ' subCalcDataForSyunyu_Unit; both receive the two DataSets, the master rows,
                    ' the database path and the current index.
                    clsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, g_intShinseiIndex, True)
                Else
                    clsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, g_intShinseiIndex, True)
                End If

            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドビューの値入力チェック
    ''' </summary>
    ''' <returns>
    ''' True   エラー無し
    ''' False  エラー有り
    ''' </returns>
    ''' <remarks></remarks>
    Private Function chkDgvAllVal() As Boolean

        ' Runs the save checks in a fixed order and stops at the first failure, showing its
        ' warning and returning False: start month range and continuity, the no-application box,
        ' each guardian's confirmation and amounts, then the limit category. Exceptions, such as a
        ' date that does not parse, go to the calling button handler.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]chkDgvAllVal：開始")
            Dim dtmStart As DateTime
            Dim dtmEnd As DateTime
            Dim dtmStart3 As DateTime
            Dim drCopy() As DataRow
            drCopy = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            '開始年月
            With dgvEdit3.Rows(0).Cells(0)
                ' The start-month checks run only when a start month is entered; an empty start
                ' month skips this whole block.
                If clsCommon.CheckSetValue(.Value) = True Then
                    'チェック対象日時取得
                    dtmStart = Date.Parse(.Value)
                    'チェック対象日時取得
                    dtmStart3 = Date.Parse(dgvEdit2(0, 0).Value)

                    ' For statuses other than 11, 98, 22 and 24 the end date comes from
                    ' funcGetJukyuEndDate using DATE2, the application month in dgvEdit2 and
                    ' ZANKIKAN; for those four it comes from funcGetJukyuLastDate over the copy
                    ' DataSet.
                    If Not drCopy(0)("CERTIFICATE_STATUS") = "11" AndAlso _
                       Not drCopy(0)("CERTIFICATE_STATUS") = "98" AndAlso _
                       Not drCopy(0)("CERTIFICATE_STATUS") = "22" AndAlso _
                       Not drCopy(0)("CERTIFICATE_STATUS") = "24" Then

                        dtmEnd = clsCalcCommon.funcGetJukyuEndDate(drCopy(0)("DATE2").ToString, dtmStart3, drCopy(0)("ZANKIKAN"))
                    Else
                        '基準3に移行時
                        dtmEnd = clsCalcCommon.funcGetJukyuLastDate(g_dstCopy, g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID"))
                    End If

                    'チェック対象日付が範囲外のとき
                    If (dtmStart >= dtmStart3) Then
                        ' First range: the start month must not be before the application month in
                        ' dgvEdit2 nor after the end date; either failure shows MSG_010, and both
                        ' bounds count as inside.
                        If (dtmStart <= dtmEnd) Then
                            ' OK
                        Else
                            ' NG
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), _
                                     System.Windows.Forms.MessageBoxIcon.Warning, _
                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                     System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        ' NG
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), _
                                     System.Windows.Forms.MessageBoxIcon.Warning, _
                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                     System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                    '処理年度の範囲取得
                    dtmStart3 = clsCommon.funcStartDay(clsDefine._intShoriNendo)
                    ' dtmStart3 and dtmEnd are reused for the first and last day of the processing
                    ' year; a start month outside that year fails with MSG_011, both bounds again
                    ' counting as inside.
                    dtmEnd = clsCommon.funcEndDay(clsDefine._intShoriNendo)

                    'チェック対象日付が範囲外のとき
                    If (dtmStart >= dtmStart3) Then
                        If (dtmStart <= dtmEnd) Then
                            ' OK
                        Else
                            ' NG
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                     System.Windows.Forms.MessageBoxIcon.Warning, _
                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                     System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        ' NG
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                     System.Windows.Forms.MessageBoxIcon.Warning, _
                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                     System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                    '連続した日付が存在しない場合、エラーとする。
                    If Not CheckStartYmSeries(drCopy(0)("CERTIFICATION_ID").ToString, dtmStart) Then
                        ' The continuity check comes last because it opens the school database; it
                        ' is given the start month entered on screen, not the stored one.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), _
                                 System.Windows.Forms.MessageBoxIcon.Warning, _
                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                 System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If
            End With

            ' A ticked no-application box is allowed only when CERTIFICATION_ID_FLG is 1; for any
            ' other flag value the save stops with MSG_014.
            If drCopy(0)("CERTIFICATION_ID_FLG") = 1 Then   '認定取消
            Else
                If chkShinseiShinaiHito.Checked = True Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), _
                             System.Windows.Forms.MessageBoxIcon.Warning, _
                             System.Windows.Forms.MessageBoxButtons.OK, _
                             System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            '所得確認
            With dgvEdit3.Rows(0).Cells(1)
                ' Each guardian's confirmation is required only while the box is unticked.
                If chkShinseiShinaiHito.Checked = False Then
                    If clsCommon.CheckSetValue(.Value) = False Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者1の所得確認", "", ""), _
                         System.Windows.Forms.MessageBoxIcon.Warning, _
                         System.Windows.Forms.MessageBoxButtons.OK, _
                         System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            End With

            '前提チェック(所得確認が「1」:1～99)
            With dgvEdit3.Rows(0).Cells(2)
                ' Municipal amount of guardian 1. When the confirmation maps to code 1 and the box
                ' is unticked, the amount is required and must be 0 or from 100 to 9999999: 50
                ' fails with MSG_005, 0 and 100 pass, and 10000000 fails with MSG_006. In every
                ' other case an entered amount need only lie within 0 to 9999999, and an empty one
                ' passes.
                If (clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(1).Value) = True) AndAlso _
                   (clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3.Rows(0).Cells(1).Value) = 1) Then
                    If chkShinseiShinaiHito.Checked = False Then
                        If clsCommon.CheckSetValue(.Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の市町村民税所得割額", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckNumRange(.Value, 1, 99) = True Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If clsCommon.CheckSetValue(.Value) = True Then
                            If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If
                    End If
                Else
                    If clsCommon.CheckSetValue(.Value) = True Then
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                End If
            End With

            '前提チェック(所得確認が「1」:1～99)
            With dgvEdit3.Rows(0).Cells(3)
                ' The prefectural amount of guardian 1 follows the same rules, except that an
                ' empty value is required only when IsDofukenminzeiUse is true for the start
                ' month, and the 1 to 99 and range checks apply only to an entered value.
                If (clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(1).Value) = True) AndAlso _
                   (clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3.Rows(0).Cells(1).Value) = 1) Then

                    If chkShinseiShinaiHito.Checked = False Then
                        '道府県民税を使用するとき必須
                        If clsCommon.CheckSetValue(.Value) = False Then
                            If clsCommon.IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.tostring) Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の道府県民税所得割額", "", ""), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If

                        If clsCommon.CheckSetValue(.Value) = True AndAlso _
                            clsCommon.CheckNumRange(.Value, 1, 99) = True Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckSetValue(.Value) = True AndAlso _
                           clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If clsCommon.CheckSetValue(.Value) = True Then
                            If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If
                    End If
                Else
                    If clsCommon.CheckSetValue(.Value) = True Then
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                End If
            End With

            '所得確認 ※保護者2
            With dgvEdit3.Rows(0).Cells(4)
                ' Guardian 2 repeats the guardian 1 checks on columns 4, 5 and 6 with the same
                ' messages and limits.
                If chkShinseiShinaiHito.Checked = False Then
                    If clsCommon.CheckSetValue(.Value) = False Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者2の所得確認", "", ""), _
                         System.Windows.Forms.MessageBoxIcon.Warning, _
                         System.Windows.Forms.MessageBoxButtons.OK, _
                         System.Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            End With

            '前提チェック(所得確認が「1」:1～99)
            With dgvEdit3.Rows(0).Cells(5)
                If (clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(4).Value) = True) AndAlso _
                   (clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3.Rows(0).Cells(4).Value) = 1) Then
                    If chkShinseiShinaiHito.Checked = False Then
                        If clsCommon.CheckSetValue(.Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の市町村民税所得割額", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckNumRange(.Value, 1, 99) = True Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If clsCommon.CheckSetValue(.Value) = True Then
                            If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If
                    End If
                Else
                    If clsCommon.CheckSetValue(.Value) = True Then
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                End If
            End With

            '前提チェック(所得確認が「1」:1～99)
            With dgvEdit3.Rows(0).Cells(6)
                If (clsCommon.CheckSetValue(dgvEdit3.Rows(0).Cells(4).Value) = True) AndAlso _
                   (clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3.Rows(0).Cells(4).Value) = 1) Then
                    If chkShinseiShinaiHito.Checked = False Then
                        If clsCommon.CheckSetValue(.Value) = False Then
                            If clsCommon.IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.tostring) Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の道府県民税所得割額", "", ""), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If

                        If clsCommon.CheckSetValue(.Value) = True AndAlso _
                            clsCommon.CheckNumRange(.Value, 1, 99) = True Then

                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckSetValue(.Value) = True AndAlso _
                           clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If clsCommon.CheckSetValue(.Value) = True Then
                            If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                                System.Windows.Forms.MessageBoxIcon.Warning, _
                                System.Windows.Forms.MessageBoxButtons.OK, _
                                System.Windows.Forms.MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End If
                    End If
                Else
                    If clsCommon.CheckSetValue(.Value) = True Then
                        If clsCommon.CheckNumRange(.Value, 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                            System.Windows.Forms.MessageBoxIcon.Warning, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                End If
            End With

            '所得制限区分
            If dgvEdit4.Rows(0).Cells(1).Value = C_COMBOBOX_NOSELECT Then
                ' The placeholder in the category cell is rejected only when CERTIFICATION_ID_FLG
                ' is 0; with flag 1 or any other value a missing category is accepted.
                If drCopy(0)("CERTIFICATION_ID_FLG") = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "所得制限・加算の区分", "", ""), _
                     System.Windows.Forms.MessageBoxIcon.Warning, _
                     System.Windows.Forms.MessageBoxButtons.OK, _
                     System.Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]chkDgvAllVal：終了")
        End Try

        ' Reached only when every check above has passed.
        Return True
    End Function

    ''' <summary>
    ''' セルのバリデートを掛ける
    ''' </summary>
    ''' <param name="flg">Trueのとき所得制限・加算の区分の再計算を行わない</param>
    ''' <remarks></remarks>
    Private Sub setCellValidated(Optional ByVal flg As Boolean = False)

        ' A call that arrives while the guard is set does nothing, not even the recompute, so the
        ' cell writes below cannot loop back through CellValueChanged or CheckedChanged; the guard
        ' is set before the Try so the Finally clears it however the method ends.
        If g_blnCellValidating Then Exit Sub
        g_blnCellValidating = True
        Try

            '初期設定
            Dim blnIsDofukenminzeiUse As Boolean = CBool(clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.tostring))
            ' IsDofukenminzeiUse is evaluated once from the start month in dgvEdit3 column 0 and
            ' decides, in both branches below, whether the prefectural amount cells 3 and 6 stay
            ' editable.
            With dgvEdit3.Columns(0).DefaultCellStyle
                ' Checked: the municipal amounts stay open, and the prefectural amounts stay open
                ' only when the prefectural tax applies; otherwise they are cleared and locked.
                ' The category is emptied and locked, and the total reflects whatever amounts
                ' remain.
                If chkShinseiShinaiHito.Checked = True Then
                    '道府県民税を使用する
                    If blnIsDofukenminzeiUse Then
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, False)
                    Else
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True)
                        dgvEdit3(3, 0).Value = ""
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, True)
                        dgvEdit3(6, 0).Value = ""
                    End If
                    ' EndEdit commits any cell still being edited before the category and total in
                    ' dgvEdit4 are rewritten from the cells.
                    dgvEdit3.EndEdit()
                    dgvEdit4(1, 0).Value = ""
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, True) '所得制限・加算の区分 
                    dgvEdit4(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit3(2, 0).Value, _
                                                             dgvEdit3(3, 0).Value, _
                                                             dgvEdit3(5, 0).Value, _
                                                             dgvEdit3(6, 0).Value)
                    dgvEdit4.EndEdit()

                Else
                    ' Unticked: the category cell is unlocked, and each guardian's amount cells
                    ' follow that guardian's confirmation.
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)

                    '所得確認
                    If Not dgvEdit3(1, 0).Value = "" Then
                        ' Confirmation code 2 clears and locks both amounts of guardian 1; any
                        ' other code opens the municipal amount and opens the prefectural amount
                        ' only when the prefectural tax applies, otherwise clearing and locking
                        ' it. An empty confirmation leaves the cells as they were.
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(1, 0).Value) = 2 Then
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, True)
                            dgvEdit3(2, 0).Value = ""
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True)
                            dgvEdit3(3, 0).Value = ""
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, False)
                            If blnIsDofukenminzeiUse Then
                                clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, False)
                            Else
                                clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True)
                                dgvEdit3(3, 0).Value = ""
                            End If
                        End If
                        dgvEdit3.EndEdit()
                    End If
                    '所得確認
                    If Not dgvEdit3(4, 0).Value = "" Then
                        ' The same rule for guardian 2 on columns 5 and 6.
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(4, 0).Value) = 2 Then
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, True)
                            dgvEdit3(5, 0).Value = ""
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, True)
                            dgvEdit3(6, 0).Value = ""
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, False)
                            If blnIsDofukenminzeiUse Then
                                clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, False)
                            Else
                                clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, True)
                                dgvEdit3(6, 0).Value = ""
                            End If
                        End If
                        dgvEdit3.EndEdit()
                    End If

                    '各項目の金額が入力されている
                    If Not flg Then
                        ' The recompute runs only on complete inputs: blnflag stays True when both
                        ' confirmations are chosen and, for each guardian at code 1, the municipal
                        ' amount is entered and, where the prefectural tax applies, the
                        ' prefectural amount too. For example guardian 1 at code 1 with 12000
                        ' municipal and no prefectural tax, plus guardian 2 at code 2, gives True.
                        Dim blnflag As Boolean = True

                        If dgvEdit3(1, 0).Value = "" Then
                            blnflag = False
                        Else
                            If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(1, 0).Value) = "1" AndAlso _
                            Not clsCommon.CheckSetValue(dgvEdit3(2, 0).Value) Then
                                blnflag = False
                            End If
                            If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(1, 0).Value) = "1" Then
                                If blnIsDofukenminzeiUse Then
                                    If Not clsCommon.CheckSetValue(dgvEdit3(3, 0).Value) Then
                                        blnflag = False
                                    End If
                                End If
                            End If
                        End If
                        If dgvEdit3(4, 0).Value = "" Then
                            blnflag = False
                        Else
                            If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(4, 0).Value) = "1" AndAlso _
                            Not clsCommon.CheckSetValue(dgvEdit3(5, 0).Value) Then
                                blnflag = False
                            End If
                            If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(4, 0).Value) = "1" Then
                                If blnIsDofukenminzeiUse Then
                                    If Not clsCommon.CheckSetValue(dgvEdit3(6, 0).Value) Then
                                        blnflag = False
                                    End If
                                End If

                            End If
                        End If

                        '計算区分取得
                        If blnflag = True Then

                            Dim drTmp() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & _
                                                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")


                            Dim strTmpYearMonthDay As String = String.Empty

                            ' The lookup month is the start month as yyyyMM when it parses as a
                            ' date; otherwise it is the processing year followed by 04.
                            If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso IsDate(dgvEdit3(0, 0).Value.ToString) Then
                                strTmpYearMonthDay = CDate(dgvEdit3(0, 0).Value.ToString()).ToString("yyyyMM")
                            Else
                                strTmpYearMonthDay = clsDefine._intShoriNendo.toString & "04"
                            End If
                            ' funcRsltSyotokuGendo receives the school type and course, the lookup
                            ' month, each guardian's confirmation code with its two amounts, and
                            ' the base row's CERTIFICATION_ID_FLG, and returns its result as an
                            ' ArrayList.
                            Dim strSyotokuGendk As ArrayList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, _
                                                                                            clsDefine._strSchoolCource, _
                                                                                            strTmpYearMonthDay, _
                                                                                            clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(1, 0).Value), _
                                                                                            dgvEdit3(2, 0).Value, _
                                                                                            dgvEdit3(3, 0).Value, _
                                                                                            clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit3(4, 0).Value), _
                                                                                            dgvEdit3(5, 0).Value, _
                                                                                            dgvEdit3(6, 0).Value, _
                                                                                            drTmp(0)("CERTIFICATION_ID_FLG").ToString)
                            ' Only a five-element result is used: element 4 is a category code,
                            ' shown by name, or as the placeholder when empty. Any other count
                            ' leaves the category cell unchanged, while the total below is
                            ' refreshed regardless.
                            If strSyotokuGendk.Count = 5 Then

                                dgvEdit4(1, 0).Value = IIf(strSyotokuGendk(4).ToString.Equals(""), C_COMBOBOX_NOSELECT, _
                                                           clsCommon.ConvSyotokuGendoName(strSyotokuGendk(4).ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource))
                            End If



                            dgvEdit4(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit3(2, 0).Value, _
                                                                                  dgvEdit3(3, 0).Value, _
                                                                                  dgvEdit3(5, 0).Value, _
                                                                                  dgvEdit3(6, 0).Value)
                            dgvEdit4.EndEdit()
                        Else
                            ' Incomplete inputs reset the category to the placeholder and empty
                            ' the total, so chkDgvAllVal asks for a category when
                            ' CERTIFICATION_ID_FLG is 0.
                            dgvEdit4(1, 0).Value = C_COMBOBOX_NOSELECT
                            dgvEdit4(0, 0).Value = ""
                            dgvEdit4.EndEdit()
                        End If

                    End If
                End If
            End With

        Catch ex As Exception
            Throw ex
        Finally
            ' Cleared even when an exception is rethrown, so later edits can recompute again.
            g_blnCellValidating = False
        End Try
    End Sub

    ''' <summary>
    ''' 開始年月の連続性チェック
    ''' </summary>
    ''' <param name="pStrCertificationId"></param>
    ''' <param name="pDtStartYm"></param>
    ''' <remarks></remarks>
    Private Function CheckStartYmSeries(ByVal pStrCertificationId As String, ByVal pDtStartYm As DateTime) As Boolean

        ' Checks that the entered start month follows on from earlier income records in the school
        ' database. The query returns one row per matching year and period for this
        ' CERTIFICATION_ID, limited to the target year at or before the target period plus the
        ' previous year's period 02. The Using disposes the command object after the Finally has
        ' closed it.
        Using cmdCmd As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckStartYmSeries：開始")

                'オープン処理
                cmdCmd.Open(g_strSchoolFile)

                '確認対象年度取得
                Dim intTaargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
                '確認対象期間区分取得
                Dim strTargetKikanKbn As String = clsCommon.funcGetKikanKbn(pDtStartYm)

                Dim dtKikanKbn As DataTable = New DataTable()

                '所得需要期間登録のチェックSQL発行
                cmdCmd.Fill(CreateSQL_SearchNearJksSyunyu(pStrCertificationId, intTaargetYear, strTargetKikanKbn), dtKikanKbn)

                ' No matching row at all fails the check.
                If dtKikanKbn.Rows.Count > 0 Then

                    ' DataTable.Select filters the grouped rows in memory; TARGET_YEAR is compared
                    ' as a number and KIKAN_KBN as quoted text.
                    Dim drSelectedKikanKbn As Data.DataRow() = dtKikanKbn.Select("TARGET_YEAR = " & intTaargetYear & " AND KIKAN_KBN = '" & strTargetKikanKbn & "'")
                    '確認対象年月に所得需要期間の存在をチェック
                    If drSelectedKikanKbn.Count > 0 Then ' 該当年月が存在するとき 
                        ' A row for the exact year and period passes. Otherwise a previous-year 02
                        ' row or a same-year 01 row lets a start month from 4 to 7 pass and makes
                        ' any other month fail; for example start month 5 passes and start month
                        ' 10 fails. Rows fitting none of these cases fall through to the final
                        ' Return False.
                        Return True
                    Else '1件も存在しないとき
                        ' 確認対象より一つ前の月に所得需要期間が存在するかチェック
                        Dim drSelectPastKikanKbnList As Data.DataRow() = dtKikanKbn.Select("TARGET_YEAR = " & intTaargetYear - 1 & " AND KIKAN_KBN = '02'")
                        Dim drSelectKikanKbnList As Data.DataRow() = dtKikanKbn.Select("TARGET_YEAR = " & intTaargetYear & " AND KIKAN_KBN = '01'")

                        If drSelectPastKikanKbnList.Count > 0 OrElse drSelectKikanKbnList.Count > 0 Then '一つ前の月の所得需要期間がある時
                            If pDtStartYm.Month >= 4 And pDtStartYm.Month <= 7 Then '開始年月が4から7月の時は、年月が空いていてもOKとする
                                '7月31までは、前所得需要期間の範囲を超えないため、チェックしない
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                Else
                    Return False
                End If

            Catch ex As Exception
                Throw ex

            Finally
                ''クローズ
                cmdCmd.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckStartYmSeries：終了")
            End Try

        End Using

        ' Reached when rows exist but none is the exact period, the previous year's 02 or the same
        ' year's 01.
        Return False
    End Function

    ''' <summary>
    ''' Credit flag 0 shows as blank without consulting the code master; any other value is turned
    ''' into its display name through the code master under the credit flag category.
    ''' </summary>
    Private Function GetCreditFlagName(ByVal pStrCodeValue As String) As String
        Dim strRetVal As String = String.Empty
        Try
            If pStrCodeValue = "0" Then
                strRetVal = String.Empty
            Else
                strRetVal = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, pStrCodeValue)

            End If
            Return strRetVal
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' 取得開始年月が連続しているデータがあるか検索するSQL文を作成する。
    ''' </summary>
    ''' <param name="pStrCertificationId"></param>
    ''' <param name="pIntTargetYear"></param>
    ''' <param name="pStrKikanKbn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchNearJksSyunyu(ByVal pStrCertificationId As String, ByVal pIntTargetYear As Integer, ByVal pStrKikanKbn As String) As String
        ' Text parameters have their single quotes doubled before being quoted, and the year goes
        ' in as an integer. KIKAN_KBN is compared as text, so <= follows character order; a target
        ' period 02, for example, also picks up 01 of the same year. GROUP BY yields one row per
        ' CERTIFICATION_ID, year and period, which CheckStartYmSeries filters.
        Try
            Dim sbSQL As StringBuilder = New StringBuilder()
            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSQL.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sbSQL.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            sbSQL.AppendLine("  , COUNT(T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) AS CNT ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("    T_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & Replace(pStrCertificationId, "'", "''") & "'")
            sbSQL.AppendLine("AND ( ")
            sbSQL.AppendLine("      ( ")
            sbSQL.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear & " ")
            sbSQL.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN <= '" & Replace(pStrKikanKbn, "'", "''") & "' ")
            sbSQL.AppendLine("      ) OR( ")
            sbSQL.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear - 1 & " ")
            sbSQL.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN = '02' ")
            sbSQL.AppendLine("      ) ")
            sbSQL.AppendLine("    ) ")
            sbSQL.AppendLine("GROUP BY ")
            sbSQL.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSQL.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sbSQL.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            Return sbSQL.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 数値の値をバリデートするデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvEdit3.CellValidating

        '行見出し以外であれば
        If e.RowIndex > -1 Then
            '金額の入力項目
            If e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 OrElse e.ColumnIndex = 5 OrElse e.ColumnIndex = 6 Then
                ' Validation runs only while the column format is empty, that is during an edit
                ' started in CellBeginEdit or after CellEndEdit left an out-of-range value
                ' unformatted. An empty value or one within 0 to 9999999 is accepted; any other
                ' entered value shows MSG_002, CancelEdit discards the typed text and e.Cancel
                ' keeps the focus on the cell.
                If dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "" Then
                    With DirectCast(sender, DataGridView)
                        '未入力でないかつ数値かつ数値範囲以外
                        If Not clsCommon.CheckSetValue(e.FormattedValue) Or
                            (clsCommon.CheckSetValue(e.FormattedValue) AndAlso clsCommon.CheckNumRange(e.FormattedValue, 0, 9999999)) Then
                        Else
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", ""), _
                         System.Windows.Forms.MessageBoxIcon.Warning, _
                         System.Windows.Forms.MessageBoxButtons.OK, _
                         System.Windows.Forms.MessageBoxDefaultButton.Button1)
                            'キャンセル
                            .CancelEdit()
                            e.Cancel = True
                        End If
                    End With
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' セル値が変わったときのデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit3.CellValueChanged
        Try
            ' Amount changes recompute only when the new value is empty or within 0 to 9999999, so
            ' an invalid amount does not trigger a recomputation. Changes to the start month or a
            ' confirmation always recompute.
            ' 詳細の行を追加している間（dgvEdit4 の行がまだない）は何もしない
            If e.RowIndex > -1 AndAlso dgvEdit4.Rows.Count > 0 Then
                '金額の入力項目
                If e.ColumnIndex = 2 OrElse e.ColumnIndex = 3 OrElse e.ColumnIndex = 5 OrElse e.ColumnIndex = 6 Then
                    '未入力でないかつ数値かつ数値範囲以外
                    If Not clsCommon.CheckSetValue(dgvEdit3.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Or
                    (clsCommon.CheckSetValue(dgvEdit3.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso clsCommon.CheckNumRange(dgvEdit3.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, 0, 9999999)) Then
                        ' setCellValidated runs with its default flag, so complete inputs also
                        ' recompute the limit category and total; a call made while it is already
                        ' running returns at once.
                        setCellValidated()
                    End If
                Else
                    setCellValidated()
                End If
            End If
        Catch ex As Exception
            ' Errors are reported through subException instead of propagating out of the grid
            ' event.
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' 不正な入力でデータエラーの時のデリゲート
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
            Handles dgvEdit1.DataError, dgvEdit2.DataError, dgvEdit3.DataError, dgvEdit4.DataError

        ' Handles failed conversions in the typed columns of four grids; dgvEdit5 is not hooked.
        ' In Int32 columns, text ending in 月 has the 月 removed and is stored, so 5月 becomes 5; in
        ' Date columns, exact yyyyMMdd text is stored as a short date string. Both repaired cases
        ' end the edit without a message, and anything else shows MSG_002 and cancels the edit.
        Dim blnResult As Boolean
        Dim strInput As String
        Dim strMsg As String
        Dim senderGrid As DataGridView
        Dim sType As Type
        Dim dtmValue As DateTime

        Try
            senderGrid = DirectCast(sender, DataGridView)
            sType = senderGrid.Columns(e.ColumnIndex).ValueType
            strMsg = ""
            blnResult = True


            '入力項目チェック
            If Not e.Exception Is Nothing Then

                ' The cast requires a text-box editing control; with any other editing control it
                ' throws and the Catch reports the error.
                strInput = DirectCast(senderGrid.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue.ToString()

                Select Case sType
                    'int型チェック
                    Case GetType(Int32)
                        '月の場合
                        If strInput.EndsWith("月") Then

                            senderGrid.CurrentCell.Value = Replace(strInput, "月", "")
                            If senderGrid.EditingControl Is Nothing = False Then
                                DirectCast(senderGrid.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = Replace(strInput, "月", "")
                            End If

                            '入力終了
                            senderGrid.EndEdit()

                            blnResult = False
                        Else
                            strMsg = "整数値で入力してください。"
                        End If
                        'Date型チェック
                    Case GetType(Date)
                        '日付型キャストチェック
                        If Date.TryParseExact(strInput, "yyyyMMdd", _
                                              System.Globalization.DateTimeFormatInfo.CurrentInfo, _
                                              System.Globalization.DateTimeStyles.None, _
                                              dtmValue) = True Then


                            ' The cell value and the editing control text are both set to the same
                            ' short date string so that EndEdit commits the repaired text rather
                            ' than the original input.
                            senderGrid.CurrentCell.Value = dtmValue.ToShortDateString

                            If senderGrid.EditingControl Is Nothing = False Then
                                DirectCast(senderGrid.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue _
                                    = dtmValue.ToShortDateString
                            End If

                            '入力終了
                            senderGrid.EndEdit()

                            blnResult = False
                        Else
                            strMsg = "日付形式で入力してください。"
                        End If
                End Select

                ' An unlisted column type leaves strMsg empty, yet MSG_002 is still shown and the
                ' edit cancelled.
                If blnResult = True Then
                    clsMsgCommon.funcShowMsgWarning( _
                        clsMsgCommon.GetMessage(FRM_ID, "MSG_002", strMsg, "", ""), _
                        System.Windows.Forms.MessageBoxIcon.Warning, _
                        System.Windows.Forms.MessageBoxButtons.OK, _
                        System.Windows.Forms.MessageBoxDefaultButton.Button1)

                    senderGrid.CancelEdit()
                End If

                e.Cancel = True
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try

    End Sub

#End Region


End Class
