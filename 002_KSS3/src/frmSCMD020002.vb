' Lets an operator edit change applications for a credit-based recipient one at a time, showing
' the selected T_SHINSEIINFO row and its T_JKSDAITYO_BASE record across five single-row grids and
' writing the edits back into the caller's DataSet. g_dstData is the working DataSet and g_dstCopy
' the pre-edit snapshot, which this form only reads. Each confirm button runs CheckInputData and
' then UpdateDataRow. UpdateDataRow may restore the record from the snapshot, applies the chosen
' change kind, sets a status and calls CalcData to rebuild the monthly ledger tables. The back and
' next buttons then skip rows whose SHINSEI_APPLY_KUBUN is "06".
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports KSS3.clsCalcCommon

''' <summary>
''' All fields below are set once in the constructor and shared by every handler for the life of the
''' dialog; the two DataSets are the caller's own objects, so every row this form changes is visible
''' to the caller after it closes.
''' </summary>
Public Class frmSCMD020002

    ' フォームID　
    Private Const FRM_ID As String = "frmSCMD020002"
    ' フォーム名
    Private Const FRM_NAME As String = "受給者情報変更申請_単位制(詳細画面)"

    ''' <summary>
    ''' Code-master category names. ConvCodeMaster turns a stored code such as "06" into the name
    ''' shown in a grid cell, and ConvCodeMasterValue turns a shown name back into its code, so a
    ''' cell always holds a display name and its code must be recovered before it is compared or
    ''' saved.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>
    ''' Category of change kinds; its codes drive the kind combo in dgvEdit1 column 1, the read-only
    ''' layout, and every kind branch of CheckInputData and UpdateDataRow.
    ''' </summary>
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"
    ''' <summary>
    ''' Category of extinction reasons; it fills the combo in dgvEdit4 column 3, and the chosen name
    ''' is stored back as a code in SETVALUE when kind "06" is saved.
    ''' </summary>
    Private Const C_CATEGORY_SYOUMETSU_RIYUU As String = "消滅理由"
    ''' <summary>
    ''' Category used only to turn the original CERTIFICATE_STATUS from g_dstCopy into the name
    ''' shown in dgvEdit1 column 2.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"

    ' 呼び元フォームのデータセット
    Private g_dstData As DataSet = New DataSet
    ''' <summary>
    ''' Snapshot of the records as they were before editing. CopyCertificationData restores rows
    ''' from it, edited values are compared against it, and the original status, DATE2 and monthly
    ''' state are read from it; its T_SHINSEIINFO rows are addressed with the same index as those of
    ''' g_dstData.
    ''' </summary>
    Private g_dstCopy As DataSet = New DataSet

    ' 処理開始時点の申請情報の対象行インデックス
    Private g_intShinseiRowIndex As Integer = Nothing

    ' 最終表示位置
    Private g_intFinalDispIndex As Integer

    ' 限度額マスタデータ
    Private g_drGendoMaster() As DataRow

    ' 表示モード "3"=変更
    Private g_intDispMode As Integer
    ''' <summary>
    ''' Monthly limit read from MONTH_GENDO of the first limit-master row in the constructor; it is
    ''' kept as text and converted to Decimal inside CalcData.
    ''' </summary>
    Private g_strGendogaku As String = ""

    ' 学校データのフルパス
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()
    ''' <summary>
    ''' Folder under the configured CSV input folder where setSyoumetsumaeInfo looks for, and
    ''' copies, the restore file for kind "11"; it must also contain a 99_取込済みCSV subfolder before
    ''' any search is made.
    ''' </summary>
    Private g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByRef p_dstData As DataSet, ByVal p_intRowIndex As Integer, ByVal p_intDispMode As Integer, ByRef p_dstCopy As DataSet)
        ' A failure anywhere in setup is passed to clsCommon.subException with this form as owner,
        ' so the exception does not propagate out of New; the trace log still records the end in
        ' Finally.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始")

            ' フォーム作成時に自動的に作成されるコード
            InitializeComponent()

            ' 引数を保持
            g_dstData = p_dstData
            ' Both indexes start at the caller's row. g_intShinseiRowIndex is the row being
            ' edited, and g_intFinalDispIndex is the row shown last, which navigation falls back
            ' to when it finds no further row to display.
            g_intShinseiRowIndex = p_intRowIndex
            g_intFinalDispIndex = p_intRowIndex
            g_intDispMode = p_intDispMode
            g_dstCopy = p_dstCopy

            ' The limit master must return at least one row for the configured school kind and
            ' course, because row 0 is read here and again in setDataGridView, CheckInputData and
            ' CalcData; an empty result throws and ends construction in the Catch below.
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            g_strGendogaku = g_drGendoMaster(0).Item("MONTH_GENDO").ToString

            ' Order matters. subInit sets column types, formats and the reason combo before
            ' setDataGridView adds the row, and setDgvReadOnlyColumnWithEvent reads the kind cell
            ' of that row, so it can run only after the grids are filled.
            subInit()

            ' 画面表示
            setDataGridView()

            setDgvReadOnlyColumnWithEvent()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了")
        End Try
    End Sub

    ''' <summary>反映して戻るボタンクリック時</summary>
    Private Sub btnDecideBack_Click(sender As Object, e As EventArgs) Handles btnDecideBack.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始")

            '-----------------------------------------------------
            '入力チェック
            '-----------------------------------------------------
            subScreenProgress(Me, 1)

            ' The three gates run in this order, and a failure in any of them leaves the current
            ' row on screen. CheckInputData validates the grids for the chosen kind,
            ' ContainsVbTabInTextControl stops the save when it reports a match, and UpdateDataRow
            ' writes the row; the user can also cancel UpdateDataRow through its confirmations.
            If Not (CheckInputData()) Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            If Not UpdateDataRow() Then
                Exit Sub
            End If

            ' Steps backward past rows whose SHINSEI_APPLY_KUBUN is "06", with the index and i
            ' falling together. Example: from current row 3, where rows 2 and 1 are "06" and row 0
            ' is not, the index becomes 2, then 1, then 0; the loop stops at i = 0 with
            ' g_intFinalDispIndex = 0, so row 0 is shown.
            g_intShinseiRowIndex = g_intShinseiRowIndex - 1

            For i As Integer = g_intShinseiRowIndex To 0 Step -1
                If g_dstData.Tables("T_SHINSEIINFO").Rows(i)("SHINSEI_APPLY_KUBUN").ToString = "06" Then
                    g_intShinseiRowIndex = g_intShinseiRowIndex - 1
                Else
                    g_intFinalDispIndex = i
                    Exit For
                End If
            Next

            ' When every earlier row is "06", the index drops below zero. It is set back to
            ' g_intFinalDispIndex, which still holds the row on screen, and the grids are not
            ' reloaded, so the row just saved stays displayed.
            If g_intShinseiRowIndex < 0 Then
                g_intShinseiRowIndex = g_intFinalDispIndex
                Exit Sub
            End If

            ' Reloading rebuilds all five grids and the kind combo for the new row, and the
            ' read-only flags are then reapplied from the kind shown in that row.
            setDataGridView()

            setDgvReadOnlyColumnWithEvent()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了")
        End Try
    End Sub

    ''' <summary>反映して次へボタンクリック時</summary>
    Private Sub btnDecideNext_Click(sender As Object, e As EventArgs) Handles btnDecideNext.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始")

            '-----------------------------------------------------
            '入力チェック
            '-----------------------------------------------------
            subScreenProgress(Me, 1)

            If Not (CheckInputData()) Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            If Not UpdateDataRow() Then
                Exit Sub
            End If

            ' Forward counterpart of the back button: the index and i rise together past "06"
            ' rows. Example: with five rows and current row 1, where row 2 is "06" and row 3 is
            ' not, the index goes to 2, then 3, and row 3 is shown.
            g_intShinseiRowIndex = g_intShinseiRowIndex + 1
            For i As Integer = g_intShinseiRowIndex To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                If g_dstData.Tables("T_SHINSEIINFO").Rows(i)("SHINSEI_APPLY_KUBUN").ToString = "06" Then
                    g_intShinseiRowIndex = g_intShinseiRowIndex + 1
                Else
                    g_intFinalDispIndex = i
                    Exit For
                End If
            Next

            ' Running past the last row puts the index back on the row already on screen without
            ' reloading, so the user stays on the record just saved.
            If g_intShinseiRowIndex > g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1 Then
                g_intShinseiRowIndex = g_intFinalDispIndex
                Exit Sub
            End If

            setDataGridView()

            setDgvReadOnlyColumnWithEvent()
        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了")
        End Try
    End Sub

    ''' <summary>反映ボタンクリック時</summary>
    Private Sub btnDecideEnd_Click(sender As Object, e As EventArgs) Handles btnDecideEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始")

            '-----------------------------------------------------
            '入力チェック
            '-----------------------------------------------------
            subScreenProgress(Me, 1)

            ' Same gate sequence as the navigation buttons. The form closes only when all three
            ' pass, so a failed check keeps the dialog open with the user's input intact.
            If Not (CheckInputData()) Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            If Not UpdateDataRow() Then
                Exit Sub
            End If

            subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了")
        End Try
    End Sub

    ''' <summary>閉じるボタンクリック</summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始")

            ' Closing without saving asks for confirmation, with Cancel as the default button, and
            ' any answer other than OK keeps the form open. Rows already saved by the decide
            ' buttons stay in the caller's DataSet either way.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"),
                                                MessageBoxIcon.Question,
                                                MessageBoxButtons.OKCancel,
                                                MessageBoxDefaultButton.Button2) <> vbOK Then
                Exit Sub
            End If

            Me.Close()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了")
        End Try
    End Sub

    ''' <summary>「在学終了年月」「理由」入力時</summary>
    Private Sub dgvEdit4_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit4.CellValueChanged
        Try
            ' Column 0 triggers the recalculation only when it holds a value, while column 3
            ' always triggers it. setDataGridViewStartYm itself checks again that the kind is "06"
            ' and that column 0 is set, so changing the reason with no end month does nothing.
            If e.ColumnIndex = 0 Then
                ' 在学終了年月を入力
                If CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) Then
                    setDataGridViewStartYm()
                End If
            ElseIf e.ColumnIndex = 3 Then
                ' 理由を入力
                setDataGridViewStartYm()
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>DataGridView系のエラー発生時の処理</summary>
    Private Sub dgvEdit_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvEdit1.DataError, dgvEdit2.DataError, dgvEdit3.DataError, dgvEdit4.DataError, dgvEdit5.DataError
        ' Shared by all five grids. It acts only when the grid reports an exception for an edit:
        ' it tries to repair two common forms of input before warning, and in every such case it
        ' sets e.Cancel.
        Try
            Dim dgvCurrent As DataGridView
            Dim strInputVal As String
            Dim typValue As Type
            Dim strErr As String = ""
            Dim blnErr As Boolean = True

            Try
                dgvCurrent = CType(sender, DataGridView)
                typValue = dgvCurrent.Columns(e.ColumnIndex).ValueType

                If e.Exception IsNot Nothing Then
                    ' 入力値を取得
                    Dim txtEditing As DataGridViewTextBoxEditingControl = TryCast(dgvCurrent.EditingControl, DataGridViewTextBoxEditingControl)
                    ' Only text-box editors are handled. For any other editor, such as a combo
                    ' cell, the event is cancelled without a message.
                    If txtEditing Is Nothing Then
                        e.Cancel = True
                        Exit Try
                    End If
                    strInputVal = txtEditing.EditingControlFormattedValue.ToString
                    Select Case typValue
                        Case GetType(Int32)
                            ' Integer columns such as dgvEdit3 column 6 are displayed with the
                            ' "0月" format, so typing the displayed form, for example "12月", fails
                            ' to parse. The suffix is stripped from both the cell and the editor,
                            ' and the edit is committed as 12.
                            If strInputVal.EndsWith("月") Then
                                dgvCurrent.CurrentCell.Value = Replace(strInputVal, "月", "")
                                CType(dgvCurrent.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = Replace(strInputVal, "月", "")
                                dgvCurrent.EndEdit()
                                blnErr = False
                            Else
                                strErr = "整数値で入力してください。"
                            End If
                        Case GetType(Date)
                            Dim dtmValue As Date
                            ' Date columns also accept an eight-digit entry in yyyyMMdd form. It
                            ' is parsed, written back as the current culture's short date string,
                            ' and committed; any other text falls through to the warning.
                            If Date.TryParseExact(strInputVal, "yyyyMMdd", Globalization.DateTimeFormatInfo.CurrentInfo, Globalization.DateTimeStyles.None, dtmValue) Then
                                ' 西暦8桁で入ってきた場合(変換できた場合)は、置き換えて表示の設定
                                dgvCurrent.CurrentCell.Value = dtmValue.ToShortDateString
                                CType(dgvCurrent.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = dtmValue.ToShortDateString
                                ' 文字列を入れ直してセルを抜ける
                                dgvCurrent.EndEdit()
                                blnErr = False
                            Else
                                strErr = "日付形式で入力してください。"
                            End If
                    End Select

                    ' Input that could not be repaired shows MSG_002 with the reason text, and the
                    ' cell reverts to its value from before the edit.
                    If blnErr Then
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_002",
                                                        strErr),
                                                        MessageBoxIcon.Exclamation,
                                                        MessageBoxButtons.OK,
                                                        MessageBoxDefaultButton.Button1)
                        dgvCurrent.CancelEdit()
                    End If
                    e.Cancel = True
                End If
            Catch ex As Exception
                subException(Me, ex)
            Finally

            End Try
        Finally
        End Try
    End Sub

    ''' <summary>DataGridView系のCellEnter処理</summary>
    Private Sub dgvEdit_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit1.CellEnter, dgvEdit2.CellEnter, dgvEdit3.CellEnter, dgvEdit4.CellEnter, dgvEdit5.CellEnter
        ' Entering any cell starts editing at once with the content selected, so typing replaces
        ' the value instead of first needing a click or F2.
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            ' セルの編集モードに入る
            dgv.BeginEdit(True)
        Catch ex As Exception
            subException(Me, ex)
        Finally
        End Try
    End Sub
    ''' <summary>グリッド間のフォーカス移動処理</summary>
    Private Sub dgvEdit_Validated(sender As Object, e As EventArgs) Handles dgvEdit1.Validated, dgvEdit2.Validated, dgvEdit3.Validated, dgvEdit4.Validated, dgvEdit5.Validated
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            ' Runs when focus leaves a grid. With no current cell there is nothing to route.
            If IsNothing(dgv.CurrentCell) Then
                Exit Sub
            End If

            ' Routes keyboard Tab between grids, based on the cell that was current when focus
            ' left; mouse clicks are ignored so that they are not overridden. Leaving the last
            ' column (dgvEdit1 col 5, dgvEdit2 col 1, dgvEdit3 col 8, dgvEdit4 col 4) moves to
            ' column 0 of the next grid. Shift from column 0 moves to the last column of the
            ' previous grid. The dgvEdit1 and dgvEdit5 end branches are empty.
            If sender.MouseButtons = Windows.Forms.MouseButtons.None Then
                ' マウス動作時以外

                If sender.ModifierKeys = Keys.Shift Then
                    ' shift＋tab
                    If dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                        ' 2番目→1番目の最終列
                        dgvEdit1.Focus()
                        dgvEdit1.Rows(0).Cells(5).Selected = True
                    ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                        ' 3番目→2番目の最終列
                        dgvEdit2.Focus()
                        dgvEdit2.Rows(0).Cells(1).Selected = True
                    ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                        ' 4番目→3番目の最終列
                        dgvEdit3.Focus()
                        dgvEdit3.Rows(0).Cells(8).Selected = True
                    ElseIf dgv.Name = "dgvEdit5" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                        ' 5番目→4番目の最終列
                        dgvEdit4.Focus()
                        dgvEdit4.Rows(0).Cells(4).Selected = True
                    ElseIf dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                    End If
                Else
                    If dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 5 Then
                        ' 1番目→2番目の0列目
                        dgvEdit2.Focus()
                        dgvEdit2.Rows(0).Cells(0).Selected = True
                    ElseIf dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 1 Then
                        ' 2番目→3番目の0列目
                        dgvEdit3.Focus()
                        dgvEdit3.Rows(0).Cells(0).Selected = True
                    ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 8 Then
                        ' 3番目→4番目の0列目
                        dgvEdit4.Focus()
                        dgvEdit4.Rows(0).Cells(0).Selected = True
                    ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 4 Then
                        ' 4番目→5番目の0列目
                        dgvEdit5.Focus()
                        dgvEdit5.Rows(0).Cells(0).Selected = True
                    ElseIf dgv.Name = "dgvEdit5" AndAlso dgv.CurrentCell.ColumnIndex = 1 Then
                    End If
                End If

            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>編集開始時に書式を外す</summary>
    Private Sub dgvEdit3_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit3.CellBeginEdit
        Try
            ' Columns 1 and 2 show currency and column 6 shows a month suffix. Removing the column
            ' format while editing lets the raw integer be typed; the format belongs to the
            ' column, so it changes for the whole column.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 6 Then
                ' 編集開始する場合通貨記号を消す
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If
        Catch ex As Exception
            subException(Me, ex)

        Finally
        End Try
    End Sub

    ''' <summary>編集終了時に書式を戻す</summary>
    Private Sub dgvEdit3_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit3.CellEndEdit
        Try
            ' Restores the formats removed in CellBeginEdit. "C0" is the culture's currency format
            ' with no decimals, so 12000 shows as a whole currency amount, and column 6 gets "0月"
            ' back, so 24 shows as 24月.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
                ' 編集終了状態であれば通貨記号をつける 
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
            ElseIf e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0月"
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>申請区分コンボボックスの値が変わった場合</summary>
    ' Mono は選択の確定で CurrentCellDirtyStateChanged を起こさないため、確定した値の変更（CellValueChanged）でも設定し直す
    Private Sub dgvEdit1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvEdit1.CurrentCellDirtyStateChanged, dgvEdit1.CellValueChanged
        Try
            ' Column 1 is the change-kind combo. Each change reapplies the read-only layout for
            ' the new kind and re-enters edit mode so the combo stays usable; exceptions,
            ' including the one raised when no cell is current, are swallowed.
            If dgvEdit1.CurrentCell.ColumnIndex = 1 Then
                ' クリック1回目でコードマスタ反映のためコンボボックス選択イベント発生
                setDgvReadOnlyColumnWithEvent()
                ' 再度編集モードにする
                dgvEdit1.BeginEdit(True)
            End If
        Catch ex As Exception
            ' エラーは無視
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始")

            '-----------------------------------------------------
            ' フォーム項目関連
            '-----------------------------------------------------
            clsCommon.sysInitialize(Me)

            'フォームのテキスト設定
            Me.Text = FRM_NAME

            'フォームにシステムアイコンを設定
            clsCommon.getSystemIcon(Me)

            '最大化ボタンを消す
            Me.MaximizeBox = False

            'フォームの境界を編集
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle

            ' 説明メッセージの文字色を赤にする。(読み取り専用にしたときに白になる対策)
            lblName1.ForeColor = Color.Red

            '-----------------------------------------------------
            ' データグリッドビュー初期処理
            '-----------------------------------------------------
            clsCommon.dgvInitialize(dgvEdit1, 2)
            ' Every grid gets the same initial setup; the value types and formats below are then
            ' set on individual columns.
            clsCommon.dgvInitialize(dgvEdit2, 2)
            clsCommon.dgvInitialize(dgvEdit3, 2)
            clsCommon.dgvInitialize(dgvEdit4, 2)
            clsCommon.dgvInitialize(dgvEdit5, 2)

            ' 型設定が必要なデータグリッドビュー列を定義
            With dgvEdit1
                ' Value types are set so that the DataError handler can choose its repair by
                ' ValueType: dgvEdit1 column 5 is the birthday.
                .Columns(5).ValueType = GetType(DateTime)
            End With

            With dgvEdit3
                .Columns(0).ValueType = GetType(DateTime)
                ' Month-level columns are displayed as year and month only. A value for the first
                ' of April of year Y shows as "Y年04月"; the day is kept but not shown.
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

            ' Columns 0 to 2 are the end-of-study month, the start month and the entry month
            ' (DATE1), all shown at month level; column 3 becomes the reason combo below.
            With dgvEdit4
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(DateTime)
                .Columns(1).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(2).ValueType = GetType(DateTime)
                .Columns(2).DefaultCellStyle.Format = "yyyy年MM月"
            End With

            '-----------------------------------------------------
            ' コード名称置き換え列
            '-----------------------------------------------------
            ' 消滅理由
            MakeComboCodeMaster(dgvEdit4.Columns(3), C_CATEGORY_SYOUMETSU_RIYUU, True)

        Catch ex As Exception
            ' Errors are rethrown to the constructor, whose Catch reports them; the other private
            ' routines rethrow the same way to the handler that called them.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データグリッドビューの読み取り専用列を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDgvReadOnlyColumn()

        ' Sets every column of all five grids to read-only and then opens only the kind combo, so
        ' a record with no kind chosen can change nothing but its kind.
        ' setDgvReadOnlyColumnWithEvent then opens further columns for each kind.
        Try
            With dgvEdit1
                For i = 0 To dgvEdit1.Columns.Count - 1
                    dgvReadOnlyColumn(dgvEdit1, i, True)
                Next
            End With
            With dgvEdit2
                For i = 0 To dgvEdit2.Columns.Count - 1
                    dgvReadOnlyColumn(dgvEdit2, i, True)
                Next
            End With
            With dgvEdit3
                For i = 0 To dgvEdit3.Columns.Count - 1
                    dgvReadOnlyColumn(dgvEdit3, i, True)
                Next
            End With
            With dgvEdit4
                For i = 0 To dgvEdit4.Columns.Count - 1
                    dgvReadOnlyColumn(dgvEdit4, i, True)
                Next
            End With
            With dgvEdit5
                For i = 0 To dgvEdit5.Columns.Count - 1
                    dgvReadOnlyColumn(dgvEdit5, i, True)
                Next
            End With

            dgvReadOnlyColumn(dgvEdit1, 1, False)

        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' データグリッドビューの読み取り専用制御
    ''' </summary>
    Private Sub setDgvReadOnlyColumnWithEvent()
        Dim strApplyKbn As String = ""
        Try
            setDgvReadOnlyColumn()

            ' The cell holds a display name, which ConvCodeMasterValue turns back into a code
            ' before the Select. A blank cell or any unlisted code leaves only the combo editable.
            If Not IsNothing(dgvEdit1.Rows(0).Cells(1).Value) Then
                strApplyKbn = ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(dgvEdit1.Rows(0).Cells(1).Value))

                ' Each value that UpdateDataRow saves for a kind comes from a column opened here
                ' for that kind. The one exception is the kind "06" start month in dgvEdit4 column
                ' 1: it stays read-only and is filled by setDataGridViewStartYm. A column left
                ' read-only keeps the value loaded from the record.
                Select Case strApplyKbn
                    Case "02"
                        ' 02在籍保留(入力可能:開始年月,備考)
                        dgvReadOnlyColumn(dgvEdit4, 1, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "03"
                        ' 03退学(入力可能:開始年月,備考)
                        dgvReadOnlyColumn(dgvEdit4, 1, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "05"
                        ' 05改姓名(入力可能:生徒氏名,ふりがな,生年月日,住所,支給限度期間,支給限度単位/全体,備考)
                        dgvReadOnlyColumn(dgvEdit1, 3, False)
                        dgvReadOnlyColumn(dgvEdit1, 4, False)
                        dgvReadOnlyColumn(dgvEdit1, 5, False)
                        dgvReadOnlyColumn(dgvEdit2, 0, False)
                        dgvReadOnlyColumn(dgvEdit3, 6, False)
                        dgvReadOnlyColumn(dgvEdit3, 8, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "06"
                        ' 06消滅(入力可能:在学終了年月,入学年月,理由,備考,残支給期間,残支給単位)
                        dgvReadOnlyColumn(dgvEdit4, 0, False)
                        dgvReadOnlyColumn(dgvEdit4, 2, False)
                        dgvReadOnlyColumn(dgvEdit4, 3, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                        dgvReadOnlyColumn(dgvEdit5, 0, False)
                        dgvReadOnlyColumn(dgvEdit5, 1, False)
                    Case "07"
                        ' 07単位数修正(入力可能:授業料（単位あたり),減免額(単位あたり),開始年月,備考)
                        dgvReadOnlyColumn(dgvEdit3, 1, False)
                        dgvReadOnlyColumn(dgvEdit3, 2, False)
                        dgvReadOnlyColumn(dgvEdit4, 1, False)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "11"
                        ' 11消滅取り消し(入力可能:備考)
                        dgvReadOnlyColumn(dgvEdit4, 4, False)
                End Select

            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 申請区分コンボボックスセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setApplyKbnCmbBox(Optional p_strCertificationId As String = "")
        Dim drsData() As DataRow
        Dim strShoumetsuKubun As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setApplyKbnCmbBox：開始")

            Dim combo As DataGridViewComboBoxColumn
            ' Items holds the display names and combo.Tag an ArrayList of codes. Every removal
            ' below is made on both with the same code, so the two lists stay in step.
            combo = CType(dgvEdit1.Columns(1), DataGridViewComboBoxColumn)
            combo.Items.Clear()

            ' まずは普通にコードマスタセット
            MakeComboCodeMaster(dgvEdit1.Columns(1), C_CATEGORY_HENKOU_TODOKE, True)

            ' "01"入学は常に消す
            combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "01"))
            ' "04"卒業は常に消す
            combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "04"))
            ' "08"事故・災害停止は常に消す
            combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "08"))
            ' "09"支給停止の解除は常に消す
            combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "09"))
            ' "10"高認合格は常に消す
            combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "10"))

            ' 常に消すコードを選択肢テーブルからも消す
            CType(combo.Tag, ArrayList).Remove("01")
            CType(combo.Tag, ArrayList).Remove("04")
            CType(combo.Tag, ArrayList).Remove("08")
            CType(combo.Tag, ArrayList).Remove("09")
            CType(combo.Tag, ArrayList).Remove("10")

            ' 条件による選択肢の消し込み
            If p_strCertificationId <> "" Then
                ' The choices depend on the original CERTIFICATE_STATUS in g_dstCopy, not on a
                ' status this form may already have changed in g_dstData. With no matching base
                ' row, the status stays empty and the final Else applies.
                drsData = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                If drsData.Count > 0 Then
                    strShoumetsuKubun = drsData(0)("CERTIFICATE_STATUS").ToString
                End If

                ' Of codes 02, 03, 05, 06, 07 and 11, statuses 11, 22, 24 and 98 keep 03 and 06;
                ' status 81 keeps only 11; any other status, including empty, keeps 02, 05, 06 and
                ' 07. Without a certification ID, only the five codes removed above are taken out.
                If strShoumetsuKubun = "11" _
                OrElse strShoumetsuKubun = "22" _
                OrElse strShoumetsuKubun = "24" _
                OrElse strShoumetsuKubun = "98" Then
                    ' 喪失ステータス11、22、24、98の場合は"02"在籍保留を消す
                    combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "02"))
                    ' "05"改姓名 を消す
                    combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "05"))
                    ' "07"単位数修正を消す
                    combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "07"))
                    ' "11"消滅取消を消す
                    combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "11"))

                    CType(combo.Tag, ArrayList).Remove("02")
                    CType(combo.Tag, ArrayList).Remove("05")
                    CType(combo.Tag, ArrayList).Remove("07")
                    CType(combo.Tag, ArrayList).Remove("11")

                Else
                    If strShoumetsuKubun = "81" Then
                        ' 喪失ステータス81場合は"02","03","05","06","07"を消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "02"))
                        ' "03"退学を消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "03"))
                        ' "05"改姓名 を消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "05"))
                        ' "06"消滅を消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "06"))
                        ' "07"単位数修正を消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "07"))

                        CType(combo.Tag, ArrayList).Remove("02")
                        CType(combo.Tag, ArrayList).Remove("03")
                        CType(combo.Tag, ArrayList).Remove("05")
                        CType(combo.Tag, ArrayList).Remove("06")
                        CType(combo.Tag, ArrayList).Remove("07")
                    Else
                        ' それ以外の喪失ステータスの場合は、"03"退学は消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "03"))
                        ' "11"消滅取り消しも消す
                        combo.Items.Remove(ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "11"))

                        CType(combo.Tag, ArrayList).Remove("03")
                        CType(combo.Tag, ArrayList).Remove("11")
                    End If
                End If
            End If


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setApplyKbnCmbBox：終了")
        End Try
    End Sub

    ''' <summary>データグリッドビューにデータコピー</summary>
    Private Sub setDataGridView()

        Dim strCertificationId As String = ""
        Dim strApplyKbn As String = ""
        Dim strHKBNCodeName As String = ""

        ' 消滅理由、消滅年月、変更理由、変更内容1
        Dim strShoumetsuRiyuu As String = ""
        Dim strShoumetsuYM As String = ""
        Dim strHenkouRiyuu As String = ""
        Dim strHenkouNaiyou1 As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始")

            ' DataGridViewコントロールをクリア
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()

            ' 申請情報テーブルの参照
            With g_dstData.Tables("T_SHINSEIINFO")
                ' 参照行の証書IDを取得
                strCertificationId = .Rows(g_intShinseiRowIndex).Item("CERTIFICATION_ID").ToString
                ' 同一証書IDのデータを日額台帳ベースへ取得
                Dim drsBaseData() As DataRow
                ' drsBaseData comes from the working DataSet and drsCopyBaseData from the
                ' snapshot. Both must contain a row for the ID, because element 0 is read below.
                ' The status column shows the original status, while name, address and amounts
                ' show current values.
                drsBaseData = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                ' 同一証書IDのデータを変更前の日額台帳ベースへ取得
                Dim drsCopyBaseData() As DataRow
                drsCopyBaseData = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                ' 申請区分による選択肢の消し込み
                setApplyKbnCmbBox(strCertificationId)

                ' 申請区分は申請情報から
                ' 02在籍保留、03退学、05改姓名、06消滅、07単位数修正、11消滅取り消しの場合コードマスタから
                strApplyKbn = .Rows(g_intShinseiRowIndex).Item("APPLY_KUBUN").ToString
                ' Only these six kinds are shown by name. Any other stored code, including an
                ' empty one, leaves the combo blank, which setDgvReadOnlyColumnWithEvent and
                ' UpdateDataRow treat as no kind chosen.
                Select Case strApplyKbn
                    Case "02", "03", "05", "06", "07", "11"
                        ' コードマスタ「変更届」から画面表示させる
                        strHKBNCodeName = ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, strApplyKbn)
                    Case Else
                        strHKBNCodeName = ""
                End Select

                ' For a saved "06" application, the extinction fields come back from the SETVALUE
                ' columns that UpdateDataRow filled: SETVALUE holds the reason code, SETVALUE5 the
                ' end month, and SETVALUE2 and SETVALUE3 the remaining period and units shown in
                ' dgvEdit5. For other kinds these cells start empty.
                If strApplyKbn = "06" Then
                    ' 消滅理由はコードマスタから
                    strShoumetsuRiyuu = ConvCodeMaster(C_CATEGORY_SYOUMETSU_RIYUU, .Rows(g_intShinseiRowIndex).Item("SETVALUE").ToString)

                    ' 消滅年月、変更理由、変更内容1は申請情報テーブルから
                    strShoumetsuYM = cnvDateYearMonth(.Rows(g_intShinseiRowIndex).Item("SETVALUE5").ToString)
                    strHenkouRiyuu = convArbchar(.Rows(g_intShinseiRowIndex).Item("SETVALUE2").ToString)
                    strHenkouNaiyou1 = convArbchar(.Rows(g_intShinseiRowIndex).Item("SETVALUE3").ToString)
                End If

                ' 申請区分
                With dgvEdit1.Rows
                    .Add(strCertificationId, _
                         strHKBNCodeName, _
                         ConvCodeMaster(C_CATEGORY_STATUS, drsCopyBaseData(0).Item("CERTIFICATE_STATUS").ToString), _
                         drsBaseData(0).Item("NAME").ToString, _
                         drsBaseData(0).Item("NAME_KANA").ToString, _
                         cnvDateTime(drsBaseData(0).Item("BIRTHDAY").ToString))
                End With

                ' 学校種・課程
                With dgvEdit2.Rows
                    .Add(drsBaseData(0).Item("ADDRESS").ToString, _
                         ConvCodeMaster(C_CATEGORY_COURSE, drsBaseData(0).Item("COURSE").ToString))
                End With

                ' 正式単位
                With dgvEdit3.Rows
                    ' dgvEdit3 column 7 is the yearly unit limit from the limit master, not from
                    ' the record; the other eight columns come from the base row.
                    .Add(cnvDateYearMonth(drsBaseData(0).Item("START_DT").ToString), _
                         convArbchar(drsBaseData(0).Item("CREDIT_UNIT_FEES").ToString), _
                         convArbchar(drsBaseData(0).Item("CREDIT_REDUCE_FEES").ToString), _
                         convArbchar(drsBaseData(0).Item("PLAN_BASE_AMOUNT").ToString), _
                         convArbchar(drsBaseData(0).Item("PLAN_ADD_AMOUNT").ToString), _
                         convArbchar(drsBaseData(0).Item("PLAN_PAY_AMOUNT").ToString), _
                         convArbchar(drsBaseData(0).Item("ZANKIKAN").ToString), _
                         convArbchar(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), _
                         convArbchar(drsBaseData(0).Item("ALL_UNITS").ToString))
                End With

                ' 検索一覧の項目
                With dgvEdit4.Rows
                    ' The start month is read from the application row, not the base record, and
                    ' DATE1 fills the entry-month column.
                    .Add(strShoumetsuYM, _
                         cnvDateYearMonth(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex).Item("START_YM").ToString), _
                         cnvDateYearMonth(drsBaseData(0).Item("DATE1").ToString), _
                         strShoumetsuRiyuu, _
                         g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex).Item("BIKOU").ToString)
                End With
                ' 検索一覧の項目
                With dgvEdit5.Rows
                    .Add(strHenkouRiyuu, _
                         strHenkouNaiyou1)
                End With
            End With
 
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 在学終了年月が入力されたら開始年月と残支給期間・残支給単位を表示する
    ''' </summary>
    Private Sub setDataGridViewStartYm()

        Dim dtmShinseiApplyShoumetsuDate As Date
        Dim dtmShinseiApplyStartDate As Date
        Dim strAplyKbn As String = ""

        Dim intTaniKyuteiKikan As Integer = 0
        Dim intTaniKyuteiTani As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridViewStartYm：開始")

            ' Runs only when an end month is set and the kind combo shows the name for "06"; the
            ' comparison is made against the display name, not the code.
            If CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) _
            AndAlso CheckSetValue(dgvEdit1.Rows(0).Cells(1).Value) _
            AndAlso dgvEdit1.Rows(0).Cells(1).Value = ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "06") Then
                ' 消滅の場合

                ' 在学終了年月を取得
                dtmShinseiApplyShoumetsuDate = dgvEdit4.Rows(0).Cells(0).Value

                ' 消滅日付を開始年月に変換
                dtmShinseiApplyStartDate = DateAdd(DateInterval.Month, 1, dtmShinseiApplyShoumetsuDate)

                ' 消滅の場合、開始年月は自動で入る
                dgvEdit4.Rows(0).Cells(1).Value = cnvDateYearMonth(dtmShinseiApplyStartDate.ToString)

                ' 登録番号を取得
                strAplyKbn = dgvEdit1.Rows(0).Cells(0).Value

                ' 残支給期間,残支給単位取得
                With CType(dgvEdit4.Rows(0).Cells(3), DataGridViewComboBoxCell)
                    ' When the chosen reason equals the second entry of the reason combo, the
                    ' remaining period and units stay 0. Any other value, including none, computes
                    ' them from the start month and the base, stop and group tables; the first
                    ' argument is dgvEdit1 column 0, the certification ID placed there by
                    ' setDataGridView.
                    If dgvEdit4.Rows(0).Cells(3).Value <> .Items(1).ToString Then
                        intTaniKyuteiKikan = funcGetZankikan(strAplyKbn, dtmShinseiApplyStartDate, g_dstData.Tables("T_JKSDAITYO_BASE"), g_dstData.Tables("T_JKSDAITYO_TEISHI"))
                        intTaniKyuteiTani = funcGetZanTanni(strAplyKbn, dtmShinseiApplyStartDate, g_dstData.Tables("T_JKSDAITYO_BASE"), g_dstData.Tables("T_GROUP_INFO"))
                    End If
                End With

                ' 計算結果を表示
                dgvEdit5.Rows(0).Cells(0).Value = intTaniKyuteiKikan
                dgvEdit5.Rows(0).Cells(1).Value = intTaniKyuteiTani
                dgvEdit5.EndEdit()
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridViewStartYm：終了")
        End Try

    End Sub

    ''' <summary>
    ''' データクラス領域の再設定
    ''' </summary>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks></remarks>
    Private Function UpdateDataRow() As Boolean
    
        ' 証書ID
        Dim strCertificationId As String = ""
        ' 戻り値
        Dim blnRtn As Boolean = True
        ' ステータス(変更後)
        Dim strStatus As String = ""
        ' 元々の申請区分
        Dim strAplyKbn As String = ""
        ' 変更届区分(ステータス更新用)
        Dim strHenkouTodoke As String = ""
        ' 開始年月(修正後)
        Dim strStartYm As String = ""

        ' Order of work: read the new kind from the combo, let ResetCertificationData restore the
        ' record if needed, select the base rows again, write the application and base fields for
        ' the kind, set the base STATUS, and finally recalculate. A False result keeps the caller
        ' on the current row.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始")

            ' 申請情報
            With g_dstData.Tables("T_SHINSEIINFO")
                ' 処理対象の証書ID
                strCertificationId = .Rows(g_intShinseiRowIndex).Item("CERTIFICATION_ID")

                ' スコープ内項目への代入
                strAplyKbn = .Rows(g_intShinseiRowIndex).Item("APPLY_KUBUN").ToString
                ' A blank combo gives an empty kind. ResetCertificationData still compares it with
                ' the stored kind, APPLY_KUBUN is saved empty, and the base STATUS ends as 2.
                If CheckSetValue(dgvEdit1.Rows(0).Cells(1).Value) Then
                    strHenkouTodoke = ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(dgvEdit1.Rows(0).Cells(1).Value))
                Else
                    strHenkouTodoke = ""
                End If
                ' 各申請データ登録時、表示IDデータを初期化する
                blnRtn = ResetCertificationData(g_dstData, g_dstCopy, strCertificationId, strHenkouTodoke, strAplyKbn)

            End With

            If blnRtn = True Then

                With g_dstData.Tables("T_SHINSEIINFO")

                    '-- 日額台帳ベース
                    Dim drsJKSDaityoBase() As DataRow
                    ' The base rows are selected only after ResetCertificationData, because a
                    ' restore deletes the old rows with AcceptChanges and imports new ones; rows
                    ' selected earlier would no longer belong to the table.
                    drsJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                    '-- 申請情報(復元用データ)
                    Dim drShinseiInfoBefore As DataRow = g_dstCopy.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)

                    '-- 日額台帳ベース(変更前)
                    Dim drsJKSDaityoBaseBefore() As DataRow
                    drsJKSDaityoBaseBefore = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                    ' ステータス更新()
                    strStatus = getUpdateCertificateStatus(strCertificationId, strHenkouTodoke)

                    ' The start month is taken as text. Kinds 02 and 03 pass it through CDate,
                    ' which relies on CheckInputData having required it, and kind 06 relies on
                    ' setDataGridViewStartYm having filled it.
                    If CheckSetValue(dgvEdit4.Rows(0).Cells(1).Value) Then
                        ' 開始年月(修正後)
                        strStartYm = dgvEdit4.Rows(0).Cells(1).Value.ToString
                    Else
                        strStartYm = ""
                    End If

                    With g_dstData.Tables("T_SHINSEIINFO")
                        ' 申請データ編集
                        .Rows(g_intShinseiRowIndex).Item("APPLY_KUBUN") = strHenkouTodoke
                        .Rows(g_intShinseiRowIndex).Item("BIKOU") = dgvEdit4.Rows(0).Cells(4).Value

                        Select Case strHenkouTodoke
                            Case "02"
                                ' 02在籍保留
                                drsJKSDaityoBase(0).Item("CERTIFICATE_STATUS") = strStatus
                                .Rows(g_intShinseiRowIndex).Item("START_YM") = FormatDateTime(CDate(strStartYm), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("STATUS") = "3"
                            Case "03"
                                ' 03退学
                                drsJKSDaityoBase(0).Item("CERTIFICATE_STATUS") = strStatus
                                .Rows(g_intShinseiRowIndex).Item("START_YM") = FormatDateTime(CDate(strStartYm), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("STATUS") = "3"
                            Case "05"
                                ' 05改姓名
                                drsJKSDaityoBase(0).Item("NAME") = dgvEdit1.Rows(0).Cells(3).Value
                                drsJKSDaityoBase(0).Item("NAME_KANA") = dgvEdit1.Rows(0).Cells(4).Value
                                drsJKSDaityoBase(0).Item("BIRTHDAY") = FormatDateTime(CDate(dgvEdit1.Rows(0).Cells(5).Value), DateFormat.ShortDate)
                                drsJKSDaityoBase(0).Item("ADDRESS") = dgvEdit2.Rows(0).Cells(0).Value
                                drsJKSDaityoBase(0).Item("ZANKIKAN") = dgvEdit3.Rows(0).Cells(6).Value
                                drsJKSDaityoBase(0).Item("ALL_UNITS") = dgvEdit3.Rows(0).Cells(8).Value

                                ' 開始年月は変更しない→NULLに
                                .Rows(g_intShinseiRowIndex).Item("START_YM") = DBNull.Value

                                .Rows(g_intShinseiRowIndex).Item("STATUS") = "3"

                                ' 復元用に保持
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE") = dgvEdit1.Rows(0).Cells(3).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE2") = dgvEdit1.Rows(0).Cells(4).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE3") = FormatDateTime(CDate(dgvEdit1.Rows(0).Cells(5).Value), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE4") = dgvEdit2.Rows(0).Cells(0).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE5") = dgvEdit3.Rows(0).Cells(6).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE6") = dgvEdit3.Rows(0).Cells(8).Value
                            Case "06"
                                ' 06消滅
                                drsJKSDaityoBase(0).Item("DATE1") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(2).Value), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("START_YM") = FormatDateTime(CDate(strStartYm), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("STATUS") = "1"

                                ' 復元用に保持
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE") = ConvCodeMasterValue(C_CATEGORY_SYOUMETSU_RIYUU, CStr(dgvEdit4.Rows(0).Cells(3).Value))
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE2") = dgvEdit5.Rows(0).Cells(0).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE3") = dgvEdit5.Rows(0).Cells(1).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE4") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(2).Value), DateFormat.ShortDate)
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE5") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(0).Value), DateFormat.ShortDate)
                            Case "07"
                                ' 07単位数修正
                                drsJKSDaityoBase(0).Item("CREDIT_UNIT_FEES") = dgvEdit3.Rows(0).Cells(1).Value
                                drsJKSDaityoBase(0).Item("CREDIT_REDUCE_FEES") = dgvEdit3.Rows(0).Cells(2).Value

                                .Rows(g_intShinseiRowIndex).Item("STATUS") = "3"

                                ' 復元用に保持

                                .Rows(g_intShinseiRowIndex).Item("SETVALUE") = drsJKSDaityoBaseBefore(0).Item("CREDIT_UNIT_FEES")
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE2") = dgvEdit3.Rows(0).Cells(1).Value
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE3") = drsJKSDaityoBaseBefore(0).Item("CREDIT_REDUCE_FEES")
                                .Rows(g_intShinseiRowIndex).Item("SETVALUE4") = dgvEdit3.Rows(0).Cells(2).Value

                                ' START_YM is set only when CheckJugyoryoHenkou reports a change,
                                ' which it always does once a start month is entered. Otherwise
                                ' START_YM is cleared and CalcData keeps the base start date.
                                If CheckJugyoryoHenkou(strCertificationId) Then
                                    .Rows(g_intShinseiRowIndex).Item("START_YM") = FormatDateTime(CDate(strStartYm), DateFormat.ShortDate)
                                Else
                                    .Rows(g_intShinseiRowIndex).Item("START_YM") = DBNull.Value
                                End If
                            Case "11"
                                ' "11"消滅取り消し
                                If setSyoumetsumaeInfo(strCertificationId) Then
                                    drsJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                                    ' START_YM comes from the database: the START_YM of the latest
                                    ' kind "06" application for the ID, moved to the first day of
                                    ' its month.
                                    .Rows(g_intShinseiRowIndex).Item("START_YM") = getSyoumetsuStartYm(strCertificationId)
                                    .Rows(g_intShinseiRowIndex).Item("STATUS") = "3"
                                    ' 復元用に保持
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE") = drsJKSDaityoBase(0).Item("CERTIFICATE_STATUS")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE2") = drsJKSDaityoBase(0).Item("FEES")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE3") = drsJKSDaityoBase(0).Item("REDUCE_AMOUNT")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE4") = drsJKSDaityoBase(0).Item("PLAN_BASE_AMOUNT")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE5") = drsJKSDaityoBase(0).Item("PLAN_ADD_AMOUNT")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE6") = drsJKSDaityoBase(0).Item("PLAN_PAY_AMOUNT")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE7") = drsJKSDaityoBase(0).Item("RUISEKI_UNITS")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE8") = drsJKSDaityoBase(0).Item("CREDIT_REGISTER_KIKAN")
                                    .Rows(g_intShinseiRowIndex).Item("SETVALUE9") = drsJKSDaityoBase(0).Item("CREDIT_REGISTER_UNITS")
                                Else
                                    blnRtn = False
                                    Return blnRtn
                                End If
                        End Select

                        ' Base STATUS values set here: 1 by default, 2 when no kind was chosen or
                        ' a kind 07 group falls outside the allowed months, and 4 after one of the
                        ' information messages below. The later checks apply only while STATUS is
                        ' still 1.
                        drsJKSDaityoBase(0).Item("STATUS") = 1
                        If strHenkouTodoke = "" Then
                            ' 申請区分が入っていない場合、ステータスを2未編集にする
                            drsJKSDaityoBase(0).Item("STATUS") = 2
                        ElseIf strHenkouTodoke = "07" AndAlso CheckAllGroupData(strCertificationId) = False Then
                            ' 07単位数修正の場合、グループ内のチェックに引っかかるようであればステータスを2未編集にする
                            drsJKSDaityoBase(0).Item("STATUS") = 2
                        Else
                            ' When this row's SHINSEI_APPLY_KUBUN holds any value other than "06",
                            ' the user is informed and STATUS becomes 4. That also skips the 02,
                            ' 03 and 06 state checks below, because they require STATUS 1.
                            If CheckSetValue(.Rows(g_intShinseiRowIndex).Item("SHINSEI_APPLY_KUBUN")) Then
                                If .Rows(g_intShinseiRowIndex).Item("SHINSEI_APPLY_KUBUN").ToString <> "06" Then
                                    ' 削除以外の場合
                                    ' 次の支給開始異動申請が削除でない場合、判定結果をセット
                                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_016", strCertificationId),
                                                            MessageBoxIcon.Information,
                                                            MessageBoxButtons.OK,
                                                            MessageBoxDefaultButton.Button1)
                                    drsJKSDaityoBase(0).Item("STATUS") = 4
                                End If
                            End If

                            ' For 02 and 03, the state at the start month is read from the
                            ' original ledger in g_dstCopy; a state of "", "0" or "1" shows
                            ' MSG_017 and sets STATUS 4.
                            If strHenkouTodoke = "02" OrElse strHenkouTodoke = "03" Then
                                ' 在籍保留、退学の場合、開始年月時点の受給状態を確認
                                Dim strShoruJyokyo As String = funcGetJukyuState(CDate(strStartYm), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strCertificationId)

                                If drsJKSDaityoBase(0).Item("STATUS") = 1 Then
                                    Select Case strShoruJyokyo
                                        Case "", "0", "1"
                                            funcShowMsgInformation(GetMessage(FRM_ID, "MSG_017", strCertificationId),
                                                                    MessageBoxIcon.Information,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                            drsJKSDaityoBase(0).Item("STATUS") = 4
                                    End Select
                                End If

                            ElseIf strHenkouTodoke = "06" Then
                                ' 消滅の場合

                                ' 消滅日付時点の処理状態
                                Dim strSyoriJyoutaiMae As String = ""

                                ' 開始日付時点の処理状態
                                Dim strSyoriJyoutaiFukkou As String = ""

                                ' 消滅日付で処理状態を取得
                                strSyoriJyoutaiMae = funcGetJukyuState(CDate(dgvEdit4.Rows(0).Cells(0).Value), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strCertificationId)
                                ' 開始日付で処理状態を取得
                                strSyoriJyoutaiFukkou = funcGetJukyuState(CDate(strStartYm), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strCertificationId)

                                ' For 06, both the end month and the start month are looked up in
                                ' the original state table. MSG_017 and STATUS 4 follow only when
                                ' both states are "", "0" or "1": an end-month state "1" with a
                                ' start-month state "0" gives 4, while any other start-month state
                                ' leaves STATUS 1.
                                If drsJKSDaityoBase(0).Item("STATUS") = 1 Then

                                    ' 開始日付と消滅日付の処理状態がいずれも""、"0"、"1"の場合、判定結果をセット
                                    If strSyoriJyoutaiFukkou = "" OrElse strSyoriJyoutaiFukkou = "0" OrElse strSyoriJyoutaiFukkou = "1" Then
                                        If strSyoriJyoutaiMae = "" OrElse strSyoriJyoutaiMae = "0" OrElse strSyoriJyoutaiMae = "1" Then
                                            funcShowMsgInformation(GetMessage(FRM_ID, "MSG_017", strCertificationId),
                                                                    MessageBoxIcon.Information,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                            drsJKSDaityoBase(0).Item("STATUS") = 4
                                        End If
                                    End If
                                    
                                End If
                            End If
                        End If
                    End With
                End With

                ' Recalculation rebuilds the ledger tables from the saved row. An empty kind skips
                ' it, and so does kind 11, whose rows were loaded by setSyoumetsumaeInfo.
                If strHenkouTodoke <> "" AndAlso strHenkouTodoke <> "11" Then
                    ' 消滅取り消し以外の場合、再計算
                    CalcData(g_intShinseiRowIndex)
                End If

            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了")
        End Try

        Return blnRtn
    End Function

    ''' <summary>
    ''' 申請区分が変わった場合、証書IDのデータを変更前のデータに復元する
    ''' (元申請区分と今回の申請区分が一致した場合、07単位数修正のときだけグループ情報を残して復元する)
    ''' </summary>
    ''' <param name="p_dstData"></param>
    ''' <param name="p_dstCopy"></param>
    ''' <param name="p_strCertificationId"></param>
    ''' <param name="p_strApplyKubun"></param>
    ''' <param name="p_strAppluKubunBefor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ResetCertificationData(ByRef p_dstData As System.Data.DataSet, ByRef p_dstCopy As System.Data.DataSet, ByVal p_strCertificationId As String, ByVal p_strApplyKubun As String, ByVal p_strAppluKubunBefor As String) As Boolean
        Dim blnRtn As Boolean = True
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]ResetCertificationData：開始")

            ' An application with no stored kind is never reset, so a first entry edits the record
            ' in place.
            If CheckSetValue(p_strAppluKubunBefor) Then
                ' 元の申請区分が入っている場合
                If p_strAppluKubunBefor <> p_strApplyKubun Then
                    ' 申請区分が変わったときは確認メッセージが出る。
                    If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015"),
                                                        MessageBoxIcon.Question,
                                                        MessageBoxButtons.OKCancel,
                                                        MessageBoxDefaultButton.Button2) = vbOK Then
                        ' 選択された申請区分による更新の前に証書IDデータの初期化を行う
                        DeleteCertificationData(p_dstData, p_strCertificationId)
                        CopyCertificationData(p_dstCopy, p_dstData, p_strCertificationId)
                    Else
                        blnRtn = False
                        Exit Function
                    End If
                Else
                    ' 申請区分が変わらない場合
                    ' 単位数修正の場合は、グループ情報を残して登録データを復元する
                    If p_strAppluKubunBefor = "07" AndAlso p_strApplyKubun = "07" Then
                        ' 画面で変更を加えているグループ内データをバックアップ
                        Dim dtbCopy = g_dstData.Tables("T_GROUP_INFO").Copy()

                        DeleteCertificationData(p_dstData, p_strCertificationId)
                        CopyCertificationData(p_dstCopy, p_dstData, p_strCertificationId)

                        g_dstData.Tables.Remove("T_GROUP_INFO")
                        g_dstData.Tables.Add(dtbCopy)

                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]ResetCertificationData：終了")
        End Try

        Return blnRtn

    End Function

    ''' <summary>
    ''' 指定した証書IDのデータを全てのテーブルから削除する
    ''' </summary>
    ''' <param name="p_dstData"></param>
    ''' <param name="p_strCertificationId"></param>
    ''' <remarks></remarks>
    Private Sub DeleteCertificationData(ByRef p_dstData As System.Data.DataSet, ByVal p_strCertificationId As String)
        Dim drsData() As DataRow
        Dim drDelete As DataRow
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DeleteCertificationData：開始")

            ' Every table except T_STATE_MANAGE needs a CERTIFICATION_ID column, because Select
            ' filters on it; empty tables are skipped.
            For Each tbl As DataTable In p_dstData.Tables

                If tbl.TableName <> "T_STATE_MANAGE" Then
                    ' 状態管理は削除しない(画面クラス全てのデータを保持しているため)
                    If tbl.Rows.Count > 0 Then
                        drsData = tbl.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

                        For Each drDelete In drsData
                            drDelete.Delete()
                        Next
                    End If

                End If
            Next

            ' Delete only marks rows. AcceptChanges removes them from the tables instead of
            ' leaving them in the Deleted state.
            p_dstData.AcceptChanges()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DeleteCertificationData：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 指定した証書IDのデータを全てのテーブルから復元する
    ''' </summary>
    ''' <param name="p_dstFrom"></param>
    ''' <param name="p_dstTo"></param>
    ''' <param name="p_strCertificationId"></param>
    ''' <remarks></remarks>
    Private Sub CopyCertificationData(ByRef p_dstFrom As System.Data.DataSet, ByRef p_dstTo As System.Data.DataSet, ByVal p_strCertificationId As String)
        Dim drsData() As DataRow
        Dim dtbData As DataTable
        Dim drsSorted() As DataRow
        Dim drImport As DataRow
        Dim intI As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CopyCertificationData：開始")

            ' Source tables are walked by name, so the target must hold a table with each name.
            ' Tables that are empty in the source are skipped, and rows already deleted from the
            ' target stay deleted.
            For Each tbl As DataTable In p_dstFrom.Tables

                If tbl.TableName <> "T_STATE_MANAGE" Then
                    ' 状態管理は復元しない(画面クラス全てのデータを保持しているため)
                    If tbl.Rows.Count > 0 Then
                        drsData = tbl.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

                        ' ImportRow appends at the end, so the whole target table is then copied,
                        ' sorted by CERTIFICATION_ID, cleared and reimported. Example: rows A and
                        ' C followed by a restored B become A, B, C. Row position matters because
                        ' g_intShinseiRowIndex addresses T_SHINSEIINFO by position in both
                        ' DataSets.
                        For Each drImport In drsData
                            p_dstTo.Tables(tbl.TableName).ImportRow(drImport)
                        Next

                        dtbData = p_dstTo.Tables(tbl.TableName).Copy
                        drsSorted = dtbData.Select(Nothing, "CERTIFICATION_ID ASC")

                        p_dstTo.Tables(tbl.TableName).Clear()
                        For intI = 0 To drsSorted.Length - 1
                            p_dstTo.Tables(tbl.TableName).ImportRow(drsSorted(intI))
                        Next
                    End If

                End If
            Next

            p_dstTo.AcceptChanges()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CopyCertificationData：終了")
        End Try

    End Sub
    ''' <summary>ステータスの更新種別を返す</summary>
    ''' <param name="p_strCertificationId">申請データの証書ID</param>
    ''' <param name="p_strApplyKubun">申請データの申請区分</param>
    ''' <remarks>ステータスの更新種別</remarks>
    Private Function getUpdateCertificateStatus(ByVal p_strCertificationId As String, _
                                                ByVal p_strApplyKubun As String) As String

        Dim drsBaseData() As DataRow
        Dim strStatus As String
        Dim strRtnStatus As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getUpdateCertificateStatus：開始")

            ' Works from the original status in g_dstCopy, so saving 02 twice maps 21 to 22 both
            ' times, instead of mapping 22 to 11 on the second save. A base row for the ID must
            ' exist.
            drsBaseData = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            strStatus = drsBaseData(0).Item("CERTIFICATE_STATUS")

            ' Kinds 05, 06 and 07 keep the original status. Any other kind, including 11 and
            ' empty, returns an empty string, and UpdateDataRow writes the result only for 02 and
            ' 03.
            Select Case p_strApplyKubun

                Case "02"               ' 在籍保留
                    ' 21:手帳使用済み:申請中 → 22:手帳使用済み:在籍保留:申請中
                    ' 23:手帳使用済み:満了:申請中 → 24:手帳使用済み:満了:在籍保留:申請中
                    ' 99:手帳未使用:退学:申請中 → 98:手帳未使用:退学:在籍保留:申請中
                    ' 上記以外のステータスの場合は、「11:在籍保留:申請中」に更新する
                    If strStatus = "21" Then
                        strRtnStatus = "22"
                    ElseIf strStatus = "23" Then
                        strRtnStatus = "24"
                    ElseIf strStatus = "99" Then
                        strRtnStatus = "98"
                    Else
                        strRtnStatus = "11"
                    End If

                Case "03"               ' 退学
                    ' 22:手帳使用済み:在籍保留:申請中 → 21:手帳使用済み:申請中
                    ' 24:手帳使用済み:満了:在籍保留:申請中 → 23:手帳使用済み:満了:申請中
                    ' 98:手帳未使用:退学:在籍保留:申請中 → 99:手帳未使用:退学:申請中
                    ' 上記以外のステータスの場合は、「2:申請中」に更新する
                    If strStatus = "22" Then
                        strRtnStatus = "21"
                    ElseIf strStatus = "24" Then
                        strRtnStatus = "23"
                    ElseIf strStatus = "98" Then
                        strRtnStatus = "99"
                    Else
                        strRtnStatus = "2"
                    End If

                Case "05"               ' 改姓名
                    strRtnStatus = strStatus


                Case "06"               ' 消滅
                    strRtnStatus = strStatus

                Case "07"               ' 単位数修正
                    strRtnStatus = strStatus

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getUpdateCertificateStatus：終了")
        End Try

        Return strRtnStatus

    End Function

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>True=正常、False=エラーあり</returns>
    ''' <remarks></remarks>
    Private Function CheckInputData() As Boolean

        Dim strCertificationId As String = ""
        Dim strApplyKbn As String = ""

        ' 支給限度期間(月)
        Dim intSIkyuuGendoKikan As Integer = 0
        Dim intSIkyuuGendoTani As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckInputData：開始")

            ' 証書ID取得
            strCertificationId = CStr(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex).Item("CERTIFICATION_ID"))

            Dim drsBaseData() As DataRow
            Dim drsCopyBaseData() As DataRow

            drsBaseData = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            drsCopyBaseData = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            intSIkyuuGendoKikan = CInt(g_drGendoMaster(0).Item("GENDO_KIKAN"))
            intSIkyuuGendoTani = CInt(g_drGendoMaster(0).Item("GENDO_UNITS"))

            With dgvEdit1.Rows(0)
                ' 申請区分
                With .Cells(1)
                    If CheckSetValue(.Value) Then
                        strApplyKbn = ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(.Value))
                    Else
                        strApplyKbn = ""
                    End If
                End With

                ' 02在籍保留、03退学、07単位数修正(授業料変更あり)の場合
                If strApplyKbn = "02" _
                OrElse strApplyKbn = "03" _
                OrElse (strApplyKbn = "07" AndAlso CheckJugyoryoHenkou(strCertificationId)) Then
                    ' 開始年月 必須チェック
                    With dgvEdit4.Rows(0).Cells(1)
                        If CheckSetValue(.Value) = False Then
                            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                            "開始年月"),
                                                            MessageBoxIcon.Exclamation,
                                                            MessageBoxButtons.OK,
                                                            MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        ' The start month may not precede the record's START_DT and must fall in
                        ' the processing fiscal year. With _intShoriNendo equal to Y, the accepted
                        ' range is Y/04/01 to Y+1/03/31, so the first of April of Y+1 fails the
                        ' last check.
                        If Date.Parse(CStr(.Value)) < Date.Parse(CStr(drsBaseData(0).Item("START_DT"))) Then
                            ' 開始年月が支給開始月より前の場合
                            Dim strStartMonth As String = Format(Date.Parse(CStr(drsBaseData(0).Item("START_DT"))), "yyyy年MM月")

                            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010",
                                                            strStartMonth,
                                                            "開始年月"),
                                                            MessageBoxIcon.Exclamation,
                                                            MessageBoxButtons.OK,
                                                            MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If Date.Parse(CStr(.Value)) < Date.Parse(_intShoriNendo.ToString & "/04/01") Then
                            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_011"),
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxButtons.OK,
                                               MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If Date.Parse(CInt(_intShoriNendo + 1).ToString & "/03/31") < Date.Parse(CStr(.Value)) Then
                            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_011"),
                                               MessageBoxIcon.Exclamation,
                                               MessageBoxButtons.OK,
                                               MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With
                End If

                Select Case strApplyKbn
                    Case "05"
                        ' 05改姓名
                        ' 生徒氏名　必須チェック
                        With dgvEdit1.Rows(0).Cells(3)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "生徒氏名"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            ElseIf Not CheckNameWithFullSpase(CStr(.Value)) Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008",
                                                                "生徒氏名"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' ふりがな 必須チェック
                        With dgvEdit1.Rows(0).Cells(4)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "ふりがな"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            ElseIf Not CheckNameWithFullSpase(CStr(.Value)) Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008",
                                                                "ふりがな"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' 生年月日 必須チェック
                        With dgvEdit1.Rows(0).Cells(5)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "生年月日"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック()
                                If GetAge(Date.Parse(CStr(.Value)), Today) < 0 Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_009",
                                                                    CStr(0)),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If
                            End If
                        End With

                        ' 支給限度期間 必須チェック
                        With dgvEdit3.Rows(0).Cells(6)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "支給限度期間"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 1, intSIkyuuGendoKikan) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "支給限度期間",
                                                                    "1月",
                                                                    CStr(intSIkyuuGendoKikan) & "月"),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If
                            End If
                        End With

                        ' 支給限度単位/全体 必須チェック
                        With dgvEdit3.Rows(0).Cells(8)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "支給限度単位/全体"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 1, intSIkyuuGendoTani) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "支給限度単位/全体",
                                                                    "1",
                                                                    CStr(intSIkyuuGendoTani)),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If
                            End If
                        End With

                        ' Once the ranges pass, any change from the original values still needs
                        ' the user's OK for each of the two fields.
                        If CheckGendoKikanAndTanniChangeValue(strCertificationId) = False Then
                            Return False
                        End If

                    Case "06"
                        ' 06消滅
                        ' 00 在学終了年月 必須チェック
                        With dgvEdit4.Rows(0).Cells(0)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "在学終了年月"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' 受給終了日を取得
                        Dim dtmStartDay As Date = Date.Parse(drsBaseData(0).Item("START_DT").ToString)
                        Dim dtmEndDay As Date = funcGetJukyuEndDate(drsCopyBaseData(0).Item("DATE2").ToString,
                                                                    dtmStartDay,
                                                                    CInt(drsBaseData(0).Item("ZANKIKAN")))

                        ' 開始年月入力チェック
                        With dgvEdit4.Rows(0).Cells(1)
                            ' Kind 06 checks the start month that setDataGridViewStartYm derived
                            ' from the end month; that column is read-only for 06, so only the end
                            ' month is required. An end in March of Y+1 gives a start in April of
                            ' Y+1, beyond fiscal year Y, which passes only when that end month
                            ' equals the computed end date.
                            If Date.Parse(CStr(.Value)) < Date.Parse(CStr(drsBaseData(0).Item("START_DT"))) Then
                                ' 開始年月が支給開始月より前の場合
                                Dim strStartMonth As String = Format(Date.Parse(CStr(drsBaseData(0).Item("START_DT"))), "yyyy年MM月")

                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_010",
                                                                strStartMonth,
                                                                "在学終了年月"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If

                            If Date.Parse(CStr(.Value)) < Date.Parse(_intShoriNendo.ToString & "/04/01") Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_011"),
                                                   MessageBoxIcon.Exclamation,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                            ' 年度末を過ぎていて、在学終了年月が受給終了日でない場合
                            If Date.Parse(CInt(_intShoriNendo + 1).ToString & "/03/31") < Date.Parse(CStr(.Value)) AndAlso
                                (Date.Parse(CStr(dgvEdit4.Rows(0).Cells(0).Value)) <> dtmEndDay) Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_011"),
                                                   MessageBoxIcon.Exclamation,
                                                   MessageBoxButtons.OK,
                                                   MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' 01 入学年月 必須チェック
                        With dgvEdit4.Rows(0).Cells(2)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "入学年月"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' 02 理由　必須チェック
                        With dgvEdit4.Rows(0).Cells(3)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003",
                                                                "理由"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            End If
                        End With

                        ' 03 残支給期間 必須チェック
                        With dgvEdit5.Rows(0).Cells(0)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "残支給期間"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 0, intSIkyuuGendoKikan) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "残支給期間",
                                                                    "0月",
                                                                    CStr(intSIkyuuGendoKikan) & "月"),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If
                            End If
                        End With

                        ' 04 残支給単位 必須チェック
                        With dgvEdit5.Rows(0).Cells(1)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "残支給単位"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 0, intSIkyuuGendoTani) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "残支給単位",
                                                                    "0",
                                                                    CStr(intSIkyuuGendoTani)),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If

                            End If
                        End With

                    Case "07"
                        ' 07単位数修正
                        ' 00 授業料（単位あたり）必須チェック
                        With dgvEdit3.Rows(0).Cells(1)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "授業料（月額）"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 1, 9999999) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "授業料（月額）",
                                                                    "1",
                                                                    "9999999"),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                End If
                            End If
                        End With

                        ' 01 減免額（単位あたり）必須チェック
                        With dgvEdit3.Rows(0).Cells(2)
                            If CheckSetValue(.Value) = False Then
                                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_004",
                                                                "減免額（月額）"),
                                                                MessageBoxIcon.Exclamation,
                                                                MessageBoxButtons.OK,
                                                                MessageBoxDefaultButton.Button1)
                                Return False
                            Else
                                ' 整合性チェック
                                If CheckNumRange(CStr(.Value), 0, 9999999) = False Then
                                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_006",
                                                                    "減免額（月額）",
                                                                    "0",
                                                                    "9999999"),
                                                                    MessageBoxIcon.Exclamation,
                                                                    MessageBoxButtons.OK,
                                                                    MessageBoxDefaultButton.Button1)
                                    Return False
                                Else
                                    With dgvEdit3.Rows(0)
                                        ' 減免額＞授業料の場合エラー
                                        If CDec(.Cells(1).Value) < CDec(.Cells(2).Value) Then
                                            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_012",
                                                                            "減免額（月額）",
                                                                            "授業料（月額）"),
                                                                            MessageBoxIcon.Exclamation,
                                                                            MessageBoxButtons.OK,
                                                                            MessageBoxDefaultButton.Button1)
                                            Return False
                                        End If
                                    End With
                                End If
                            End If
                        End With

                End Select

            End With

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckInputData：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' グループ情報の開始月が範囲内にあるかをチェックする
    ''' </summary>
    ''' <param name="p_strCertificationId">チェックする対象の証書ID</param>
    ''' <returns></returns>
    ''' <remarks>True=正常、False=エラーあり</remarks>
    Private Function CheckAllGroupData(ByVal p_strCertificationId As String) As Boolean

        Dim blnRtn As Boolean = True
        Dim drsBase() As DataRow
        Dim drsBaseBefore() As DataRow
        Dim drsGroup() As DataRow
        Dim intI As Integer
        Dim dtmEndDate As DateTime
        Dim dtmStartDate As Date
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckAllGroupData：開始")

            drsBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            drsBaseBefore = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' Each group row of the ID must have a START_YM that is not before _dtGroupStartYmMin,
            ' not after _dtGroupStartYmMax and not after the benefit end date; a bound equal to
            ' Date.MinValue is not applied. The first violation returns False, and an ID with no
            ' group rows returns True.
            drsGroup = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            For intI = 0 To drsGroup.Length - 1
                With drsGroup(intI)

                    ' 受給終了月を求める
                    dtmStartDate = Date.Parse(drsBase(0).Item("START_DT").ToString)
                    dtmEndDate = funcGetJukyuEndDate(drsBaseBefore(0).Item("DATE2").ToString,
                                                     dtmStartDate,
                                                     CInt(drsBase(0).Item("ZANKIKAN")))

                    If _dtGroupStartYmMin <> Date.MinValue AndAlso Date.Parse(.Item("START_YM").ToString) < _dtGroupStartYmMin Then
                        ' 開始月がグループ開始月の最小より前にある場合
                        blnRtn = False
                        Exit Function
                    End If

                    If _dtGroupStartYmMax <> Date.MinValue AndAlso Date.Parse(.Item("START_YM").ToString) > _dtGroupStartYmMax Then
                        ' 開始月がグループ開始月の最大より後にある場合
                        blnRtn = False
                        Exit Function
                    End If

                    If Date.Parse(.Item("START_YM").ToString) > dtmEndDate Then
                        ' 開始月が受給終了月より後にある場合
                        blnRtn = False
                        Exit Function
                    End If

                End With
            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckAllGroupData：終了")
        End Try

        Return blnRtn

    End Function
    ''' <summary>「支給限度期間」または「支給限度単位」値が変更された場合、警告メッセージ表示　OK　→　継続　NG　→　中止</summary>
    Private Function CheckGendoKikanAndTanniChangeValue(ByVal p_strCertificationId As String) As Boolean
        Dim blnRtn As Boolean = True
        Dim drsBaseBefore() As DataRow
        Dim strPrevius As String = ""
        Dim strCurrent As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckGendoKikanAndTanniChangeValue：開始")

            drsBaseBefore = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' Values are compared as text against the original record in g_dstCopy, so "24"
            ' against "24" raises no prompt. The period prompt comes first, and the units prompt
            ' appears only if the period was accepted or unchanged; Cancel on either returns
            ' False, which makes CheckInputData fail.
            strCurrent = dgvEdit3.Rows(0).Cells(6).Value.ToString
            strPrevius = drsBaseBefore(0).Item("ZANKIKAN").ToString
            If strCurrent <> strPrevius Then
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014",
                                                        "支給限度期間",
                                                        strPrevius & "月",
                                                        strCurrent & "月"),
                                                        MessageBoxIcon.Question,
                                                        MessageBoxButtons.OKCancel,
                                                        MessageBoxDefaultButton.Button2) = vbCancel Then
                    blnRtn = False
                End If
            End If
            If blnRtn Then
                strCurrent = dgvEdit3.Rows(0).Cells(8).Value.ToString
                strPrevius = drsBaseBefore(0).Item("ALL_UNITS").ToString
                If strCurrent <> strPrevius Then
                    If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014",
                                                            "支給限度単位/全体",
                                                            strPrevius & "単位",
                                                            strCurrent & "単位"),
                                                            MessageBoxIcon.Question,
                                                            MessageBoxButtons.OKCancel,
                                                            MessageBoxDefaultButton.Button2) = vbCancel Then
                        blnRtn = False
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckGendoKikanAndTanniChangeValue：終了")
        End Try

        Return blnRtn

    End Function

    ''' <summary>授業料の値が変更されているかチェック</summary>
    ''' <param name="p_strCertificationId">証書ID</param>
    ''' <returns>授業料の値が変わっていれば True</returns>
    Private Function CheckJugyoryoHenkou(ByVal p_strCertificationId As String) As Boolean

        Dim blnRtn As Boolean = False

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckJugyoryoHenkou：開始")

            Dim drsShinseiData() As DataRow
            Dim drsBaseData() As DataRow
            drsShinseiData = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' 開始年月が入力されていれば変更あり
            If CheckSetValue(dgvEdit4.Rows(0).Cells(1).Value) Then
                blnRtn = True
                Return blnRtn
            End If
            ' 授業料（単位あたり）
            ' 減免額（単位あたり）
            drsBaseData = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' 変更された場合
            If dgvEdit3.Rows(0).Cells(1).Value <> drsBaseData(0).Item("CREDIT_UNIT_FEES") Then
                blnRtn = True
            End If
            ' 変更された場合
            If dgvEdit3.Rows(0).Cells(2).Value <> drsBaseData(0).Item("CREDIT_REDUCE_FEES") Then
                blnRtn = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CheckJugyoryoHenkou：終了")
        End Try

        Return blnRtn

    End Function

    ''' <summary>消滅前情報ファイルを取得して申請データをセットする</summary>
    ''' <param name="p_strCertificationId">証書ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setSyoumetsumaeInfo(ByVal p_strCertificationId As String) As Boolean
        Dim drsShinsei() As DataRow
        Dim blnRtn As Boolean = True
        Dim strSearchFile As String = ""
        Dim strFullFilePath As String = ""
        Dim intSearchCount As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setSyoumetsumaeInfo：開始")

            ' 共有フォルダの「\05_変更\」フォルダを確認
            If funcCheckFolder(g_strCsvInputPath) = False Then
                blnRtn = False
                Return blnRtn
            End If
            ' 共有フォルダの「\05_変更\99_取込済みCSV」フォルダを確認
            If funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                blnRtn = False
                Return blnRtn
            End If

            ' 証書IDをファイル名へ設定
            strSearchFile = p_strCertificationId & "_*.csv"

            ' ファイル検索
            ' 共有フォルダに該当ファイルが1件あればそれを使い、無ければ消滅前情報ファイルをコピーする
            If Directory.GetFileSystemEntries(g_strCsvInputPath, strSearchFile).Count = 1 Then
                strFullFilePath = Directory.GetFileSystemEntries(g_strCsvInputPath, strSearchFile)(0)
            ElseIf Directory.GetFileSystemEntries(g_strCsvInputPath, strSearchFile).Count > 1 Then
                ' 複数の変更データがある場合エラーメッセージを出して処理終了
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_018",
                                                p_strCertificationId),
                                                MessageBoxIcon.Exclamation,
                                                MessageBoxButtons.OK,
                                                MessageBoxDefaultButton.Button1)
                blnRtn = False
                Return blnRtn
            Else
                ' 消滅前情報をチェック
                Dim strFolder As String = ""
                Dim strKikanCopyMotoFullPath As String = ""
                Dim strKikanCopyMotoFileName As String = ""

                ' 共有フォルダの「00_生徒情報\99_消滅前情報」に指定された条件のファイルが無ければメッセージを出して処理終了
                ' フォルダ名を設定
                strFolder = IO.Path.Combine(_strConfCsvOutFolder, "00_生徒情報")
                If funcCheckFolder(strFolder) = False Then
                    blnRtn = False
                    Return blnRtn
                End If
                strFolder = IO.Path.Combine(strFolder, "99_消滅前情報")
                If funcCheckFolder(strFolder) = False Then
                    blnRtn = False
                    Return blnRtn
                Else

                    ' 取得した消滅前情報ファイルを「05_変更」フォルダにコピーさせる
                    If Directory.GetFileSystemEntries(strFolder, strSearchFile).Count = 0 Then
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_019",
                                                       p_strCertificationId),
                                                       MessageBoxIcon.Exclamation,
                                                       MessageBoxButtons.OK,
                                                       MessageBoxDefaultButton.Button1)
                        blnRtn = False
                        Return blnRtn
                    Else
                        ' 該当ファイルが複数ある場合は最後のファイルを対象とする
                        Dim intI As Integer = Directory.GetFileSystemEntries(strFolder, strSearchFile).Length - 1
                        strKikanCopyMotoFullPath = Directory.GetFileSystemEntries(strFolder, strSearchFile)(intI)
                        strKikanCopyMotoFileName = Path.GetFileName(strKikanCopyMotoFullPath)
                        ' 取得したファイルをコピー
                        strFullFilePath = Path.Combine(g_strCsvInputPath, strKikanCopyMotoFileName)
                        System.IO.File.Copy(strKikanCopyMotoFullPath, strFullFilePath)
                    End If
                End If

            End If

            ' ファイルのデータを申請データへ書き込み
            If setDataSetFromSyoumetsumaeInfo(p_strCertificationId, strFullFilePath, intSearchCount) Then
                strSearchFile = IO.Path.GetFileName(strFullFilePath)
                ' 申請を上書きする。
                drsShinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                If drsShinsei.Length > 0 Then
                    drsShinsei(0).Item("SETVALUE10") = strSearchFile
                End If
            Else
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_021"),
                                            MessageBoxIcon.Exclamation,
                                            MessageBoxButtons.OK,
                                            MessageBoxDefaultButton.Button1)
                blnRtn = False
                Return blnRtn
            End If
            '消滅が複数回起こっている場合
            If intSearchCount <> getBeforeSyoumetsuCount(p_strCertificationId) Then
                Dim drsBase() As DataRow
                drsBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                drsBase(0).Item("STATUS") = 2
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_022",
                                                p_strCertificationId),
                                                MessageBoxIcon.Exclamation,
                                                MessageBoxButtons.OK,
                                                MessageBoxDefaultButton.Button1)
                blnRtn = False
                Return blnRtn
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setSyoumetsumaeInfo：終了")
        End Try

        Return blnRtn
    End Function
    ''' <summary>
    ''' 直前の消滅前のデータを各テーブルにセットする
    ''' </summary>
    ''' <param name="p_strCertificationId">証書ID</param>
    ''' <param name="p_strFullFilePath">読込ファイル名(フルパス)</param>
    ''' <param name="p_intShinseiCount">見つけた申請データの数(消滅数)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setDataSetFromSyoumetsumaeInfo( _
                        ByVal p_strCertificationId As String, _
                        ByVal p_strFullFilePath As String, _
                        ByRef p_intShinseiCount As Integer) As Boolean

        Dim blnRtn As Boolean = True
        Dim tfpReadFile As Microsoft.VisualBasic.FileIO.TextFieldParser
        Dim strReadLine As String
        Dim strTableName As String = ""
        Dim strColumnName As String = ""

        Dim dicTable As Hashtable = New Hashtable

        Dim strBuf() As String
        Dim typTemp As Type
        Dim decMaxID As Decimal = 0

        Dim drsData() As DataRow

        Dim arrList As ArrayList
        Dim arrRecord() As String

        Dim rowData As DataRow

        Dim intCol As Integer
        Dim intRow As Integer

        Dim intLine As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataSetFromSyoumetsumaeInfo：開始")

            ' ファイルオープン
            tfpReadFile = New Microsoft.VisualBasic.FileIO.TextFieldParser(p_strFullFilePath, Encoding.GetEncoding(932))
            strReadLine = tfpReadFile.ReadLine()

            ' Reading stops at the first empty line or at the end of the file, where ReadLine
            ' returns Nothing, which VB compares as equal to the empty string.
            Do While strReadLine <> ""
                intLine += 1

                ' Each line is checked by chkDoubleQuot1stChar before it is split. A failing line
                ' closes the file and returns False, and the DataSet is untouched because nothing
                ' has been written yet.
                If chkDoubleQuot1stChar(strReadLine, CType(intLine, String), p_strFullFilePath, True) = False Then
                    ' ダブルクォートエラーの場合、処理を中止
                    tfpReadFile.Close()
                    blnRtn = False
                    Return blnRtn
                End If

                strBuf = strReadLine.Split(CType("" & vbTab, Char))

                ' A repeated table name makes Hashtable.Add throw, and a data line before the
                ' first table name finds no list and throws; both cases end in the Catch, which
                ' closes the file.
                If strBuf.Length = 1 Then
                    ' 1項目だけの行はテーブル名
                    arrList = New ArrayList
                    strTableName = strBuf(0)

                    ' テーブルごとのレコードの退避場所
                    dicTable.Add(strTableName, arrList)
                Else
                    ' それ以外の行は項目定義またはデータ
                    ' dicTable(strTableName)へ、行を追加させる
                    CType(dicTable.Item(strTableName), ArrayList).Add(strBuf)
                End If

                strReadLine = tfpReadFile.ReadLine()
            Loop

            ' ROW_ID is read from the current base row before that table is replaced, and it is
            ' given to every imported row of every table. A ROW_ID column in the file, if present,
            ' overwrites it, because the columns are set afterward.
            decMaxID = CType(g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")(0).Item("ROW_ID"), Decimal)


            For Each strKey As String In dicTable.Keys

                ' The application tables in the file are not imported; T_SHINSEIINFO is only
                ' counted at the end. Sections for tables the DataSet does not contain are
                ' ignored.
                If strKey <> "T_SHINSEIINFO" _
                 AndAlso strKey <> "T_SHINSEIINFO_BEF_KINGAKU" Then

                    If g_dstData.Tables.Contains(strKey) = True Then
                        Dim arrNewRows As New ArrayList

                        arrList = CType(dicTable.Item(strKey), ArrayList)

                        ' Row 0 of each section is the header, so a section with only a header
                        ' imports nothing but still deletes the ID's existing rows below.
                        If arrList.Count > 1 Then
                            ' データ登録
                            ' 1行目が項目定義
                            For intRow = 1 To arrList.Count - 1
                                rowData = g_dstData.Tables(strKey).NewRow

                                rowData.Item("ROW_ID") = decMaxID

                                arrRecord = CType(arrList(intRow), String())

                                For intCol = 0 To arrRecord.Length - 1

                                    ' 列名を取得
                                    strColumnName = arrList(0)(intCol).ToString

                                    ' An empty field becomes DBNull. Any other field is converted
                                    ' with Convert.ChangeType to the column's type, so text that
                                    ' does not fit the type, or a header name missing from the
                                    ' table, throws.
                                    If arrRecord(intCol) = "" Then
                                        rowData.Item(strColumnName) = DBNull.Value
                                    Else
                                        typTemp = g_dstData.Tables(strKey).Columns(strColumnName).DataType
                                        rowData.Item(strColumnName) = Convert.ChangeType(arrRecord(intCol), typTemp)
                                    End If
                                Next

                                arrNewRows.Add(rowData)
                            Next
                        End If

                        ' 同一証書IDのデータをdsDataから削除する
                        drsData = g_dstData.Tables(strKey).Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

                        For Each drDelete As DataRow In drsData
                            drDelete.Delete()
                        Next

                        g_dstData.Tables(strKey).AcceptChanges()

                        For Each drNew As DataRow In arrNewRows
                            g_dstData.Tables(strKey).Rows.Add(drNew)
                        Next

                        g_dstData.Tables(strKey).AcceptChanges()
                    End If
                End If
            Next
            ' ファイルクローズ
            tfpReadFile.Close()
            ' The header line is not counted, so a T_SHINSEIINFO section with a header and 3
            ' records gives 3. A file without that section throws here.
            p_intShinseiCount = (CType(dicTable.Item("T_SHINSEIINFO"), ArrayList).Count - 1)

        Catch ex As Exception
            If tfpReadFile IsNot Nothing Then tfpReadFile.Close()
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataSetFromSyoumetsumaeInfo：終了")
        End Try

        Return blnRtn
    End Function
    ''' <summary>
    ''' 申請情報から消滅の開始月を取得
    ''' </summary>
    ''' <param name="p_strCertificationId"></param>
    ''' <returns></returns>
    Private Function getSyoumetsuStartYm(ByVal p_strCertificationId As String) As DateTime

        Dim dt As DataTable
        ' Opens the school database file, reads START_YM of the latest kind 06 application for the
        ' ID, and returns the first day of that month through funcStMonthFirst. With no such
        ' application the result has no row, and Rows(0) throws.
        Using db As New clsDBCommon
            Try
                dt = New DataTable
                db.Open(g_strSchoolFile)
                db.Fill(CreateSQL_SelectShinseiInfo_GetSyoumetsuStartYm(p_strCertificationId), dt)
                Return clsCommon.funcStMonthFirst(CDate(dt.Rows(0)("START_YM")))
            Catch ex As Exception
                Throw ex
            Finally
                db.Close()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' 申請情報から、指定された証書IDの消滅回数を探す
    ''' </summary>
    ''' <param name="p_strCertificationId"></param>
    ''' <returns></returns>
    Private Function getBeforeSyoumetsuCount(ByVal p_strCertificationId As String) As Integer

        Dim dt As DataTable
        ' Counts the ID's applications whose SERIAL_NUMBER is below that of its latest kind 06
        ' application. Serials 1, 2 and 3, with 3 the latest 06, give 2; with no kind 06
        ' application the comparison against NULL matches nothing, and the count is 0.
        Using db As New clsDBCommon
            Try
                dt = New DataTable
                db.Open(g_strSchoolFile)
                db.Fill(CreateSQL_SelectShinseiInfo_GetBeforeSyoumetsuCount(p_strCertificationId), dt)
                Return CInt(dt.Rows(0)("COUNT"))
            Catch ex As Exception
                Throw ex
            Finally
                db.Close()
            End Try
        End Using
    End Function
    ''' <summary>月額台帳状態、月額台帳明細、月額台帳単位、月額台帳停止情報を作成する</summary>
    ''' <param name="p_intShinseiRowIndex">処理を行った行インデックス</param>
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)

        ' Recalculates the monthly ledger for the ID of the given application row from the edited
        ' base record. It derives the start, stop and end dates, builds the state, surcharge and
        ' stop hashtables, computes the group, unit and detail tables, writes the amounts to the
        ' base row, then replaces the ID's rows in the ledger tables and commits everything.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：開始")

            With g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
                Dim strCertificationId As String = .Item("CERTIFICATION_ID").ToString
                Dim drsJKSDaityoBase() As DataRow
                Dim drsCopyBase() As DataRow
                drsJKSDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                drsCopyBase = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                ' This ROW_ID is stamped onto every rebuilt state, detail, unit and stop row, so
                ' they stay tied to the current base row.
                Dim strRowID As String = drsJKSDaityoBase(0).Item("ROW_ID").ToString

                ' 対象証書IDのグループデータを格納
                Dim dstDataOrver As DataSet = g_dstData.Copy()

                ' 一回クリア
                dstDataOrver.Tables("T_GROUP_INFO").Clear()
                Dim drsBackup As DataRow()
                drsBackup = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                For intI As Integer = 0 To drsBackup.Length - 1
                    dstDataOrver.Tables("T_GROUP_INFO").ImportRow(drsBackup(intI))
                Next

                ' APPLY_KUBUN was written by UpdateDataRow just before this call, so this is the
                ' kind just saved.
                Dim strShinseiApplyKbn As String = .Item("APPLY_KUBUN")

                Dim dtmJukyuEndDate As Date

                Dim dtmBaseStartDate As Date     ' 支給開始月
                Dim intBaseZankikan As Integer       ' 残りの支給期間
                Dim dtmShinseiteishiDate As Date     ' 停止年月

                Dim dtmShinseiStartDate As Date


                ' The original DATE2 from g_dstCopy is combined with the current START_DT and
                ' ZANKIKAN to get the benefit end date, as in CheckInputData and
                ' CheckAllGroupData.
                dtmBaseStartDate = CDate(drsJKSDaityoBase(0).Item("START_DT"))
                intBaseZankikan = CInt(drsJKSDaityoBase(0).Item("ZANKIKAN"))
                dtmJukyuEndDate = funcGetJukyuEndDate(drsCopyBase(0).Item("DATE2").ToString, dtmBaseStartDate, intBaseZankikan)

                ' 授業料減免額変更の場合
                Dim blnSetTeisiman As Boolean = False
                If strShinseiApplyKbn = "07" Then
                    blnSetTeisiman = CheckJugyoryoHenkou(strCertificationId)
                End If

                If strShinseiApplyKbn = "05" OrElse (strShinseiApplyKbn = "07" AndAlso Not (blnSetTeisiman)) Then
                    ' 改姓名と授業料減免額変更なしの場合、開始月は変更前の値を引き継ぐ。
                    dtmShinseiStartDate = dtmBaseStartDate
                Else
                    ' For 02, 03, 06, and 07 with a fee change, START_YM on the application row
                    ' must be set, because CDate on an empty value throws.
                    dtmShinseiStartDate = CDate(.Item("START_YM"))
                End If
                ' 停止期間月数の範囲内で停止年月を求める
                dtmShinseiteishiDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dtmShinseiStartDate)
                ' 停止年月は年度最終月のため、年度最終月に更新
                dtmShinseiteishiDate = funcGetNendFinalDate(dtmShinseiteishiDate)

                ' 現在の基本情報から授業料情報などを抽出
                Dim intBaseTuuzyouJugyouryou As Decimal
                Dim intBaseTuuzyouGengaku As Decimal
                Dim intTuuzyouJugyouryou As Decimal
                Dim intTuuzyouGengaku As Decimal
                Dim intGendogaku As Decimal
                ' The original fees come from g_dstCopy and the current fees from the working base
                ' row; both pairs are passed on, together with blnSetTeisiman.
                intTuuzyouJugyouryou = drsCopyBase(0).Item("CREDIT_UNIT_FEES")
                intTuuzyouGengaku = drsCopyBase(0).Item("CREDIT_REDUCE_FEES")
                intBaseTuuzyouJugyouryou = drsJKSDaityoBase(0).Item("CREDIT_UNIT_FEES")
                intBaseTuuzyouGengaku = drsJKSDaityoBase(0).Item("CREDIT_REDUCE_FEES")
                intGendogaku = CType(g_strGendogaku, Decimal)

                ' The three hashtables are built from the school database file for this ID. They
                ' are keyed by year, with each value indexed by month 1 to 12, which is how the
                ' rebuild loops below read them.
                Dim hstJKSDaityoState As Hashtable = funcCreateJKSDaityoState(g_strSchoolFile, strCertificationId)      ' 月額台帳状態
                Dim hstJKSDaityoKasan As Hashtable = funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationId)       ' 月額台帳加算
                Dim hstJKSDaityoTeishi As Hashtable = funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationId)     ' 月額台帳停止情報

                ' 変更用の受給終了日を求める
                Dim dtmJukyuEndDateForHenkou As DateTime
                dtmJukyuEndDateForHenkou = funcGetJukyuEndDateForHenkou(dtmBaseStartDate, dtmJukyuEndDate, dtmShinseiStartDate, CStr(intBaseZankikan), strShinseiApplyKbn, hstJKSDaityoTeishi)

                ' DATE2 is rewritten only for kinds 03 and 05.
                If strShinseiApplyKbn = "03" OrElse strShinseiApplyKbn = "05" Then
                    drsJKSDaityoBase(0).Item("DATE2") = dtmJukyuEndDateForHenkou
                End If

                ' 在籍保留、退学の場合、停止情報を更新
                If strShinseiApplyKbn = "02" Then
                    funcModJKSDaityoTeishiForHenkou(dtmBaseStartDate, dtmShinseiteishiDate, dtmShinseiStartDate, strShinseiApplyKbn, hstJKSDaityoTeishi)
                ElseIf strShinseiApplyKbn = "03" Then                    ' 退学の場合
                    funcModJKSDaityoTeishiForHenkou(dtmBaseStartDate, dtmJukyuEndDateForHenkou, dtmShinseiStartDate, strShinseiApplyKbn, hstJKSDaityoTeishi)
                End If

                ' 月額台帳状態を更新
                If strShinseiApplyKbn = "02" Then
                    funcModJKSDaityoStateForHenkou(dtmBaseStartDate, dtmShinseiteishiDate, dtmShinseiStartDate, strShinseiApplyKbn, hstJKSDaityoState, hstJKSDaityoKasan, hstJKSDaityoTeishi)
                ElseIf strShinseiApplyKbn = "06" Then
                    ' 消滅の場合
                    funcModJKSDaityoStateForHenkou(dtmBaseStartDate, dtmJukyuEndDate, dtmShinseiStartDate, strShinseiApplyKbn, hstJKSDaityoState, hstJKSDaityoKasan, hstJKSDaityoTeishi)
                Else
                    funcModJKSDaityoStateForHenkou(dtmBaseStartDate, dtmJukyuEndDateForHenkou, dtmShinseiStartDate, strShinseiApplyKbn, hstJKSDaityoState, hstJKSDaityoKasan, hstJKSDaityoTeishi)
                End If

                Dim hstShinseiInfoBefKin As Hashtable = New Hashtable
                Dim hstShinseiInfoCopy As Hashtable = New Hashtable

                ' Fills hstShinseiInfoBefKin and hstShinseiInfoCopy, which are then passed to the
                ' unit calculation.
                funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationId, dtmBaseStartDate, dtmJukyuEndDateForHenkou, dtmShinseiStartDate, intTuuzyouJugyouryou, intTuuzyouGengaku, intBaseTuuzyouJugyouryou, intBaseTuuzyouGengaku, blnSetTeisiman, hstShinseiInfoBefKin, hstShinseiInfoCopy)
                ' グループ情報
                Dim tblNewGroup As DataTable = funcCalcGroup(intBaseTuuzyouJugyouryou, intBaseTuuzyouGengaku, CDec(g_drGendoMaster(0).Item("UNIT_GENDO").ToString), CInt(drsJKSDaityoBase(0).Item("ALL_UNITS")), CInt(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), dstDataOrver.Tables("T_GROUP_INFO"))

                ' 単位
                Dim tblNewUnit As DataTable = funcCalcJKSDaityoUnitsForHenkou(g_dstData.Tables("T_JKSDAITYO_UNITS"), tblNewGroup, hstJKSDaityoState, hstJKSDaityoTeishi, hstJKSDaityoKasan, dtmBaseStartDate, dtmJukyuEndDateForHenkou, CDec(g_drGendoMaster(0).Item("UNIT_GENDO").ToString), CInt(drsJKSDaityoBase(0).Item("ALL_UNITS")), CInt(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), hstShinseiInfoBefKin, hstShinseiInfoCopy)

                ' 月額台帳明細
                Dim tblNewDetail As DataTable
                tblNewDetail = funcCalcJKSDaityoDetail_TaniForHenkou(g_dstData.Tables("T_JKSDAITYO_DETAIL"), tblNewUnit, hstJKSDaityoState, hstJKSDaityoTeishi, hstJKSDaityoKasan, dtmBaseStartDate, dtmJukyuEndDateForHenkou, strCertificationId)

                Dim intCalSikyuGetGaku As Decimal
                ' 金額系
                intCalSikyuGetGaku = funcGetSikyuGetsugaku(dtmShinseiStartDate, tblNewDetail, 1)
                Dim intCalSikyuGetGenmen As Decimal
                intCalSikyuGetGenmen = funcGetSikyuGetsugaku(dtmShinseiStartDate, tblNewDetail, 2)

                drsJKSDaityoBase(0).Item("FEES") = intCalSikyuGetGaku
                drsJKSDaityoBase(0).Item("REDUCE_AMOUNT") = intCalSikyuGetGenmen
                Dim intCalTuzyo As Decimal
                Dim intCalTeisi As Decimal
                Dim intCalKasan As Decimal
                If intBaseTuuzyouJugyouryou >= intBaseTuuzyouGengaku Then
                    intCalTuzyo = funcGetSikyuGetsugaku(dtmShinseiStartDate, tblNewDetail, 3)
                    drsJKSDaityoBase(0).Item("PLAN_BASE_AMOUNT") = intCalTuzyo
                    intCalKasan = funcGetSikyuGetsugaku(dtmShinseiStartDate, tblNewDetail, 4)
                    drsJKSDaityoBase(0).Item("PLAN_ADD_AMOUNT") = intCalKasan
                    intCalTeisi = funcGetSikyuGetsugaku(dtmShinseiStartDate, tblNewDetail, 5)
                    drsJKSDaityoBase(0).Item("PLAN_PAY_AMOUNT") = intCalTeisi
                Else
                    drsJKSDaityoBase(0).Item("PLAN_BASE_AMOUNT") = 0
                    drsJKSDaityoBase(0).Item("PLAN_ADD_AMOUNT") = 0
                    drsJKSDaityoBase(0).Item("PLAN_PAY_AMOUNT") = 0
                End If


                ' 月額台帳状態、月額台帳明細、月額台帳単位、月額台帳停止情報を生成する
                Dim dr As DataRow

                ' 月額台帳状態
                For Each dr In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                    ' クリア
                    dr.Delete()
                Next

                ' 月額台帳明細
                For Each dr In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                    ' クリア
                    dr.Delete()
                Next

                ' 月額台帳単位
                For Each dr In g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                    ' クリア
                    dr.Delete()
                Next

                ' 月額台帳停止情報
                For Each dr In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                    ' クリア
                    dr.Delete()
                Next

                ' 月額台帳状態
                Dim drLoop As DataRow
                Dim intYear As Integer
                ' One state row is created per year key, with JUKYU_STATE_1 to JUKYU_STATE_12
                ' taken from the month entries and the ROW_ID and ID added.
                For Each intYear In hstJKSDaityoState.Keys

                    drLoop = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow()

                    ' キー項目
                    drLoop.Item("TARGET_YEAR") = intYear

                    For intMonth = 1 To 12
                        ' 月額台帳状態
                        drLoop.Item("JUKYU_STATE_" & intMonth.ToString) = hstJKSDaityoState.Item(intYear)(intMonth)
                    Next

                    ' 全てに持たせる
                    drLoop.Item("ROW_ID") = strRowID
                    drLoop.Item("CERTIFICATION_ID") = strCertificationId

                    g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drLoop)
                Next

                For intI As Integer = 0 To tblNewDetail.Rows.Count - 1
                    tblNewDetail.Rows(intI).Item("CERTIFICATION_ID") = strCertificationId
                    tblNewDetail.Rows(intI).Item("ROW_ID") = strRowID
                    g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(tblNewDetail.Rows(intI))
                Next

 

                ' Group rows are replaced only when the ID already has some, so an ID without
                ' groups gets none from tblNewGroup.
                Dim drsGroupInfo As DataRow() = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                If drsGroupInfo.Length <> 0 Then
                    ' 更新

                    ' グループ情報
                    Dim drLoop2 As DataRow
                    For Each drLoop2 In g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                        ' クリア
                        drLoop2.Delete()
                    Next
                    ' データ登録
                    For intI = 0 To tblNewGroup.Rows.Count - 1
                        g_dstData.Tables("T_GROUP_INFO").ImportRow(tblNewGroup.Rows(intI))
                    Next
                End If

                ' 単位
                For intI = 0 To tblNewUnit.Rows.Count - 1
                    tblNewUnit.Rows(intI).Item("CERTIFICATION_ID") = strCertificationId
                    tblNewUnit.Rows(intI).Item("ROW_ID") = strRowID
                    g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(tblNewUnit.Rows(intI))
                Next

                Dim intRegistUnit As Integer = 0
                Dim intRisyuUnit As Integer = 0
                Dim intRisyuuKikan As Integer = 0

                ' Totals come from the group rows now in the table: RUISEKI_UNITS is the sum of
                ' CREDIT_REGISTER_UNITS, and the base CREDIT_REGISTER_UNITS is the sum of UNITS.
                ' Groups with registered units 10 and 6 and units 12 and 8 give 16 and 20. Without
                ' groups, both register fields are set to empty text.
                drsGroupInfo = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                For intI = 0 To drsGroupInfo.Count - 1
                    intRegistUnit = CType((CType(intRegistUnit, Integer) + drsGroupInfo(intI).Item("CREDIT_REGISTER_UNITS")), Integer)
                    intRisyuUnit = CType((CType(intRisyuUnit, Integer) + drsGroupInfo(intI).Item("UNITS")), Integer)
                Next
                intRisyuuKikan = funcCalcRisyuuKikan(tblNewDetail)

                drsJKSDaityoBase(0).Item("RUISEKI_UNITS") = intRegistUnit
                If drsGroupInfo.Count = 0 Then
                    drsJKSDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = ""
                    drsJKSDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = ""
                Else
                    drsJKSDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = intRisyuUnit
                    drsJKSDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = intRisyuuKikan
                End If

                ' 月額台帳停止情報
                For Each intYear In hstJKSDaityoTeishi.Keys

                    drLoop = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow()

                    ' キー項目
                    drLoop.Item("TARGET_YEAR") = intYear

                    For intMonth = 1 To 12
                        ' 月額台帳停止情報
                        drLoop.Item("TEISHI_FLG_" & intMonth.ToString) = hstJKSDaityoTeishi.Item(intYear)(intMonth)
                    Next

                    ' 全てに持たせる
                    drLoop.Item("ROW_ID") = strRowID
                    drLoop.Item("CERTIFICATION_ID") = strCertificationId

                    g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drLoop)
                Next

                ' Committing removes the rows marked deleted and marks every change in g_dstData
                ' as unchanged, including the edits made by UpdateDataRow.
                g_dstData.AcceptChanges()

            End With

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：終了")
        End Try
    End Sub
    ''' <summary>
    ''' 申請情報から消滅の開始年月を取得するSQLを作成する
    ''' </summary>
    ''' <param name="p_strCertificationId">証書ID</param>
    ''' <returns>出力</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_GetSyoumetsuStartYm(ByVal p_strCertificationId As String) As String
        Dim strRtnSQL As String

        Try
            Dim strSQL As StringBuilder
            strSQL = New StringBuilder

            ' 単一引用符をエスケープする
            Dim strId As String = Replace(p_strCertificationId, "'", "''")

            strSQL.AppendLine(" SELECT  START_YM")
            strSQL.AppendLine(" FROM    T_SHINSEIINFO")
            ' Selects START_YM of the row whose SERIAL_NUMBER is the largest among the ID's kind
            ' 06 rows; if several rows share that number, several rows come back and the caller
            ' uses the first.
            strSQL.AppendLine(" WHERE   CERTIFICATION_ID = '" & strId & "'")
            strSQL.AppendLine(" AND     SERIAL_NUMBER = ")
            strSQL.AppendLine(" (")
            strSQL.AppendLine("     SELECT  max( SERIAL_NUMBER )")
            strSQL.AppendLine("     FROM    T_SHINSEIINFO")
            strSQL.AppendLine("     WHERE   CERTIFICATION_ID = '" & strId & "'")
            strSQL.AppendLine("     AND     APPLY_KUBUN = '06'")
            strSQL.AppendLine(" )")

            strRtnSQL = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strRtnSQL

    End Function

    ''' <summary>
    ''' 申請情報から指定された証書IDの消滅回数を探すSQLを作成する
    ''' </summary>
    ''' <param name="p_strCertificationId">証書ID</param>
    ''' <returns>出力</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_GetBeforeSyoumetsuCount(ByVal p_strCertificationId As String) As String
        Dim strRtnSQL As String

        Try
            Dim strSQL As StringBuilder
            strSQL = New StringBuilder

            ' 単一引用符をエスケープする
            Dim strId As String = Replace(p_strCertificationId, "'", "''")

            strSQL.AppendLine(" SELECT  COUNT(*) AS COUNT")
            strSQL.AppendLine(" FROM    T_SHINSEIINFO")
            strSQL.AppendLine(" WHERE   CERTIFICATION_ID = '" & strId & "'")
            ' Strictly less than leaves the latest kind 06 application itself out of the count.
            strSQL.AppendLine(" AND     SERIAL_NUMBER < ")
            strSQL.AppendLine(" (")
            strSQL.AppendLine("     SELECT  max( SERIAL_NUMBER )")
            strSQL.AppendLine("     FROM    T_SHINSEIINFO")
            strSQL.AppendLine("     WHERE   CERTIFICATION_ID = '" & strId & "'")
            strSQL.AppendLine("     AND     APPLY_KUBUN = '06'")
            strSQL.AppendLine(" )")

            strRtnSQL = strSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strRtnSQL
    End Function
End Class
