' Edits one student's credit-system application record inside a DataSet owned by the caller, one
' record at a time, and recomputes that record's payment data each time it is committed. The
' constructor reads the master row from funcGetGendoMasterData, prepares six single-row grids and
' fills them from row dtIndex of the BASE and SYUNYU tables. The Back, Next and Reflect buttons
' first validate with chkDgvAllVal, then write the grids back through updateDataRow, which calls
' CalcData1 to rebuild the student's state, addition, detail, group and unit rows.
' setCellValidated keeps the tax-amount cells' editability and the income-limit class in line with
' the check box and the confirmation codes, and a flag stops the cell events it raises from
' re-entering it. Other grid handlers remove and restore display formats around editing and route
' Tab focus from grid to grid.
Imports System.Data.Common
Imports System.Globalization
Public Class frmSCRA030002
    ''' <summary>
    ''' FRM_ID keys every clsMsgCommon.GetMessage lookup and starts every trace log line, so
    ''' renaming it changes which message texts are found.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCRA030002"
    ''' <summary>
    ''' FRM_NAME becomes the window title in subInit and fills the second bracket of every log line.
    ''' </summary>
    Private Const FRM_NAME As String = "受給資格申請_単位制(詳細画面)"
    ''' <summary>
    ''' These category keys go to ConvCodeMaster and ConvCodeMasterValue, which translate between
    ''' stored codes and the names shown in cells and combo items; C_CATEGORY_KASAN_KUBUN only
    ''' labels the last chkDgvAllVal message.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"
    Private Const C_CODE_2 As String = "2"
    ''' <summary>
    ''' BASE and SYUNYU hold one row per student at matching indexes. STATE, KASAN, DETAIL,
    ''' GROUP_INFO and UNITS hold child rows that are tied to a student by ROW_ID and rebuilt by
    ''' CalcData1.
    ''' </summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"
    ''' <summary>
    ''' The constructor points this at the caller's DataSet, so every write in updateDataRow and
    ''' CalcData1 lands directly in the caller's object.
    ''' </summary>
    Private dtSet As DataSet = New DataSet
    ''' <summary>
    ''' Index of the shown student in both T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU. Back and Next
    ''' move it, and it must stay between 0 and the BASE row count minus one, because every fill and
    ''' every write-back indexes both tables with it directly.
    ''' </summary>
    Private dtIndex As Integer = Nothing
    ''' <summary>
    ''' Master rows for the configured school type and course. Only element 0 is read: for the
    ''' limits shown in dgvEdit3, the bounds in chkDgvAllVal and the inputs to funcCalcGroup.
    ''' </summary>
    Private drGendoMaster As DataRow()
    ''' <summary>
    ''' Chooses which of dgvEdit1's first two columns is visible. When False, chkDgvAllVal also
    ''' refuses confirmation code 3.
    ''' </summary>
    Private bdspFlg As Boolean
    ''' <summary>
    ''' Zero leaves dgvEdit1 column 0 editable; any other value locks it in setDisplayMode.
    ''' </summary>
    Private iDesFlg As Integer = 0
    Private strGendogaku As String = ""
    ''' <summary>
    ''' setCellValidated sets this on entry and clears it in its Finally. The CellValueChanged
    ''' events raised by its own cell writes then return at once instead of recursing.
    ''' </summary>
    Private blnCellValidating As Boolean = False  'setCellValidated 実行中
    Private strSchoolFile = clsDefine._strConfDbFolder + "\" + String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)
    ''' <summary>
    ''' コンストラクタ（更新処理の場合のみ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef dstUser As DataSet, ByVal iRowIndex As Integer, ByVal bdispFlg As Boolean, ByVal iDesideFlg As Integer)
        ' The order of steps matters. subInit must set column types, read-only flags and combo
        ' items before setDisplayMode and setDataGridView use those columns. setCellValidated runs
        ' last, with True, so editability follows the loaded values while the class stored with
        ' the record is kept.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]New：開始", FRM_ID, FRM_NAME), Nothing)
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            dtSet = dstUser         '主資格データセット
            dtIndex = iRowIndex     '主資格データセット主資格データセットのインデックス
            bdspFlg = bdispFlg      '更新・照会フラグ（True:照会 False:更新）
            iDesFlg = iDesideFlg    '確定フラグ
            '減免額マスタデータの読込
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first master row is used. If the result is empty, an exception is thrown
            ' here, and the Catch reports it through subException before subInit has run.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString

            '初期化処理
            subInit()

            ' 表示モードをセット（更新はバッチ入力モードにて設定する）
            setDisplayMode()

            ' データをセット
            setDataGridView()

            ' バリデートチェック(画面Load時はチェックしない(False))
            setCellValidated(True)

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]New：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub
    Private Sub frmSCRA030002_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{0}_Load：開始", FRM_ID, FRM_NAME), Nothing)


        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{0}_Load：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：反映して戻るボタンClick処理
    '******************************************************************************
    Private Sub btnDecideBack_Click(sender As Object, e As EventArgs) Handles btnDecideBack.Click
        ' Validation and the tab-character check both run before anything is written, so a
        ' rejected record leaves dtSet and dtIndex unchanged. updateDataRow rethrows on failure,
        ' and that failure reaches the Catch before the index moves.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideBack_Click：開始", FRM_ID, FRM_NAME), Nothing)
            ' State 1 here is paired with state 2 in the Finally. The Finally also runs on the
            ' Exit Sub paths, so the screen state is always restored.
            subScreenProgress(Me, 1)

            If chkDgvAllVal() = False Then
                Exit Sub
            End If

            ' When ContainsVbTabInTextControl returns True, the save is abandoned before
            ' updateDataRow runs.
            If ContainsVbTabInTextControl(Me, True) = True Then
                Exit Sub
            End If

            '入力した値を主資格データセットに設定
            updateDataRow()

            '主資格データセット主資格データセットのインデックスをデクリメント
            dtIndex = dtIndex - 1

            '受給資格申請_単位制詳細画面が最初の生徒データの場合
            If dtIndex < 0 Then
                ' At the first record the write-back has already happened. The index is restored
                ' and the saved record stays on screen without a reload.
                dtIndex = 0
                Exit Sub
            End If

            ' データをセット
            setDataGridView()

            ' バリデートチェック(画面Load時はチェックしない(False))
            setCellValidated(True)

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideBack_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：反映して次へボタンClick処理
    '******************************************************************************
    Private Sub btnDecideNext_Click(sender As Object, e As EventArgs) Handles btnDecideNext.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideNext_Click：開始", FRM_ID, FRM_NAME), Nothing)
            ' Same sequence as the Back button: validate, check for tabs, write back, then move;
            ' only the direction and the bound differ.
            subScreenProgress(Me, 1)

            If chkDgvAllVal() = False Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, True) = True Then
                Exit Sub
            End If

            '入力した値を主資格データセットに設定
            updateDataRow()

            '主資格データセット主資格データセットのインデックスをインクリメント
            dtIndex = dtIndex + 1
            '受給資格申請_単位制詳細画面が最後の生徒データの場合
            If dtIndex > dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 Then
                ' Example: with three BASE rows and dtIndex 2, the increment gives 3, which is
                ' above 2. The index goes back to 2, and the saved last record stays displayed.
                dtIndex = dtIndex - 1
                Exit Sub
            End If

            ' データをセット
            setDataGridView()

            ' バリデートチェック(画面Load時はチェックしない(False))
            setCellValidated(True)

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideNext_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：反映ボタンClick処理
    '******************************************************************************
    Private Sub btnDecideEnd_Click(sender As Object, e As EventArgs) Handles btnDecideEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideEnd_Click：開始", FRM_ID, FRM_NAME), Nothing)
            subScreenProgress(Me, 1)

            ' Reflect writes the current record and closes. A failed check returns before Close
            ' and keeps the form open for correction.
            If chkDgvAllVal() = False Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, True) = True Then
                Exit Sub
            End If

            '入力した値を主資格データセットに設定
            updateDataRow()

            subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecideEnd_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub


    '******************************************************************************
    '* 機能：閉じるボタンClick処理
    '******************************************************************************
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：開始", FRM_ID, FRM_NAME), Nothing)
            ' This path never calls updateDataRow, so edits to the current record are dropped.
            ' Records already saved by Back or Next stay in the caller's DataSet. Button2, Cancel,
            ' is the default button.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when typed text cannot be converted to the column's ValueType, which subInit assigns.
    ''' It rescues two input forms silently and warns about everything else.
    ''' </summary>
    Private Sub dgvEdit_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvEdit5.DataError, dgvEdit1.DataError, dgvEdit2.DataError, dgvEdit3.DataError, dgvEdit4.DataError, dgvEdit6.DataError

        Try
            Dim dgv As DataGridView
            Dim strEditValue As String
            Dim dtiParse As Date
            Dim strErr As String
            Dim DestType As Type
            Dim ShowErrorFlg As Boolean

            dgv = DirectCast(sender, DataGridView)
            DestType = dgv.Columns(e.ColumnIndex).ValueType
            strErr = ""
            ShowErrorFlg = True

            ' Only conversion failures are handled. The editor is read as a text-box editing
            ' control, and any exception inside is discarded by the empty Catch.
            If e.Exception IsNot Nothing Then
                strEditValue = CType(dgv.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue.ToString()      ' 編集値取得()

                Select Case DestType
                    ' The '0月' display format on dgvEdit3 column 6 can leave the suffix in the
                    ' text. For example, '12月' becomes '12', which is stored and committed without
                    ' a warning.
                    Case GetType(Integer)   '支給限度期間の場合、月を削除します。
                        If strEditValue.EndsWith("月") Then
                            ' The cell value and the editor text are both replaced before EndEdit,
                            ' so the commit uses the stripped text.
                            dgv.CurrentCell.Value = Replace(strEditValue, "月", "")
                            CType(dgv.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = Replace(strEditValue, "月", "")
                            dgv.EndEdit()
                            ShowErrorFlg = False
                        Else
                            strErr = "整数値で入力してください。"
                        End If
                    Case GetType(DateTime)
                        ' DateTime columns also accept eight digits in yyyyMMdd order. The parsed
                        ' date is stored as the current culture's short-date string and committed
                        ' without a warning.
                        If DateTime.TryParseExact(strEditValue, "yyyyMMdd", DateTimeFormatInfo.CurrentInfo, DateTimeStyles.None, dtiParse) Then
                            dgv.CurrentCell.Value = dtiParse.ToShortDateString
                            CType(dgv.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = dtiParse.ToShortDateString
                            dgv.EndEdit()
                            ShowErrorFlg = False
                        Else
                            strErr = "日付形式で入力してください。"
                        End If

                End Select

                ' Any other failure shows MSG_002 with the reason and rolls the cell back to its
                ' previous value.
                If ShowErrorFlg Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", strErr, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    dgv.CancelEdit()
                End If

                e.Cancel = True
            End If

        Catch

        Finally

        End Try
    End Sub

    '******************************************************************************
    '* 機能：セル内容のバリデーションを行う
    '******************************************************************************
    Private Sub dgvEdit4_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvEdit4.CellValidating
        ' This checks only the four tax-amount columns, and only while their format is empty,
        ' which CellBeginEdit sets for the length of an edit. An empty value or an integer from 0
        ' to 9999999 passes. Anything else, for example 12000000, shows MSG_002, rolls the edit
        ' back and keeps the cell current.
        If e.RowIndex > -1 Then
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                If dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "" Then
                    Dim dgv As DataGridView = DirectCast(sender, DataGridView)

                    If Not CheckSetValue(e.FormattedValue) Or (CheckSetValue(e.FormattedValue) AndAlso CheckNumRange(e.FormattedValue, 0, 9999999)) Then
                        Exit Sub
                    End If

                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    dgv.CancelEdit()
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub dgvEdit4_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit4.CellValueChanged
        Try
            If e.RowIndex > -1 Then
                If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                    ' A tax-amount change reruns setCellValidated with recalculation only when the
                    ' new value is empty or within 0 to 9999999, so an out-of-range figure never
                    ' reaches the income-limit lookup. A change to the confirmation combos in
                    ' columns 0 and 3 always reruns it.
                    If Not CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Or (CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso CheckNumRange(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, 0, 9999999)) Then
                        setCellValidated(False)
                    End If
                Else
                    setCellValidated(False)
                End If
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    Private Sub dgvEdit3_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit3.CellBeginEdit
        Try

            ' Clearing the format while columns 1, 2 and 6 are edited lets the user edit the bare
            ' number instead of text such as '12月', which the Integer column could not parse.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub
    Private Sub dgvEdit3_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit3.CellEndEdit
        Try

            ' After editing, the display format comes back: columns 1 and 2 show as currency
            ' without decimals (C0), and column 6 gets the 月 suffix that dgvEdit_DataError strips
            ' when it is typed.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                Exit Sub
            End If

            If e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0月"

            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub
    Private Sub dgvEdit4_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit4.CellBeginEdit
        Try

            ' The empty format lets the user edit plain digits and also switches on the range
            ' check in dgvEdit4_CellValidating.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    Private Sub dgvEdit4_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit4.CellEndEdit
        Try

            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                ' C0 is restored only for an empty or in-range value, so an invalid value keeps
                ' the empty format and stays under the CellValidating check. Row 0 is read because
                ' each grid holds exactly one row.
                If Not CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) Or (CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) AndAlso CheckNumRange(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value, 0, 9999999)) Then
                    dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub
    '******************************************************************************
    '* 機能：セル開始
    '******************************************************************************
    Private Sub dgvEdit_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit5.CellEnter, dgvEdit1.CellEnter, dgvEdit2.CellEnter, dgvEdit3.CellEnter, dgvEdit4.CellEnter, dgvEdit6.CellEnter
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            ' Every entered cell starts editing at once with its text selected (BeginEdit(True)),
            ' except dgvEdit5 column 0, which holds the read-only total.
            If dgv.Name = "dgvEdit5" AndAlso e.ColumnIndex = 0 Then
                Exit Sub
            End If
            dgv.BeginEdit(True)
        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    '******************************************************************************
    '* 機能：セルフォーカス遷移
    '******************************************************************************
    Private Sub dgvEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvEdit5.Validated, dgvEdit1.Validated, dgvEdit2.Validated, dgvEdit3.Validated, dgvEdit4.Validated, dgvEdit6.Validated

        ' Builds a keyboard route across the grids. When a grid loses focus with no mouse button
        ' held and its current cell is its last stop, focus jumps to the next stop; with Shift
        ' held at column 0, it jumps back. Forward route: dgvEdit1 column 4, dgvEdit2 columns 0–1,
        ' dgvEdit3 columns 0–8, chkShinseiShinaiHito, dgvEdit4 columns 0–5, dgvEdit5 columns 0–1,
        ' dgvEdit6.
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            ' Nothing is done when the grid has no current cell.
            If IsNothing(dgv.CurrentCell) = False Then
                ' MouseButtons and ModifierKeys are the shared Control properties, read late-bound
                ' through sender. They give the global mouse and keyboard state, so a mouse click
                ' leaves focus where the user clicked.
                If sender.MouseButtons = MouseButtons.None Then
                    If sender.ModifierKeys = Keys.Shift Then  ' シフトキーを押しながらタブキーを押すと逆順にフォーカス遷移する
                        If dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit1.Focus()
                            dgvEdit1.Rows(0).Cells(4).Selected = True

                        ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit2.Focus()
                            dgvEdit2.Rows(0).Cells(1).Selected = True

                        ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            ' Going back from dgvEdit4 stops at the check box, whose own Validated
                            ' handler continues back to dgvEdit3.
                            Me.chkShinseiShinaiHito.Focus()

                        ElseIf dgv.Name = "dgvEdit5" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit4.Focus()
                            dgvEdit4.Rows(0).Cells(5).Selected = True

                        ElseIf dgv.Name = "dgvEdit6" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(1).Selected = True

                        ElseIf dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then

                        End If

                    Else
                        If dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 4 Then
                            dgvEdit2.Focus()
                            dgvEdit2.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 1 Then
                            dgvEdit3.Focus()
                            dgvEdit3.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 8 Then
                            Me.chkShinseiShinaiHito.Focus()

                        ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 5 Then
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit5" AndAlso dgv.CurrentCell.ColumnIndex = 1 Then
                            dgvEdit6.Focus()
                            dgvEdit6.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit6" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Joins the check box to the same route: with Shift, focus goes back to dgvEdit3 column 8;
    ''' otherwise it goes forward to dgvEdit4 column 0.
    ''' </summary>
    Private Sub chkBoxEdit_Validated(sender As Object, e As EventArgs) Handles chkShinseiShinaiHito.Validated
        Try
            If sender.MouseButtons = MouseButtons.None Then

                If sender.ModifierKeys = Keys.Shift Then
                    Me.dgvEdit3.Focus()
                    dgvEdit3.Rows(0).Cells(8).Selected = True
                Else
                    Me.dgvEdit4.Focus()
                    dgvEdit4.Rows(0).Cells(0).Selected = True
                End If

            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    Private Sub chkShinseiShinaiHito_CheckedChanged(sender As Object, e As EventArgs) Handles chkShinseiShinaiHito.CheckedChanged
        Try

            ' Uses the default False, so toggling re-locks the tax cells and, when unchecked,
            ' recalculates the income-limit class and the total.
            setCellValidated()

        Catch ex As Exception
            subException(Me, ex)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：初期化処理
    '******************************************************************************
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：開始", FRM_ID, FRM_NAME), Nothing)
            ' Form-wide setup, title and icon come first; the fixed border with no maximise button
            ' keeps the layout at its designed size.
            sysInitialize(Me)
            Me.Text = FRM_NAME
            getSystemIcon(Me)
            Me.MaximizeBox = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
            lblName1.ForeColor = Color.Red
            lblName2.ForeColor = Color.Red

            dgvInitialize(dgvEdit1, 2)
            dgvInitialize(dgvEdit2, 2)
            dgvInitialize(dgvEdit3, 2)
            dgvInitialize(dgvEdit4, 2)
            dgvInitialize(dgvEdit5, 2)
            dgvInitialize(dgvEdit6, 2)

            dgvEdit4.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            ' ValueType decides how typed text is converted and which branch dgvEdit_DataError
            ' takes. Date columns are dgvEdit1 column 4 and dgvEdit3 column 0; the numeric columns
            ' are Integer.
            dgvEdit1.Columns(4).ValueType = GetType(DateTime)
            With dgvEdit3
                .Columns(0).ValueType = GetType(DateTime)
                ' Column 0 of dgvEdit3 shows only year and month, but it holds a full date;
                ' updateDataRow writes that date to both APPLY_DAY and START_DT.
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(3).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
                .Columns(6).ValueType = GetType(Integer)
                .Columns(6).DefaultCellStyle.Format = "0月"
                .Columns(7).ValueType = GetType(Integer)
                .Columns(8).ValueType = GetType(Integer)
            End With
            With dgvEdit4
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
            End With
            dgvEdit5.Columns(0).ValueType = GetType(Integer)

            ' Locked columns show looked-up, master or computed values that updateDataRow never
            ' writes back: the certification number, the course name, dgvEdit3 columns 3, 4, 5 and
            ' 7, and the total in dgvEdit5 column 0.
            dgvReadOnlyColumn(dgvEdit1, 1, True)
            dgvReadOnlyColumn(dgvEdit2, 1, True)
            dgvReadOnlyColumn(dgvEdit3, 3, True)
            dgvReadOnlyColumn(dgvEdit3, 4, True)
            dgvReadOnlyColumn(dgvEdit3, 5, True)
            dgvReadOnlyColumn(dgvEdit3, 7, True)
            dgvReadOnlyColumn(dgvEdit5, 0, True)

            ' The confirmation combos list code-master names, which is why setDataGridView shows
            ' names through ConvCodeMaster. The class combo lists entries for the configured
            ' school type and course, and ConvSyotokuGendoName and ConvSyotokuGendoCode translate
            ' to and from those entries.
            MakeComboCodeMaster(dgvEdit4.Columns(0), C_CATEGORY_SHOTOKU_KAKUNIN, True)
            MakeComboCodeMaster(dgvEdit4.Columns(3), C_CATEGORY_SHOTOKU_KAKUNIN, True)
            MakeComboSyotokuGendoMaster(dgvEdit5.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, False)

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：表示モード設定
    '******************************************************************************
    Private Sub setDisplayMode()
        Try
            ' With True, column 0 (register number) is shown and column 1 (certification number)
            ' is hidden; with False, the reverse. Both columns stay in the row, and updateDataRow
            ' reads column 0 either way.
            If bdspFlg Then
                dgvEdit1.Columns(0).Visible = True
                dgvEdit1.Columns(1).Visible = False
            Else
                dgvEdit1.Columns(0).Visible = False
                dgvEdit1.Columns(1).Visible = True
            End If

            ' iDesFlg 0 unlocks the register number; any other value keeps it read-only.
            If iDesFlg = 0 Then
                dgvReadOnlyColumn(dgvEdit1, 0, False)
            Else
                dgvReadOnlyColumn(dgvEdit1, 0, True)
            End If

        Catch ex As Exception
            subException(Me, ex)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：データグリッドビューにデータを設定
    '******************************************************************************
    Private Sub setDataGridView()
        ' Rebuilds all six single-row grids from row dtIndex of BASE and SYUNYU, which assumes the
        ' two tables keep each student at the same index. The grids are cleared first, and
        ' dgvEdit5 is filled after dgvEdit3 and dgvEdit4. Any setCellValidated call triggered
        ' while dgvEdit5 has no row returns immediately.
        Dim cmbCell As DataGridViewComboBoxCell
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setGridDataView：開始", FRM_ID, FRM_NAME), Nothing)

            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()
            dgvEdit6.Rows.Clear()

            ' Column order here must match the indexes that updateDataRow and chkDgvAllVal read,
            ' for example column 4 for the birthday.
            dgvEdit1.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REGISTER_ID").ToString, _
                              dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID").ToString, _
                              dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME").ToString, _
                              dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME_KANA").ToString, _
                              cnvDateTime(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIRTHDAY").ToString))

            dgvEdit2.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ADDRESS").ToString, _
                              ConvCodeMaster(C_CATEGORY_COURSE, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("COURSE").ToString))

            ' dgvEdit3 mixes record values with master limits. Columns 3 and 7 come from
            ' drGendoMaster and column 5 is the stored planned amount, which is why those columns
            ' are locked and not written back.
            dgvEdit3.Rows.Add(cnvDateYearMonth(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_UNIT_FEES").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REDUCE_FEES").ToString), _
                              convArbchar(drGendoMaster(0)("UNIT_GENDO").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ZANKIKAN").ToString), _
                              convArbchar(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ALL_UNITS").ToString))

            ' Confirmation codes are turned into display names so they match the combo items; the
            ' amounts go through convArbchar.
            dgvEdit4.Rows.Add(ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString), _
                              ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString), _
                              convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString))

            ' The total in column 0 is computed from the four stored amounts; setCellValidated
            ' later recomputes it the same way from the grid.
            dgvEdit5.Rows.Add(cnvMoneyArbcharTotal(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString, _
                                                   dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString, _
                                                   dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString, _
                                                   dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString), _
                              ConvSyotokuGendoName(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource))

            dgvEdit6.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU").ToString)

            ' The stored flag is compared, as text, with the code-master value looked up under the
            ' category name. Any other stored value, including empty, leaves the box unchecked. A
            ' change of Checked here raises CheckedChanged, and setCellValidated then runs in full
            ' because dgvEdit5 already has its row.
            If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG").ToString = ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                chkShinseiShinaiHito.Checked = True
            Else
                chkShinseiShinaiHito.Checked = False
            End If

            '所得確認が未設定の場合、既定値を設定
            If Not chkShinseiShinaiHito.Checked Then
                ' In VB an unset (Nothing) cell compares equal to "", so both count as unset.
                ' Items(1), the second combo entry, becomes the default, and assigning it raises
                ' CellValueChanged on dgvEdit4, which reruns setCellValidated.
                If dgvEdit4.Rows(0).Cells(0).Value = "" Then
                    cmbCell = CType(dgvEdit4.Rows(0).Cells(0), DataGridViewComboBoxCell)
                    dgvEdit4.Rows(0).Cells(0).Value = cmbCell.Items(1)
                End If
                If dgvEdit4.Rows(0).Cells(3).Value = "" Then
                    cmbCell = CType(dgvEdit4.Rows(0).Cells(3), DataGridViewComboBoxCell)
                    dgvEdit4.Rows(0).Cells(3).Value = cmbCell.Items(1)
                End If
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setGridDataView：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：入力した値を主資格データセットに設定
    '******************************************************************************
    Private Sub updateDataRow()
        ' Copies the grid values into row dtIndex of BASE and SYUNYU, then calls CalcData1 to
        ' rebuild the dependent rows. Callers must pass chkDgvAllVal first, because the CDate
        ' conversions and the padding assume filled, valid cells. Exceptions are rethrown so the
        ' calling button stops before it moves dtIndex.
        Dim dtStart As Date
        Dim strCertificationId As String
        Dim objRegisterId As Object
        Dim strShinseiShinai As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnDecide_Click：開始", FRM_ID, FRM_NAME), Nothing)

            ' The register number is padded on the left to four digits, for example '7' becomes
            ' '0007'. The certification id is derived from the padded value, so both columns
            ' change together.
            objRegisterId = dgvEdit1.Rows(0).Cells(0).Value.PadLeft(4, "0"c)
            strCertificationId = funcCertificationNum(objRegisterId)
            ' A short-date round trip strips any time part; the same value is stored in APPLY_DAY
            ' and START_DT.
            dtStart = CDate(FormatDateTime(CDate(dgvEdit3.Rows(0).Cells(0).Value), DateFormat.ShortDate))

            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REGISTER_ID") = objRegisterId
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID") = strCertificationId
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME") = dgvEdit1.Rows(0).Cells(2).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME_KANA") = dgvEdit1.Rows(0).Cells(3).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIRTHDAY") = FormatDateTime(CDate(dgvEdit1.Rows(0).Cells(4).Value), DateFormat.ShortDate)
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ADDRESS") = dgvEdit2.Rows(0).Cells(0).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY") = dtStart
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_UNIT_FEES") = dgvEdit3.Rows(0).Cells(1).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REDUCE_FEES") = dgvEdit3.Rows(0).Cells(2).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("START_DT") = dtStart
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ZANKIKAN") = dgvEdit3.Rows(0).Cells(6).Value
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ALL_UNITS") = dgvEdit3.Rows(0).Cells(8).Value

            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("CERTIFICATION_ID") = strCertificationId
            ' A chosen confirmation name is stored as its code; an empty cell stores an empty
            ' string instead.
            If CheckSetValue(dgvEdit4(0, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = String.Empty
            End If
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = dgvEdit4.Rows(0).Cells(1).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = dgvEdit4.Rows(0).Cells(2).Value
            If CheckSetValue(dgvEdit4(3, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = String.Empty
            End If
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = dgvEdit4.Rows(0).Cells(4).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = dgvEdit4.Rows(0).Cells(5).Value
            ' The class chosen in dgvEdit5 is stored as its code. CalcData1 then compares this
            ' code with the class it computes itself.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN") = ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' KIKAN_KBN and INCOME_KIKAN are derived from the start date and TARGET_YEAR comes
            ' from the processing year, so all three follow any change of start month.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KIKAN_KBN") = funcGetKikanKbn(CDate(FormatDateTime(CDate(dgvEdit3.Rows(0).Cells(0).Value), DateFormat.ShortDate)))
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("TARGET_YEAR") = clsDefine._intShoriNendo
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("INCOME_KIKAN") = funcGeIncomeKikan(dtStart)

            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU") = dgvEdit6.Rows(0).Cells(0).Value

            ' The flag holds the looked-up code when the box is checked and is empty otherwise,
            ' matching the comparison setDataGridView makes on reload.
            strShinseiShinai = String.Empty
            If chkShinseiShinaiHito.Checked Then
                strShinseiShinai = ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG") = strShinseiShinai

            '支給額計算
            CalcData1(strCertificationId)

            '所得確認が未提出の場合、一時保存とする
            If Not chkShinseiShinaiHito.Checked AndAlso (dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = "3" Or dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = "3") Then
                ' This runs after CalcData1, which has already set STATUS to 1 or 3 and called
                ' AcceptChanges. Value 4 therefore overrides that status and stays as a pending
                ' change on the row. The test compares the stored codes with the string '3'.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 4
            End If

        Catch ex As Exception
            Throw
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]updateDataRow：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    '******************************************************************************
    '* 機能：セルの入力可否と所得制限・加算の区分を設定
    '******************************************************************************
    Private Sub setCellValidated(Optional ByVal flg As Boolean = False)
        ' Decides which tax-amount cells are editable from three inputs: the check box, each
        ' guardian's confirmation code, and whether prefectural tax applies to the start value.
        ' Any cell it locks is cleared. With flg False it also recalculates the income-limit class
        ' and the total; after a record is loaded, callers pass True so the stored class is kept.
        Dim bDofukenUse As Boolean
        Dim alResult As ArrayList
        Dim strYm As String
        '明細の行を追加している間（dgvEdit5 の行がまだない）と実行中（セル値の設定による再実行）は何もしない
        If dgvEdit5.Rows.Count = 0 OrElse blnCellValidating Then Exit Sub
        blnCellValidating = True
        Try
            ' IsDofukenminzeiUse is asked about the start value in dgvEdit3 column 0, so a change
            ' of start month can open or close the prefectural columns 2 and 5.
            bDofukenUse = CBool(IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString))
            With dgvEdit4.Columns(0).DefaultCellStyle
                ' When the box is checked, lblName2 is hidden, the class is cleared and locked,
                ' and the total is still recalculated from the four tax cells.
                If chkShinseiShinaiHito.Checked Then
                    lblName2.Visible = False
                    If bDofukenUse Then
                        dgvReadOnlyColumn(dgvEdit4, 1, False)
                        dgvReadOnlyColumn(dgvEdit4, 2, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                        dgvReadOnlyColumn(dgvEdit4, 5, False)
                    Else
                        dgvReadOnlyColumn(dgvEdit4, 1, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                        dgvReadOnlyColumn(dgvEdit4, 2, True)
                        ' Clearing a cell raises CellValueChanged on dgvEdit4, which returns at
                        ' once because blnCellValidating is set.
                        dgvEdit4(2, 0).Value = ""
                        dgvReadOnlyColumn(dgvEdit4, 5, True)
                        dgvEdit4(5, 0).Value = ""
                    End If
                    dgvEdit4.EndEdit()

                    dgvEdit5(1, 0).Value = ""
                    dgvReadOnlyColumn(dgvEdit5, 1, True)
                    dgvEdit5(0, 0).Value = cnvMoneyArbcharTotal(dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value)
                    dgvEdit5.EndEdit()
                Else
                    lblName2.Visible = True
                    dgvReadOnlyColumn(dgvEdit5, 1, False)

                    '保護者1
                    If dgvEdit4(0, 0).Value <> "" Then
                        If ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value) = 2 Then
                            dgvReadOnlyColumn(dgvEdit4, 1, True)
                            dgvEdit4(1, 0).Value = ""
                            dgvReadOnlyColumn(dgvEdit4, 2, True)
                            dgvEdit4(2, 0).Value = ""
                        Else
                            dgvReadOnlyColumn(dgvEdit4, 1, False)
                            If bDofukenUse Then
                                dgvReadOnlyColumn(dgvEdit4, 2, False)
                            Else
                                dgvReadOnlyColumn(dgvEdit4, 2, True)
                                dgvEdit4(2, 0).Value = ""
                            End If
                        End If
                        dgvEdit4.EndEdit()
                    End If

                    '保護者2
                    If dgvEdit4(3, 0).Value <> "" Then
                        If ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value) = 2 Then
                            dgvReadOnlyColumn(dgvEdit4, 4, True)
                            dgvEdit4(4, 0).Value = ""
                            dgvReadOnlyColumn(dgvEdit4, 5, True)
                            dgvEdit4(5, 0).Value = ""
                        Else
                            dgvReadOnlyColumn(dgvEdit4, 4, False)
                            If bDofukenUse Then
                                dgvReadOnlyColumn(dgvEdit4, 5, False)
                            Else
                                dgvReadOnlyColumn(dgvEdit4, 5, True)
                                dgvEdit4(5, 0).Value = ""
                            End If
                        End If
                        dgvEdit4.EndEdit()
                    End If

                    ' The class is recalculated only when flg is False and both confirmations are
                    ' chosen. The lookup uses the start value as yyyyMM; when that value is not a
                    ' date it falls back to April of the processing year, so processing year N
                    ' gives 'N04'.
                    If Not flg AndAlso (dgvEdit4(0, 0).Value <> "" And dgvEdit4(3, 0).Value <> "") Then
                        strYm = String.Empty
                        If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso IsDate(dgvEdit3(0, 0).Value.ToString) Then
                            strYm = CDate(dgvEdit3(0, 0).Value.ToString).ToString("yyyyMM")
                        Else
                            strYm = clsDefine._intShoriNendo.ToString & "04"
                        End If
                        alResult = funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strYm, _
                                                        ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value), dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, _
                                                        ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value), dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value, "1")
                        ' The class changes only when funcRsltSyotokuGendo returns five items, the
                        ' fifth being the class code; otherwise the previous selection stays.
                        ' CalcData1 uses the same fifth item.
                        If alResult.Count = 5 Then
                            dgvEdit5(1, 0).Value = ConvSyotokuGendoName(alResult(4).ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
                        End If
                        dgvEdit5(0, 0).Value = cnvMoneyArbcharTotal(dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value)
                        dgvEdit5.EndEdit()
                    End If
                End If
            End With

        Catch ex As Exception
            subException(Me, ex)
        Finally
            ' Clearing the flag in Finally means a failed run does not block every later call.
            blnCellValidating = False
        End Try
    End Sub

    '******************************************************************************
    '* 機能：入力値チェック
    '******************************************************************************
    Private Function chkDgvAllVal() As Boolean
        ' Checks the record in screen order and stops at the first problem, showing its message
        ' and returning False. An exception also gives False after subException. Callers write
        ' data only when this returns True.
        Dim intLoop As Integer
        Dim strMonth As String
        Dim strYear As String
        Dim intGendoKikan As Integer
        Dim intGendoUnits As Integer
        Try
            '通し番号
            With dgvEdit1.Rows(0).Cells(0)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "通し番号", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' Accepts 1 through 9999, which fits the four-digit padding applied on save.
                If Not CheckNumRange(.Value, 1, 9999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "通し番号", "1", "9999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' Duplicates are compared after padding both sides to four digits, so '12' on
                ' screen clashes with '0012' in another row. Row dtIndex itself is skipped.
                For intLoop = 0 To dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                    If intLoop <> dtIndex Then
                        If dgvEdit1(0, 0).Value.PadLeft(4, "0"c) = dtSet.Tables(T_JKSDAITYO_BASE).Rows(intLoop)("REGISTER_ID").ToString.PadLeft(4, "0"c) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                Next
            End With

            '生徒氏名
            With dgvEdit1.Rows(0).Cells(2)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生徒氏名", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNameWithFullSpase(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "生徒氏名", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            'ふりがな
            With dgvEdit1.Rows(0).Cells(3)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "ふりがな", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNameWithFullSpase(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "ふりがな", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '生年月日
            With dgvEdit1.Rows(0).Cells(4)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生年月日", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' A negative age from GetAge, that is, a birthday after today, is rejected.
                If GetAge(DateTime.Parse(.Value), Today) < 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", CStr(0), "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '開始年月
            With dgvEdit3.Rows(0).Cells(0)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "開始年月", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' The start value must not be earlier than the fixed minimum in the code. It must
                ' also lie within the processing year, from April 1 of _intShoriNendo to March 31
                ' of the following year; for processing year N, a start in April of N+1 fails the
                ' last test.
                If DateTime.Compare(DateTime.Parse("2014/04/01"), DateTime.Parse(.Value)) > 0 Then
                    strYear = DateTime.Parse("2014/04/01").ToString("yyyy")
                    strMonth = DateTime.Parse("2014/04/01").ToString("MM")
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", strYear, strMonth, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If DateTime.Compare(DateTime.Parse(.Value), DateTime.Parse(clsDefine._intShoriNendo.ToString & "/04/01")) < 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If DateTime.Compare(DateTime.Parse((clsDefine._intShoriNendo + 1).ToString & "/03/31"), DateTime.Parse(.Value)) < 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '授業料（単位あたり）
            With dgvEdit3.Rows(0).Cells(1)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "授業料（単位あたり）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNumRange(.Value, 1, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "授業料（単位あたり）", "1", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '減免額（単位あたり）
            With dgvEdit3.Rows(0).Cells(2)
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "減免額（単位あたり）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNumRange(.Value, 0, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "減免額（単位あたり）", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            With dgvEdit3.Rows(0)
                ' The cells are compared as typed values. For example, a fee of 5000 with a
                ' reduction of 5000 passes, while a reduction of 6000 fails with MSG_012.
                If .Cells(1).Value < .Cells(2).Value Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "減免額（単位あたり）", "授業料（単位あたり）", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '支給限度期間
            With dgvEdit3.Rows(0).Cells(6)
                ' The upper bounds come from the master row: the remaining period runs from 1 to
                ' GENDO_KIKAN months, and the total units from 1 to GENDO_UNITS.
                intGendoKikan = CInt(drGendoMaster(0)("GENDO_KIKAN"))
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "支給限度期間", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNumRange(.Value, 1, intGendoKikan) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "支給限度期間", "1月", intGendoKikan & "月"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '支給限度単位/全体
            With dgvEdit3.Rows(0).Cells(8)
                intGendoUnits = CInt(drGendoMaster(0)("GENDO_UNITS"))
                If Not CheckSetValue(.Value) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "支給限度単位/全体", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                If Not CheckNumRange(.Value, 1, intGendoUnits) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "支給限度単位/全体", "1", CStr(intGendoUnits)), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '保護者1の所得確認
            With dgvEdit4.Rows(0).Cells(0)
                ' Unless the box is checked, a confirmation is required for each guardian, and
                ' code 3 is refused whenever bdspFlg is False.
                If Not chkShinseiShinaiHito.Checked Then
                    If Not CheckSetValue(.Value) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者1の所得確認", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    If Not bdspFlg AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, .Value) = 3 Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            End With

            '保護者1の市町村民税所得割額
            With dgvEdit4.Rows(0).Cells(1)
                ' For a guardian with code 1 and the box unchecked, the municipal amount is
                ' required and must be 0 or at least 100. CheckNumRange(1, 99) returning True
                ' counts as an error, so 0, 100 and 9999999 pass while 50 fails. In every other
                ' case a filled amount only has to lie within 0 to 9999999.
                If CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(0).Value) = 1 Then
                    If Not chkShinseiShinaiHito.Checked Then
                        If Not CheckSetValue(.Value) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の市町村民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckNumRange(.Value, 1, 99) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                ElseIf CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '保護者1の道府県民税所得割額
            With dgvEdit4.Rows(0).Cells(2)
                ' The prefectural amount follows the same rules, except that it is required only
                ' when IsDofukenminzeiUse is true for the start value.
                If CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(0).Value) = 1 Then
                    If Not chkShinseiShinaiHito.Checked Then
                        If Not CheckSetValue(.Value) AndAlso CBool(IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.ToString)) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の道府県民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckSetValue(.Value) AndAlso CheckNumRange(.Value, 1, 99) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                ElseIf CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '保護者2の所得確認
            With dgvEdit4.Rows(0).Cells(3)
                ' Guardian 2 repeats the guardian 1 checks on columns 3 to 5.
                If Not chkShinseiShinaiHito.Checked Then
                    If Not CheckSetValue(.Value) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者2の所得確認", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    If Not bdspFlg AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, .Value) = 3 Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            End With

            '保護者2の市町村民税所得割額
            With dgvEdit4.Rows(0).Cells(4)
                If CheckSetValue(dgvEdit4.Rows(0).Cells(3).Value) AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(3).Value) = 1 Then
                    If Not chkShinseiShinaiHito.Checked Then
                        If Not CheckSetValue(.Value) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の市町村民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckNumRange(.Value, 1, 99) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                ElseIf CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '保護者2の道府県民税所得割額
            With dgvEdit4.Rows(0).Cells(5)
                If CheckSetValue(dgvEdit4.Rows(0).Cells(3).Value) AndAlso ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(3).Value) = 1 Then
                    If Not chkShinseiShinaiHito.Checked Then
                        If Not CheckSetValue(.Value) AndAlso CBool(IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.ToString)) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の道府県民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckSetValue(.Value) AndAlso CheckNumRange(.Value, 1, 99) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    Else
                        If CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If
                ElseIf CheckSetValue(.Value) AndAlso Not CheckNumRange(.Value, 0, 9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End With

            '所得制限・加算の区分
            If dgvEdit5.Rows(0).Cells(1).Value = "選択してください" Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", C_CATEGORY_KASAN_KUBUN, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            subException(Me, ex)
            Return False
        End Try

        Return True
    End Function

    '******************************************************************************
    '* 機能：支給額計算処理
    '******************************************************************************
    Private Sub CalcData(ByVal strCertificationId As String)
        Dim drBase As DataRow
        Dim drSyunyu As DataRow()
        Dim drGroup As DataRow()
        Dim dsWork As DataSet
        Dim objRowId As Object
        Dim intIdx As Integer
        Dim drTarget As DataRow
        Dim dtGroup As DataTable
        Dim dtUnits As DataTable
        Dim dtDetail As DataTable
        Dim dtEnd As Date
        Dim decGendogaku As Decimal
        Dim intZanKikan As Integer
        Dim decReduceFees As Decimal
        Dim htWork As Hashtable
        Dim htKasan As Hashtable
        Dim htState As Hashtable
        Dim decUnitFees As Decimal
        Dim dtStart As Date
        Dim dtKikanEnd As Date
        Dim dtKikanStart As Date
        Dim alResult As ArrayList
        Dim strYm As String
        Dim decAdd As Decimal
        Dim decBase As Decimal
        Dim decPay As Decimal
        Dim drNewState As DataRow
        Dim intStateIdx As Integer
        Dim intStateYear As Integer
        Dim intStateMonth As Integer
        Dim drNewKasan As DataRow
        Dim intKasanIdx As Integer
        Dim intKasanYear As Integer
        Dim intKasanMonth As Integer
        Dim intDetailIdx As Integer
        Dim intGroupIdx As Integer
        Dim intUnitsIdx As Integer
        Try
            objRowId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ROW_ID")
            drBase = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            drSyunyu = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & objRowId & "'")

            dsWork = dtSet.Copy()
            dsWork.Tables(T_GROUP_INFO).Clear()
            drGroup = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)
            For intIdx = 0 To drGroup.Length - 1
                dsWork.Tables(T_GROUP_INFO).ImportRow(drGroup(intIdx))
            Next

            If drSyunyu.Length <> 0 Then
                If Not chkShinseiShinaiHito.Checked Then
                    strYm = String.Empty
                    If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso IsDate(dgvEdit3(0, 0).Value.ToString) Then
                        strYm = CDate(dgvEdit3(0, 0).Value.ToString).ToString("yyyyMM")
                    Else
                        strYm = clsDefine._intShoriNendo.ToString & "04"
                    End If
                    alResult = funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strYm, _
                                                    drSyunyu(0)("GUARDIAN_1_KAKUNIN"), drSyunyu(0)("GUARDIAN_1_INCOME"), drSyunyu(0)("GUARDIAN_1_INCOME_2"), _
                                                    drSyunyu(0)("GUARDIAN_2_KAKUNIN"), drSyunyu(0)("GUARDIAN_2_INCOME"), drSyunyu(0)("GUARDIAN_2_INCOME_2"), "1")
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = alResult(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = alResult(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = alResult(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = alResult(3).ToString
                    If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString <> alResult(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                End If

                htWork = New Hashtable
                dtStart = CDate(dgvEdit3(0, 0).Value)
                intZanKikan = CInt(dgvEdit3(6, 0).Value)
                dtEnd = DateAdd(DateInterval.Month, intZanKikan - 1, dtStart)
                htState = clsCalcCommon.funcMakeJKSDaityoState(dtStart, dtEnd, "0")
                dtKikanStart = CDate(dgvEdit3(0, 0).Value)
                dtKikanEnd = CDate(funcEndKikan(dtKikanStart))
                htState = clsCalcCommon.funcModJKSDaityoState(dtKikanStart, dtKikanEnd, "1", htState)
                htKasan = clsCalcCommon.funcMakeJKSDaityoKasan(dtKikanStart, dtKikanEnd, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString)

                decUnitFees = CDec(dgvEdit3(1, 0).Value)
                decReduceFees = CDec(dgvEdit3(2, 0).Value)
                decGendogaku = CDec(strGendogaku)

                dtGroup = clsCalcCommon.funcCalcGroup(decUnitFees, decReduceFees, CDec(drGendoMaster(0)("UNIT_GENDO").ToString), CInt(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS")), CInt(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), dsWork.Tables(T_GROUP_INFO))
                dtUnits = clsCalcCommon.funcCalcJKSDaityoUnits(dtSet.Tables(T_JKSDAITYO_UNITS), dtGroup, htState, htWork, htKasan, dtStart, dtEnd)
                dtDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dtSet.Tables(T_JKSDAITYO_DETAIL), dtUnits, htState, htWork, htKasan, dtStart, dtEnd)

                If decUnitFees >= decReduceFees Then
                    decBase = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 3)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_BASE_AMOUNT") = decBase
                    decAdd = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 4)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_ADD_AMOUNT") = decAdd
                    decPay = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 5)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT") = decPay
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_BASE_AMOUNT") = 0
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_ADD_AMOUNT") = 0
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT") = 0
                End If

                '既存データの削除
                drTarget = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
                For Each drState As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    If drTarget("ROW_ID") = drState("ROW_ID") Then
                        drState.Delete()
                    End If
                Next
                For Each drKasan As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If drTarget("ROW_ID") = drKasan("ROW_ID") Then
                        drKasan.Delete()
                    End If
                Next
                For Each drDetail As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If drTarget("ROW_ID") = drDetail("ROW_ID") Then
                        drDetail.Delete()
                    End If
                Next
                For Each drGroupInfo As DataRow In dtSet.Tables(T_GROUP_INFO).Rows
                    If drTarget("ROW_ID") = drGroupInfo("ROW_ID") Then
                        drGroupInfo.Delete()
                    End If
                Next
                For Each drUnits As DataRow In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                    If drTarget("ROW_ID") = drUnits("ROW_ID") Then
                        drUnits.Delete()
                    End If
                Next

                '受給状態の追加
                For intStateIdx = 0 To htState.Keys.Count - 1
                    intStateYear = CInt(htState.Keys.Cast(Of Object)().ElementAtOrDefault(intStateIdx))
                    drNewState = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                    drNewState("TARGET_YEAR") = intStateYear
                    For intStateMonth = 1 To 12
                        drNewState("JUKYU_STATE_" & intStateMonth.ToString) = htState(intStateYear)(intStateMonth)
                    Next
                    drNewState("CERTIFICATION_ID") = strCertificationId
                    drNewState("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(drNewState)
                Next

                '加算区分の追加
                For intKasanIdx = 0 To htKasan.Keys.Count - 1
                    intKasanYear = CInt(htKasan.Keys.Cast(Of Object)().ElementAtOrDefault(intKasanIdx))
                    drNewKasan = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                    drNewKasan("TARGET_YEAR") = intKasanYear
                    For intKasanMonth = 1 To 12
                        drNewKasan("KASAN_KBN_" & intKasanMonth.ToString) = htKasan(intKasanYear)(intKasanMonth)
                    Next
                    drNewKasan("CERTIFICATION_ID") = strCertificationId
                    drNewKasan("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(drNewKasan)
                Next

                For intDetailIdx = 0 To dtDetail.Rows.Count - 1
                    dtDetail.Rows(intDetailIdx)("CERTIFICATION_ID") = strCertificationId
                    dtDetail.Rows(intDetailIdx)("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtDetail.Rows(intDetailIdx))
                Next

                For intGroupIdx = 0 To dtGroup.Rows.Count - 1
                    dtSet.Tables(T_GROUP_INFO).ImportRow(dtGroup.Rows(intGroupIdx))
                Next

                For intUnitsIdx = 0 To dtUnits.Rows.Count - 1
                    dtUnits.Rows(intUnitsIdx)("CERTIFICATION_ID") = strCertificationId
                    dtUnits.Rows(intUnitsIdx)("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_UNITS).ImportRow(dtUnits.Rows(intUnitsIdx))
                Next

                dtSet.AcceptChanges()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '******************************************************************************
    '* 機能：支給額計算処理
    '******************************************************************************
    Private Sub CalcData1(ByVal strCertificationId As String)
        ' Recomputes the shown student's payment figures and rebuilds the child rows. It works
        ' from the values updateDataRow has just written to row dtIndex, not from the grids.
        ' Nothing changes when no SYUNYU row carries the student's ROW_ID, and the method ends
        ' with AcceptChanges on the whole of dtSet.
        Dim objRowId As Object
        Dim drBase As DataRow
        Dim drGroup As DataRow()
        Dim drSyunyu As DataRow()
        Dim dsWork As DataSet
        Dim intIdx As Integer
        Dim dtCompEnd As Date
        Dim strRowId As String
        Dim drTarget As DataRow
        Dim dtGroup As DataTable
        Dim dtUnits As DataTable
        Dim dtDetail As DataTable
        Dim drGroupTarget As DataRow()
        Dim dtEnd As Date
        Dim decFees As Decimal
        Dim decGendogaku As Decimal
        Dim intZanKikan As Integer
        Dim decReduceFees As Decimal
        Dim htWork As Hashtable
        Dim htKasan As Hashtable
        Dim htState As Hashtable
        Dim intStateCount As Integer
        Dim intUnits As Integer
        Dim decUnitFees As Decimal
        Dim decReduceAmount As Decimal
        Dim intRuisekiUnits As Integer
        Dim intRisyuuKikan As Integer
        Dim dtStart As Date
        Dim dtKikanEnd As Date
        Dim dtKikanStart As Date
        Dim alResult As ArrayList
        Dim strYm As String
        Dim decAdd As Decimal
        Dim decBase As Decimal
        Dim decPay As Decimal
        Dim drNewState As DataRow
        Dim intStateIdx As Integer
        Dim intStateYear As Integer
        Dim intStateMonth As Integer
        Dim drNewKasan As DataRow
        Dim intKasanIdx As Integer
        Dim intKasanYear As Integer
        Dim intKasanMonth As Integer
        Dim intDetailIdx As Integer
        Dim intDelIdx As Integer
        Dim intGroupIdx As Integer
        Dim intUnitsIdx As Integer
        Dim intSumIdx As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CalcData：開始", FRM_ID, FRM_NAME), Nothing)

            objRowId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ROW_ID")
            drBase = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            ' The SYUNYU row is found by ROW_ID, but later writes go through index dtIndex, so
            ' both must point to the same student.
            drSyunyu = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & objRowId & "'")

            ' The working copy keeps only this student's GROUP_INFO rows, so funcCalcGroup sees
            ' this student's previous groups and no others.
            dsWork = dtSet.Copy()
            dsWork.Tables(T_GROUP_INFO).Clear()
            drGroup = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)
            For intIdx = 0 To drGroup.Length - 1
                dsWork.Tables(T_GROUP_INFO).ImportRow(drGroup(intIdx))
            Next

            If drSyunyu.Length <> 0 Then
                ' For an applicant (box unchecked), funcRsltSyotokuGendo runs again on the saved
                ' confirmations and amounts. Its first four items replace the stored amounts, and
                ' its fifth is compared with the class just saved from the combo: a mismatch gives
                ' STATUS 3 and agreement gives 1. A checked box always gives 1.
                If Not chkShinseiShinaiHito.Checked Then
                    strYm = String.Empty
                    ' The same yyyyMM rule as in setCellValidated, but taken from the saved
                    ' APPLY_DAY.
                    If Not String.IsNullOrEmpty(drBase("APPLY_DAY").ToString) AndAlso IsDate(drBase("APPLY_DAY").ToString) Then
                        strYm = CDate(drBase("APPLY_DAY").ToString).ToString("yyyyMM")
                    Else
                        strYm = clsDefine._intShoriNendo.ToString & "04"
                    End If
                    alResult = funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strYm, _
                                                    drSyunyu(0)("GUARDIAN_1_KAKUNIN"), drSyunyu(0)("GUARDIAN_1_INCOME"), drSyunyu(0)("GUARDIAN_1_INCOME_2"), _
                                                    drSyunyu(0)("GUARDIAN_2_KAKUNIN"), drSyunyu(0)("GUARDIAN_2_INCOME"), drSyunyu(0)("GUARDIAN_2_INCOME_2"), "1")
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = alResult(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = alResult(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = alResult(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = alResult(3).ToString
                    If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString <> alResult(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                End If

                htWork = New Hashtable
                dtStart = CDate(drBase("APPLY_DAY"))
                intZanKikan = CInt(drBase("ZANKIKAN"))
                ' The span covers ZANKIKAN months including the start month. For example, a start
                ' in April with ZANKIKAN 12 ends in March of the next year, and ZANKIKAN 1 ends in
                ' the start month.
                dtEnd = DateAdd(DateInterval.Month, intZanKikan - 1, dtStart)
                ' htState is filled with '0' over the span, then set to '1' from the start up to
                ' the end that funcCompEndKikan picks from the span end and the period end.
                ' htKasan covers the period from funcStartKikan to funcEndKikan with the saved
                ' class.
                htState = clsCalcCommon.funcMakeJKSDaityoState(dtStart, dtEnd, "0")
                dtKikanStart = CDate(funcStartKikan(CDate(drBase("APPLY_DAY"))))
                dtKikanEnd = CDate(funcEndKikan(CDate(drBase("APPLY_DAY"))))
                dtCompEnd = funcCompEndKikan(dtEnd, dtKikanEnd)
                htState = clsCalcCommon.funcModJKSDaityoState(dtStart, dtCompEnd, "1", htState)
                htKasan = clsCalcCommon.funcMakeJKSDaityoKasan(dtKikanStart, dtKikanEnd, drSyunyu(0)("KASAN_KBN"))

                decUnitFees = CDec(drBase("CREDIT_UNIT_FEES"))
                decReduceFees = CDec(drBase("CREDIT_REDUCE_FEES"))
                decGendogaku = CDec(strGendogaku)

                ' Groups are built from the unit fee and reduction, the master's UNIT_GENDO and
                ' YEAR_GENDO_UNITS, ALL_UNITS and this student's previous groups. Units are then
                ' derived from the groups, and the monthly detail from the units.
                dtGroup = clsCalcCommon.funcCalcGroup(decUnitFees, decReduceFees, CDec(drGendoMaster(0)("UNIT_GENDO").ToString), CInt(drBase("ALL_UNITS")), CInt(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), dsWork.Tables(T_GROUP_INFO))
                dtUnits = clsCalcCommon.funcCalcJKSDaityoUnits(dtSet.Tables(T_JKSDAITYO_UNITS), dtGroup, htState, htWork, htKasan, dtStart, dtEnd)
                dtDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dtSet.Tables(T_JKSDAITYO_DETAIL), dtUnits, htState, htWork, htKasan, dtStart, dtEnd)

                ' funcGetSikyuGetsugaku reads one monthly figure from the detail for the start
                ' month. The last argument picks the figure: 1 feeds FEES, 2 feeds REDUCE_AMOUNT,
                ' and 3 to 5 feed the three planned amounts.
                decFees = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 1)
                decReduceAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 2)
                drBase("FEES") = decFees
                drBase("REDUCE_AMOUNT") = decReduceAmount

                ' The planned amounts are set to zero when the reduction exceeds the unit fee, a
                ' case chkDgvAllVal rejects before saving.
                If decUnitFees >= decReduceFees Then
                    decBase = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 3)
                    drBase("PLAN_BASE_AMOUNT") = decBase
                    decAdd = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 4)
                    drBase("PLAN_ADD_AMOUNT") = decAdd
                    decPay = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtDetail, 5)
                    drBase("PLAN_PAY_AMOUNT") = decPay
                Else
                    drBase("PLAN_BASE_AMOUNT") = 0
                    drBase("PLAN_ADD_AMOUNT") = 0
                    drBase("PLAN_PAY_AMOUNT") = 0
                End If

                ' These base columns are set on every recalculation. The SYUNYU row's KIKAN_KBN
                ' and INCOME_KIKAN are derived again from START_DT.
                drBase("CREDIT_FLAG") = "1"
                drBase("SCHOOL_SYU") = clsDefine._strSchoolShu
                drBase("SCHOOL_ID") = clsDefine._strSchoolCode
                drBase("START_DT") = drBase("APPLY_DAY")
                drBase("CERTIFICATION_ID_FLG") = 1

                drSyunyu(0)("TARGET_YEAR") = clsDefine._intShoriNendo
                drSyunyu(0)("KIKAN_KBN") = funcGetKikanKbn(CDate(drBase("START_DT")))
                drSyunyu(0)("INCOME_KIKAN") = funcGeIncomeKikan(CDate(drBase("START_DT")))

                '既存データの削除
                drTarget = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
                ' This student's existing STATE, KASAN, DETAIL and UNITS rows are marked deleted
                ' by ROW_ID before the replacements are added. Marked rows stay in the tables
                ' until AcceptChanges removes them.
                For Each drState As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    If drTarget("ROW_ID") = drState("ROW_ID") Then
                        drState.Delete()
                    End If
                Next
                For Each drKasan As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If drTarget("ROW_ID") = drKasan("ROW_ID") Then
                        drKasan.Delete()
                    End If
                Next
                For Each drDetail As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If drTarget("ROW_ID") = drDetail("ROW_ID") Then
                        drDetail.Delete()
                    End If
                Next
                For Each drUnits As DataRow In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                    If drTarget("ROW_ID") = drUnits("ROW_ID") Then
                        drUnits.Delete()
                    End If
                Next

                intStateCount = htState.Count - 1

                '受給状態の追加
                For intStateIdx = 0 To htState.Keys.Count - 1
                    intStateYear = CInt(htState.Keys.Cast(Of Object)().ElementAtOrDefault(intStateIdx))
                    drNewState = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                    drNewState("TARGET_YEAR") = intStateYear
                    For intStateMonth = 1 To 12
                        drNewState("JUKYU_STATE_" & intStateMonth.ToString) = htState(intStateYear)(intStateMonth)
                    Next
                    drNewState("CERTIFICATION_ID") = strCertificationId
                    drNewState("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(drNewState)
                Next

                '加算区分の追加
                For intKasanIdx = 0 To htKasan.Keys.Count - 1
                    intKasanYear = CInt(htKasan.Keys.Cast(Of Object)().ElementAtOrDefault(intKasanIdx))
                    drNewKasan = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                    drNewKasan("TARGET_YEAR") = intKasanYear
                    For intKasanMonth = 1 To 12
                        drNewKasan("KASAN_KBN_" & intKasanMonth.ToString) = htKasan(intKasanYear)(intKasanMonth)
                    Next
                    drNewKasan("CERTIFICATION_ID") = strCertificationId
                    drNewKasan("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(drNewKasan)
                Next

                ' Detail and unit rows are computed in separate tables, so each is given the
                ' certification id and ROW_ID before ImportRow copies it into dtSet.
                For intDetailIdx = 0 To dtDetail.Rows.Count - 1
                    dtDetail.Rows(intDetailIdx)("CERTIFICATION_ID") = strCertificationId
                    dtDetail.Rows(intDetailIdx)("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtDetail.Rows(intDetailIdx))
                Next

                'グループ情報の削除
                drGroupTarget = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID='" & objRowId.ToString & "'")
                If drGroupTarget.Length <> 0 Then
                    strRowId = CStr(drGroupTarget(0)("ROW_ID"))
                    For intDelIdx = dtSet.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                        If strRowId = dtSet.Tables(T_GROUP_INFO).Rows(intDelIdx)("ROW_ID") Then
                            dtSet.Tables(T_GROUP_INFO).Rows(intDelIdx).Delete()
                        End If
                    Next
                End If

                ' Unlike detail and unit rows, group rows receive only the certification id here
                ' before import.
                For intGroupIdx = 0 To dtGroup.Rows.Count - 1
                    dtGroup.Rows(intGroupIdx)("CERTIFICATION_ID") = strCertificationId
                    dtSet.Tables(T_GROUP_INFO).ImportRow(dtGroup.Rows(intGroupIdx))
                Next

                For intUnitsIdx = 0 To dtUnits.Rows.Count - 1
                    dtUnits.Rows(intUnitsIdx)("CERTIFICATION_ID") = strCertificationId
                    dtUnits.Rows(intUnitsIdx)("ROW_ID") = objRowId
                    dtSet.Tables(T_JKSDAITYO_UNITS).ImportRow(dtUnits.Rows(intUnitsIdx))
                Next

                '累積単位数・登録単位数の集計
                intRuisekiUnits = 0
                intUnits = 0
                intRisyuuKikan = 0
                ' The totals are read back from dtSet after the replacements. Select skips rows
                ' marked deleted, so only the new groups count. RUISEKI_UNITS sums
                ' CREDIT_REGISTER_UNITS, and the base CREDIT_REGISTER_UNITS sums UNITS, so groups
                ' with UNITS 10 and 14 give 24. With no groups, both registration columns are
                ' blanked.
                drGroup = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)
                For intSumIdx = 0 To drGroup.Count - 1
                    intRuisekiUnits = intRuisekiUnits + drGroup(intSumIdx)("CREDIT_REGISTER_UNITS")
                    intUnits = intUnits + drGroup(intSumIdx)("UNITS")
                Next
                intRisyuuKikan = funcCalcRisyuuKikan(dtDetail)

                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("RUISEKI_UNITS") = intRuisekiUnits
                If drGroup.Count = 0 Then
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS") = ""
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_KIKAN") = ""
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS") = intUnits
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_KIKAN") = intRisyuuKikan
                End If

                ' AcceptChanges applies to every table of the caller's DataSet. Pending changes
                ' from any record become Unchanged, and rows marked deleted disappear.
                dtSet.AcceptChanges()
            End If

        Catch ex As Exception
            Throw
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CalcData：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    Private Sub dgvEdit3_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit3.CellValueChanged
        Dim drSchool As DataRow()
        ' Once column 0 holds a date and column 1 is empty or not numeric, the unit fee is copied
        ' from the school master row that matches the configured prefecture, school type, school
        ' id and course. That assignment raises this event again, but column 1 is then numeric, so
        ' the fill does not repeat.
        Try
            '授業料が未設定の場合、学校マスタの授業料を設定
            If IsDate(dgvEdit3(0, 0).Value) And (IsDBNull(dgvEdit3(1, 0).Value) Or Not IsNumeric(dgvEdit3(1, 0).Value)) Then
                drSchool = clsDefine._dtSchoolMaster.Select("TDFK_ID ='" & clsDefine._strTDFKCode & "' AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' AND SCHOOL_ID='" & clsDefine._strSchoolCode & "' AND COURSE = '" & clsDefine._strSchoolCource & "'")
                dgvEdit3(1, 0).Value = drSchool(0)("UNIT_FEES")
            End If

            ' A change of start value reruns setCellValidated with recalculation, because both the
            ' prefectural-tax rule and the yyyyMM sent to funcRsltSyotokuGendo depend on it.
            If e.RowIndex > -1 AndAlso e.ColumnIndex = 0 Then
                setCellValidated(False)
            End If

        Catch ex As Exception
            subException(Me, ex)
        End Try
    End Sub

End Class
