' Edits one credit-system sudden-household-change (家計急変) record at a time from a DataSet the
' caller passes in, spreading the record over seven single-row grids and a "no application" check
' box. The constructor loads the income-limit master, builds the grids and shows the row at the
' given index. Each Decide button validates with chkDgvAllVal, writes back with updateDataRow,
' which runs CalcData and setStatus, and then reloads a row with setDataGridView. Cell and
' check-box events keep the certification result, its reason, the income fields and the addition
' division consistent through setCellValidated, which a re-entry flag guards. T_JKSDAITYO_BASE and
' T_JKSDAITYO_SYUNYU are read at the same row index, so their rows must stay aligned position for
' position.
Option Explicit On
Imports System.Text
Imports KSS3.DBCommon.Logic

Public Class frmPRRA020002
    ''' <summary>
    ''' FRM_ID is the key for every GetMessage lookup on this screen except the byte-count message,
    ''' and it appears in every trace log line together with FRM_NAME.
    ''' </summary>
    Private Const FRM_ID As String = "frmPRRA020002"
    Private Const FRM_NAME As String = "支給資格審査（単位制）詳細情報変更画面"

    '課程
    Private Const C_CATEGORY_COURSE As String = "課程"
    '学校種別
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    '所得制限・加算の区分
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    '所得確認
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    ''' <summary>
    ''' Code-master category for both guardian income-confirmation combo columns and for converting
    ''' their display names back to codes in updateDataRow. setCellValidated and chkDgvAllVal pass
    ''' the same text as a literal, so changing the value here alone would split those lookups.
    ''' </summary>
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    '認定可否
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"

    Private Const C_CODE_2 As String = "2"

    '申請しない人（希望しない人）
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"


    '家計急変_収入
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    '家計急変_基本
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    '家計急変_支給状況
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    '家計急変_加算額
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    '家計急変_内訳
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    '単位情報
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"
    '家計急変_単位情報
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"

    ''' <summary>
    ''' Holds the caller's DataSet object, not a copy, because DataSet is a reference type. Every
    ''' write from updateDataRow and CalcData lands in the caller's object, including writes made
    ''' before the user later closes with btnClose.
    ''' </summary>
    Private dtSet As New DataSet
    ''' <summary>
    ''' Position of the shown record in T_JKSDAITYO_BASE, reused unchanged as the position in
    ''' T_JKSDAITYO_SYUNYU. The navigation handlers keep it between 0 and the last BASE row.
    ''' </summary>
    Private dtIndex As Integer
    ''' <summary>
    ''' Only row 0 of the master result is read: UNIT_GENDO and YEAR_GENDO_UNITS are shown in
    ''' dgvEdit3 and passed to funcCalcGroup. An empty result makes any drGendoMaster(0) access
    ''' throw.
    ''' </summary>
    Private drGendoMaster() As DataRow
    ''' <summary>
    ''' MONTH_GENDO of master row 0 as text. CalcData converts it to Decimal, so a non-numeric value
    ''' fails there.
    ''' </summary>
    Private strGendogaku As String = ""
    ''' <summary>
    ''' setCellValidated writes cells of dgvEdit4, dgvEdit5 and dgvEdit6, and those writes raise
    ''' CellValueChanged handlers that call setCellValidated again. This flag makes the nested calls
    ''' return at once, and it is cleared in setCellValidated's Finally.
    ''' </summary>
    Private blnCellValidating As Boolean = False  'setCellValidated 実行中

    ''' <summary>
    ''' Built once, when the form instance is created, from the config folder, a backslash, then the
    ''' prefecture code, school type and school code joined and followed by ".db". Later changes to
    ''' those clsDefine values are not seen by chkExistDBData, which opens this path.
    ''' </summary>
    Private strSchoolFile As Object = clsDefine._strConfDbFolder & "\" & _
                                      String.Format("{0}{1}{2}.db", _
                                                    clsDefine._strTDFKCode, _
                                                    clsDefine._strSchoolShu, _
                                                    clsDefine._strSchoolCode)
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByRef dstUser As DataSet, ByVal iRowIndex As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]New：開始", Nothing)

            ' InitializeComponent must run before any grid is touched. The master rows must be
            ' loaded before setDataGridView, because dgvEdit3 shows UNIT_GENDO and
            ' YEAR_GENDO_UNITS from master row 0.
            Me.InitializeComponent()

            ' iRowIndex must be a valid row in both BASE and SYUNYU. Otherwise setDataGridView
            ' throws and reports the error through its own Catch, leaving the grids empty.
            dtSet = dstUser
            dtIndex = iRowIndex

            '県マスタから所得制限額を取得する
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' If the master returns no rows, this line throws. subInit, setDataGridView and
            ' setCellValidated are then all skipped, and the Catch reports the error, so the form
            ' opens without data.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString()

            '画面初期化
            Call subInit()

            'DataGridView設定
            Call setDataGridView()
            ' Runs after the grids are filled because it reads the start month in dgvEdit3 and the
            ' confirmations in dgvEdit5. Passing True applies the read-only rules but skips the
            ' addition-division recalculation, so the stored KASAN_KBN is shown as loaded.
            Call setCellValidated(True)

        Catch ex As Exception
            ' The exception is reported here and the constructor still returns normally, so the
            ' caller receives a form object even when initialisation failed partway.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                "[" & FRM_ID & "][" & FRM_NAME & "]New：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 画面Load処理です
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    Private Sub frmPRRA010002_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]frmPRRA010002_Load：開始", Nothing)

            ' The handler only writes trace entries. Return leaves the Try, and the Finally still
            ' writes the end entry.
            Return

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                "[" & FRM_ID & "][" & FRM_NAME & "]frmPRRA010002_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 反映して次への処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click
        Try
            ' Validates, writes the shown record back, then moves to the next BASE row.
            ' subScreenProgress(Me, 1) here and (Me, 2) in the Finally bracket the work, so every
            ' early Return below still restores the screen state.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始", Nothing)

            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 1)

            'ValidatedしていないDataGridView
            '全項目チェック
            If Not chkDgvAllVal() Then
                ' Returning before updateDataRow leaves both the DataSet and dtIndex untouched, so
                ' the user stays on the same record with the entered values still in the grids.
                Return
            End If

            'TextBoxのいずれかが未入力の状態
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Return
            End If

            '現在のDataTableの更新
            Call updateDataRow()

            '次へ
            dtIndex = dtIndex + 1

            ' The bound check comes after the write-back, so pressing this on the last record
            ' still saves it. Example: with 5 BASE rows at index 4, dtIndex becomes 5, is restored
            ' to 4, and the grids are not reloaded.
            If dtIndex > dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 Then
                dtIndex = dtIndex - 1
                Return
            End If

            'DataGridView設定
            Call setDataGridView()
            ' Reapplies the read-only state for the newly loaded record without recomputing its
            ' addition division, matching the constructor's initial call.
            Call setCellValidated(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 反映して戻る処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnDecideFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideFront.Click
        Try
            ' Same validation and write-back as the forward handler, then moves to the previous
            ' BASE row.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始", Nothing)

            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 1)

            'ValidatedしていないDataGridView
            '全項目チェック
            If Not chkDgvAllVal() Then
                Return
            End If

            'TextBoxのいずれかが未入力の状態
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Return
            End If

            '現在のDataTableの更新
            Call updateDataRow()

            '前へ
            dtIndex = dtIndex - 1

            ' On the first record, dtIndex goes from 0 to -1 and is clamped back to 0 without
            ' reloading. The record has already been written back by updateDataRow above.
            If dtIndex < 0 Then
                dtIndex = 0
                Return
            End If

            'DataGridView設定
            Call setDataGridView()
            Call setCellValidated(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 反映してフォームを閉じる処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            ' Same checks and write-back as the navigation handlers, then the form closes instead
            ' of moving to another record.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始", Nothing)

            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 1)

            'ValidatedしていないDataGridView
            '全項目チェック
            If Not chkDgvAllVal() Then
                Return
            End If

            'TextBoxのいずれかが未入力の状態
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Return
            End If

            'DataTableの更新
            Call updateDataRow()

            '閉
            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            ' Reached only after validation and write-back have both run. Any failed check returns
            ' earlier and keeps the form open with the user's input.
            Me.Close()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '画面進捗状況を表示する
            Call clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じる処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Closes without calling updateDataRow, so edits to the shown record are discarded.
            ' Records already written back by earlier navigation stay changed in the shared
            ' DataSet.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            'メッセージ表示(MSG_001=閉じると、入力した情報がリセットされます。よろしいですか？)
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' The question dialog defaults to its second button (Cancel), so pressing Enter
                ' keeps the form open.
                Me.Close()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub

#Region "DataGridViewＤＢエラー"
    ''' <summary>
    ''' DataGridView：DBエラー発生時の処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_DataError(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
            Handles dgvEdit4.DataError, _
                    dgvEdit5.DataError, _
                    dgvEdit6.DataError
        ' Raised for dgvEdit4, dgvEdit5 and dgvEdit6 when the grid reports a data error, for
        ' example text that the column's ValueType (set in subInit) cannot take.
        Try
            Dim dgvEdit As DataGridView = DirectCast(sender, DataGridView)
            Dim coltype As Type = dgvEdit.Columns(e.ColumnIndex).ValueType
            Dim MSG_VAR As String = ""
            If e.Exception IsNot Nothing Then
                ' Chooses the hint inserted into MSG_002 from the column type: Integer columns ask
                ' for an integer, DateTime columns ask for a date format, and any other type
                ' leaves the placeholder empty.
                Select Case coltype
                    Case GetType(Integer)
                        MSG_VAR = "整数値で入力してください。"
                    Case GetType(DateTime)
                        MSG_VAR = "日付形式で入力してください。"
                    Case Else
                End Select
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                    "MSG_002", _
                                                                    MSG_VAR, "", ""), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                ' CancelEdit puts back the cell's previous value and e.Cancel stops the grid's own
                ' error handling, so the unparseable text is neither kept nor committed.
                dgvEdit.CancelEdit()
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "DataGridViewセル入力チェック"
#Region "CellValidating"
    ''' <summary>
    ''' DataGridView：入力のある列（必須入力を除く）が数字１～９のみで構成されているかチェックする
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit5_CellValidating(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) _
            Handles dgvEdit5.CellValidating
        ' The header row (-1) is excluded. Only the four guardian tax-amount columns 1, 2, 4 and 5
        ' are checked.
        If e.RowIndex > -1 Then
            If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Or e.ColumnIndex = 4 Or e.ColumnIndex = 5 Then
                ' The Format is "" only while a cell is in plain-number form: CellBeginEdit clears
                ' it and CellEndEdit sets "C0" back for acceptable values. A cell leaving focus
                ' while still in currency form would present formatted text, so it is not checked.
                If dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format = "" Then
                    Dim _dgv As DataGridView = DirectCast(sender, DataGridView)
                    Dim _err_60 As Boolean = Not clsCommon.CheckSetValue(e.FormattedValue)
                    Dim _err_61 As Boolean = clsCommon.CheckSetValue(e.FormattedValue) AndAlso _
                        clsCommon.CheckNumRange(e.FormattedValue, 0, 9999999)

                    ' Empty input or a value that CheckNumRange accepts for 0 to 9999999 passes.
                    ' For example, "" and "1200" pass, while "-5" and "10000000" show the integer
                    ' warning.
                    If _err_60 Or _err_61 Then
                        Return
                    End If

                    'メッセージ表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", ""), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    ' Reverts the cell to its last committed value. e.Cancel keeps focus in the
                    ' cell so the user must correct it before moving on.
                    _dgv.CancelEdit()
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
#End Region
#End Region

#Region "DataGridViewValueChanged"
    ''' <summary>
    ''' DataGridView：保護者の所得確認・所得割額が変更された場合の処理
    ''' 所得確認が「未提出（書類不備）」の場合は認定可否を「不可」に設定する
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit5_CellValueChanged(ByVal sender As Object, _
                                          ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles dgvEdit5.CellValueChanged
        Try
            If e.RowIndex > -1 Then
                ' For tax-amount columns, the editable-state and total refresh runs only when the
                ' new value is empty or within 0 to 9999999. Out-of-range values wait for
                ' validation instead.
                If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Or e.ColumnIndex = 4 Or e.ColumnIndex = 5 Then
                    Dim _err_60 As Boolean = Not clsCommon.CheckSetValue(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
                    Dim _err_61 As Boolean = clsCommon.CheckSetValue(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso _
                        clsCommon.CheckNumRange(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, 0, 9999999)

                    If _err_60 Or _err_61 Then
                        Call setCellValidated(False)
                    End If
                Else
                    ' The remaining columns, 0 and 3, are the income-confirmation combos. Changing
                    ' one re-decides which tax columns are editable and, with both set, recomputes
                    ' the addition division.
                    Call setCellValidated(False)
                End If
            End If

            '申請しない人でない場合
            If Not chkShinseiShinaiHito.Checked Then
                ' Checked after every dgvEdit5 value change, not only changes to the confirmation
                ' columns, while "no application" is off. Either guardian marked "未提出（書類不備）"
                ' forces 不可, and the reason is filled only when empty, so a reason the user typed
                ' is kept.
                If Not dgvEdit5.Item(0, 0).Value = "" AndAlso dgvEdit5.Item(0, 0).Value = "未提出（書類不備）" Then

                    dgvEdit4.Item(0, 0).Value = "不可"

                    If Not clsCommon.CheckSetValue(dgvEdit4.Item(1, 0).Value) Then
                        dgvEdit4.Item(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi
                    End If
                End If

                If Not dgvEdit5.Item(3, 0).Value = "" AndAlso dgvEdit5.Item(3, 0).Value = "未提出（書類不備）" Then

                    dgvEdit4.Item(0, 0).Value = "不可"

                    If Not clsCommon.CheckSetValue(dgvEdit4.Item(1, 0).Value) Then
                        dgvEdit4.Item(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi
                    End If
                End If
                ' Commits the values written into dgvEdit4 so the following updateDataRow reads
                ' them from the cells.
                dgvEdit4.EndEdit()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' DataGridView：所得制限・加算の区分が「所得制限」に更新された場合
    ''' 認定可否を「不可」に設定する
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit6_CellValueChanged(ByVal sender As System.Object, _
                                          ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles dgvEdit6.CellValueChanged
        Try
            ' Runs for a change in either column of dgvEdit6, including the total. Choosing "所得制限"
            ' forces 不可 with a default reason only when the reason is empty. Choosing another
            ' division never sets 可 here; only chkShinseiShinaiHito_CheckedChanged assigns 可.
            If Not dgvEdit6.Item(1, 0).Value = "" AndAlso dgvEdit6.Item(1, 0).Value = "所得制限" Then

                dgvEdit4.Item(0, 0).Value = "不可"
                If Not clsCommon.CheckSetValue(dgvEdit4.Item(1, 0).Value) Then
                    dgvEdit4.Item(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                End If
            End If
            dgvEdit4.EndEdit()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "DataGridViewBeginEdit"
    ''' <summary>
    ''' DataGridView：入力時エラー対応
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit5_CellBeginEdit(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) _
            Handles dgvEdit5.CellBeginEdit
        Try
            ' Clears the currency format when editing starts, so the editor shows the bare number.
            ' CellValidating uses the empty Format to recognise this state.
            If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Or e.ColumnIndex = 4 Or e.ColumnIndex = 5 Then
                dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "DataGridViewCellEndEdit"
    ''' <summary>
    ''' DataGridView：入力エラー解除後も配列が整数値の場合に金額表示とする。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>                           
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit5_CellEndEdit(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
            Handles dgvEdit5.CellEndEdit
        Try
            ' Restores the "C0" currency display only for an empty or in-range value. An
            ' out-of-range value keeps Format "", so the next CellValidating still checks it. Only
            ' row 0 exists, so the column-level format is effectively that cell's format.
            If e.ColumnIndex = 1 Or e.ColumnIndex = 2 Or e.ColumnIndex = 4 Or e.ColumnIndex = 5 Then
                Dim _err_60 As Boolean = Not clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value)
                Dim _err_61 As Boolean = clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value) AndAlso _
                    clsCommon.CheckNumRange(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value, 0, 9999999)

                If _err_60 Or _err_61 Then
                    dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "DataGridViewCellEnter"
    ''' <summary>
    ''' DataGridView：まだ編集状態でない場合編集状態にする。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
            Handles dgvEdit1.CellEnter, _
                    dgvEdit2.CellEnter, _
                    dgvEdit3.CellEnter, _
                    dgvEdit4.CellEnter, _
                    dgvEdit5.CellEnter, _
                    dgvEdit6.CellEnter, _
                    dgvEdit7.CellEnter
        Dim _dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            ' Column 0 of dgvEdit6 is the read-only income total, so entering it does not open an
            ' editor.
            If _dgv.Name = "dgvEdit6" AndAlso e.ColumnIndex = 0 Then
                Return
            End If

            ' BeginEdit(True) opens the editor with all text selected as soon as a cell is
            ' entered, so typing replaces the value. setDataGridView detaches this handler while
            ' it adds rows.
            _dgv.BeginEdit(True)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "DataGridViewValidated"
    ''' <summary>
    ''' DataGridView：フォーカス返還時にフォーカスを移動する
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles dgvEdit1.Validated, _
                    dgvEdit2.Validated, _
                    dgvEdit3.Validated, _
                    dgvEdit4.Validated, _
                    dgvEdit5.Validated, _
                    dgvEdit6.Validated, _
                    dgvEdit7.Validated
        Dim _dgv As DataGridView = DirectCast(sender, DataGridView)
        Try
            If Not IsNothing(_dgv.CurrentCell) Then
                ' MouseButtons and ModifierKeys are shared Control properties, so the late-bound
                ' sender only reads the current global state. Focus is redirected only when no
                ' mouse button is down, which leaves mouse clicks into other controls alone.
                If sender.MouseButtons = Windows.Forms.MouseButtons.None Then
                    ' With Shift alone held, the first cell of each grid sends focus back to the
                    ' previous section: dgvEdit2→dgvEdit1 col 3, dgvEdit3→dgvEdit2 col 1,
                    ' dgvEdit4→check box, dgvEdit5→dgvEdit4 col 1, dgvEdit6→dgvEdit5 col 5, and
                    ' dgvEdit7→dgvEdit6 col 1. Any other current cell causes no redirect.
                    If sender.ModifierKeys = Windows.Forms.Keys.Shift Then
                        '左シフトキー押下時、前の項目へ戻る
                        If _dgv.Name = "dgvEdit2" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '2行目最初の項目である住所の時
                            'dgvEdit1の生年月日へ移動
                            dgvEdit1.Focus()
                            dgvEdit1.Rows(0).Cells(3).Selected = True
                        ElseIf _dgv.Name = "dgvEdit3" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '3行目最初の項目である開始年月の時
                            'dgvEdit2の学校種・課程等へ移動
                            dgvEdit2.Focus()
                            dgvEdit2.Rows(0).Cells(1).Selected = True
                        ElseIf _dgv.Name = "dgvEdit4" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '認定可否の時
                            '申請しない人へ移動
                            chkShinseiShinaiHito.Focus()
                        ElseIf _dgv.Name = "dgvEdit5" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '保護者1の所得確認の時
                            'dgvEdit4の認定可否の理由へ移動
                            dgvEdit4.Focus()
                            dgvEdit4.Rows(0).Cells(1).Selected = True
                        ElseIf _dgv.Name = "dgvEdit6" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '所得割額の合計の時
                            'dgvEdit5の保護者2の道府県民税所得割額へ移動
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(5).Selected = True
                        ElseIf _dgv.Name = "dgvEdit7" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '備考の時
                            'dgvEdit6の所得制限・加算の区分へ移動
                            dgvEdit6.Focus()
                            dgvEdit6.Rows(0).Cells(1).Selected = True
                        ElseIf _dgv.Name = "dgvEdit1" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '前へ戻り先なしのため処理なし
                        End If
                    Else
                        '左シフトキーなし
                        If _dgv.Name = "dgvEdit1" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 3 Then
                            '生年月日の時
                            '2行目にある住所へ移動
                            dgvEdit2.Focus()
                            ' Without Shift, the last cell of each section hands focus forward:
                            ' dgvEdit1 col 3→dgvEdit2, dgvEdit2 col 1→dgvEdit3, dgvEdit3 col
                            ' 8→check box, dgvEdit4 col 1→dgvEdit5, dgvEdit5 col 5→dgvEdit6, and
                            ' dgvEdit6 col 1→dgvEdit7. dgvEdit7 ends the chain.
                            dgvEdit2.Rows(0).Cells(0).Selected = True
                        ElseIf _dgv.Name = "dgvEdit2" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 1 Then
                            '2行目最後の項目である課程等の時
                            '3行目にある開始年月へ移動
                            dgvEdit3.Focus()
                            dgvEdit3.Rows(0).Cells(0).Selected = True

                        ElseIf _dgv.Name = "dgvEdit3" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 8 Then
                            '支給限度単位/全体の時
                            '申請しない人へ移動
                            chkShinseiShinaiHito.Focus()

                        ElseIf _dgv.Name = "dgvEdit4" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 1 Then
                            '認定可否の理由の時
                            'dgvEdit5の保護者1の所得確認へ移動
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(0).Selected = True

                        ElseIf _dgv.Name = "dgvEdit5" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 5 Then
                            '保護者2の道府県民税所得割額の時
                            'dgvEdit6の所得割額の合計へ移動
                            dgvEdit6.Focus()
                            dgvEdit6.Rows(0).Cells(0).Selected = True

                        ElseIf _dgv.Name = "dgvEdit6" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 1 Then
                            '所得制限・加算の区分の時
                            'dgvEdit7の備考へ移動
                            dgvEdit7.Focus()
                            dgvEdit7.Rows(0).Cells(0).Selected = True

                        ElseIf _dgv.Name = "dgvEdit7" AndAlso _
                            _dgv.CurrentCell.ColumnIndex = 0 Then
                            '備考の時
                            '次へ移動先なしのため処理なし

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "CheckBoxValidated"
    ''' <summary>
    ''' CheckBox：フォーカス離脱時に認定可否へフォーカスを移動する
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub chkBoxEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles chkShinseiShinaiHito.Validated
        Try
            ' Keeps the check box inside the same keyboard chain: Shift moves back to dgvEdit3
            ' column 8, otherwise focus moves forward to the certification cell of dgvEdit4.
            ' Mouse-driven focus changes are not redirected.
            If sender.MouseButtons = Windows.Forms.MouseButtons.None Then
                If sender.ModifierKeys = Windows.Forms.Keys.Shift Then
                    '左シフトキー押下時処理(DataGridView3の支給限度単位/全体の項目へ移動)
                    dgvEdit3.Focus()
                    dgvEdit3.Rows(0).Cells(8).Selected = True
                Else
                    '左シフトキーなし時認定可否の項目へ移動
                    dgvEdit4.Focus()
                    dgvEdit4.Rows(0).Cells(0).Selected = True
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#Region "CheckBoxCheckChange"
    ''' <summary>
    ''' DataGridView4：申請しない人がクリックされた際に処理する。
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">イベント発生時の状態を保持するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub chkShinseiShinaiHito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                               Handles chkShinseiShinaiHito.CheckedChanged
        ' setCellValidated runs first with flg False. When the box is cleared and both
        ' confirmations are set, the addition division is recomputed before the 可/不可 decision
        ' below reads it. When the box is checked, that call alone sets 不可 and locks the fields.
        Try
            '全てのフラグ
            Call setCellValidated()

            '申請しない人ではない時
            If Not chkShinseiShinaiHito.Checked Then
                ' Decision after clearing the box: an empty division gives 不可; "選択してください" gives
                ' 不可; "所得制限" gives 不可 and a default reason if none is set; any other division
                ' gives 可.
                If clsCommon.CheckSetValue(dgvEdit6.Item(1, 0).Value) Then
                    '所得制限・加算の区分が設定されている場合
                    If dgvEdit6.Item(1, 0).Value = "選択してください" Or _
                        dgvEdit6.Item(1, 0).Value = "所得制限" Then
                        '所得制限・加算の区分がなし、所得制限なしの場合
                        '単位事業認定状況を不可にして処理を抜ける
                        dgvEdit4.Item(0, 0).Value = "不可"
                        If dgvEdit6.Item(1, 0).Value = "所得制限" Then
                            If Not clsCommon.CheckSetValue(dgvEdit4.Item(1, 0).Value) Then
                                dgvEdit4.Item(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                            End If
                        End If
                    Else
                        dgvEdit4.Item(0, 0).Value = "可"
                    End If
                Else
                    dgvEdit4.Item(0, 0).Value = "不可"
                End If
            End If
            ' Commits the result in either branch so a later read of dgvEdit4 sees it.
            dgvEdit4.EndEdit()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            ' Prepares columns, types, read-only states and combo lists once per form. Row
            ' contents come later from setDataGridView.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '県マスタから所得制限額を取得する
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            ' Shared form setup runs before this screen's own title, icon and fixed-size border
            ' are applied.
            Call clsCommon.sysInitialize(Me)
            '画面タイトルの設定
            Me.Text = FRM_NAME
            'アイコン画像の設定
            Call clsCommon.getSystemIcon(Me)
            'フォームのテキスト設定
            Me.MaximizeBox = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle

            'DataGridViewデータ設定
            dgvEdit1.Columns(3).ValueType = GetType(DateTime)
            ' These ValueTypes decide which hint dgvEdit_DataError shows. The start month is shown
            ' as year and month only, and column 6 gets a month suffix after the number.
            With dgvEdit3
                .Columns(0).ValueType = GetType(DateTime)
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


            ' The four guardian tax amounts are typed Integer. Their display format switches
            ' between "" and "C0" in CellBeginEdit and CellEndEdit.
            With dgvEdit5
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
            End With

            dgvEdit6.Columns(0).ValueType = GetType(Integer)

            '通常Table初期設定
            '編集可否設定
            Call clsCommon.dgvInitialize(dgvEdit1, 1)
            ' The first three grids use one initialisation mode and the last four use another.
            ' Only dgvEdit4 through dgvEdit7 have columns opened for editing below or in
            ' setCellValidated.
            Call clsCommon.dgvInitialize(dgvEdit2, 1)
            Call clsCommon.dgvInitialize(dgvEdit3, 1)
            Call clsCommon.dgvInitialize(dgvEdit4, 2)
            Call clsCommon.dgvInitialize(dgvEdit5, 2)
            Call clsCommon.dgvInitialize(dgvEdit6, 2)
            Call clsCommon.dgvInitialize(dgvEdit7, 2)

            ' Lets the dgvEdit5 header height grow to fit its column titles.
            dgvEdit5.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            'dgvEdit1の項目設定
            Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, True) '認定番号(仮)
            ' dgvEdit1 to dgvEdit3 are fully read-only: they show identity, address and calculated
            ' credit figures that this form never writes back.
            Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, True) '生徒氏名
            Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 2, True) 'ふりがな
            Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 3, True) '生年月日

            'dgvEdit2の項目設定
            Call clsCommon.dgvReadOnlyColumn(dgvEdit2, 0, True) '住所
            Call clsCommon.dgvReadOnlyColumn(dgvEdit2, 1, True) '課程等
            'dgvEdit3の項目設定
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, True) '開始年月
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, True) '授業料(単位あたり)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, True) '減免額(単位あたり)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True) '限度額(単位あたり)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 4, True) '登録単位数
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, True) '支給額
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, True) '支給限度期間
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 7, True) '支給限度単位/年度
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 8, True) '支給限度単位/全体

            'dgvEdit4の項目設定
            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, False) '認定可否
            ' Both dgvEdit4 columns start editable. setCellValidated locks column 0 while "no
            ' application" is checked.
            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False) '認定可否の理由

            'dgvEdit6の項目設定
            Call clsCommon.dgvReadOnlyColumn(dgvEdit6, 0, True) '所得割額の合計

            '認定可否のプルダウンリスト作成
            Call clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(0), C_CATEGORY_NIS_ST, False)

            '保護者の所得確認のプルダウンリスト作成
            Call clsCommon.MakeComboCodeMaster(dgvEdit5.Columns(0), C_CATEGORY_SHOTOKU_KAKUNIN, True)
            ' Both guardian confirmation combos share one category. updateDataRow converts the
            ' selected display names back to codes with that same category.
            Call clsCommon.MakeComboCodeMaster(dgvEdit5.Columns(3), C_CATEGORY_SHOTOKU_KAKUNIN, True)

            '所得制限・加算の区分のプルダウンリスト作成
            Call clsCommon.MakeComboSyotokuGendoMaster(dgvEdit6.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, False)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' DataTableの内容をDataGridViewに設定する処理です
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        Try
            ' Rebuilds all seven grids from the records at dtIndex. Each grid ends with exactly
            ' one row, which every handler relies on when it reads row 0.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            ' Rows are cleared first so each grid ends up with one row for the current record
            ' rather than accumulating rows across navigation.
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()
            dgvEdit6.Rows.Clear()
            dgvEdit7.Rows.Clear()
            ' Mono は Rows.Add で値を入れる前に CellEnter（編集開始）を、値を入れると CellValueChanged を
            ' 発生させる（空の編集値が確定されて消える）ので、明細を設定する間は外す
            RemoveHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            RemoveHandler dgvEdit6.CellValueChanged, AddressOf dgvEdit6_CellValueChanged
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6, dgvEdit7}
                RemoveHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next

            ' Fields come from the BASE row at dtIndex. The birthday string is converted for the
            ' DateTime column 3.
            dgvEdit1.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID").ToString, _
                              dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME").ToString, _
                              dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME_KANA").ToString, _
                              clsCommon.cnvDateTime(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIRTHDAY").ToString))

            dgvEdit2.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ADDRESS").ToString, _
                              clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("COURSE").ToString))

            ' dgvEdit3 mixes BASE fields with master row 0 limits (UNIT_GENDO in column 3,
            ' YEAR_GENDO_UNITS in column 7). The argument order must match the column types set in
            ' subInit.
            dgvEdit3.Rows.Add(clsCommon.cnvDateYearMonth(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_UNIT_FEES").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REDUCE_FEES").ToString), _
                              clsCommon.convArbchar(drGendoMaster(0)("UNIT_GENDO").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ZANKIKAN").ToString), _
                              clsCommon.convArbchar(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ALL_UNITS").ToString))


            ' The stored certification code is converted to its display name here. updateDataRow
            ' performs the reverse conversion with the same category.
            dgvEdit4.Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATE_STATUS").ToString), _
                                                       dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REASON").ToString)

            'クラスのアイテムを追加する際に代入する値をセルの数分用意する
            dgvEdit5.Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString()), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString()), _
                              clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString()), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString()))

            ' dgvEdit5 and dgvEdit6 are filled from SYUNYU at the same dtIndex as BASE. Column 0
            ' here is the sum of the four stored guardian tax amounts, and column 1 turns
            ' KASAN_KBN into its name for the current school type and course.
            dgvEdit6.Rows.Add(clsCommon.cnvMoneyArbcharTotal(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString, _
                                                             dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString, _
                                                             dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString, _
                                                             dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString), _
                              clsCommon.ConvSyotokuGendoName(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource))

            dgvEdit7.Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU").ToString)
            ' Reattached only after all rows hold their loaded values, so loading does not run the
            ' automatic 不可 rules or the editable-state refresh as if the user had edited.
            AddHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            AddHandler dgvEdit6.CellValueChanged, AddressOf dgvEdit6_CellValueChanged
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6, dgvEdit7}
                AddHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next

            '申請しない人
            RemoveHandler chkShinseiShinaiHito.CheckedChanged, AddressOf chkShinseiShinaiHito_CheckedChanged
            Try
                ' The flag matches when it equals the code that the category maps for its own
                ' name. updateDataRow stores exactly that value when the box is checked, and
                ' String.Empty otherwise.
                If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                    chkShinseiShinaiHito.Checked = True
                Else
                    chkShinseiShinaiHito.Checked = False
                End If
            Finally
                ' The Finally reattaches the handler even if the lookup throws. Because it was
                ' detached, setting Checked here does not rewrite the certification; the caller's
                ' setCellValidated(True) applies the state instead.
                AddHandler chkShinseiShinaiHito.CheckedChanged, AddressOf chkShinseiShinaiHito_CheckedChanged
            End Try
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' DataTableをDataGridViewの入力内容及び算出された値で更新する処理です<br/>
    ''' 申請しない人が選択されている場合はテキスト値を追加する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDataRow()
        Try
            ' Copies grid values back to the BASE and SYUNYU rows at dtIndex, converting display
            ' names to codes. It then recomputes derived tables in CalcData and readjusts STATUS.
            ' Callers validate with chkDgvAllVal first.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始", Nothing)

            ' The certification id is captured before CalcData, which stamps it on every state,
            ' addition, detail and unit row it creates.
            Dim _certificationId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID")

            ' Converts the displayed certification name back to its code. setStatus and CalcData
            ' compare this stored code with "2" and "99".
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATE_STATUS") = clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit4.Rows(0).Cells(0).Value)
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REASON") = dgvEdit4.Rows(0).Cells(1).Value

            ' An empty confirmation is stored as String.Empty instead of being passed to the code
            ' conversion.
            If clsCommon.CheckSetValue(dgvEdit5.Item(0, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit5.Item(0, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = String.Empty
            End If
            ' Raw cell values are stored here. When "no application" is off, CalcData then
            ' replaces all four tax amounts with items 0 to 3 from funcRsltSyotokuGendo.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = dgvEdit5.Rows(0).Cells(1).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = dgvEdit5.Rows(0).Cells(2).Value

            If clsCommon.CheckSetValue(dgvEdit5.Item(3, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit5.Item(3, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = String.Empty
            End If
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = dgvEdit5.Rows(0).Cells(4).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = dgvEdit5.Rows(0).Cells(5).Value

            ' Stores the code of the division shown in dgvEdit6. CalcData compares this stored
            ' value with its own computed division to set STATUS 3 or 1.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN") = clsCommon.ConvSyotokuGendoCode(dgvEdit6.Rows(0).Cells(1).Value, _
                                                                                                         clsDefine._strSchoolShu, _
                                                                                                         clsDefine._strSchoolCource)
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU") = dgvEdit7.Rows(0).Cells(0).Value

            '申請しない人
            Dim _shinseiShinaiHito As String = String.Empty
            If chkShinseiShinaiHito.Checked Then
                _shinseiShinaiHito = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If
            ' Written before CalcData, which reads the check box, and stored as String.Empty when
            ' unchecked.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG") = _shinseiShinaiHito

            '家計急変 単位制時の処理
            Call CalcData(_certificationId)
            'ステータスの再設定
            Call setStatus()

            ' Runs after setStatus so it has the final say. Example: unchecked, guardian 2
            ' confirmation "3" and certification "2" set STATUS to 3, even though CalcData had set
            ' 1 for an unchanged division.
            If Not chkShinseiShinaiHito.Checked Then
                If (dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = "3" _
                    Or dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = "3") _
                    And dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATE_STATUS") = "2" Then
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 3
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 反映後にステータスを強制変更します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setStatus()
        ' Walks every BASE row, not just the shown one. Rows with certification "2" keep the
        ' STATUS that CalcData or an earlier pass gave them; "99" becomes 4; any other code
        ' becomes 2.
        Dim item As Object

        For Each item In dtSet.Tables(T_JKSDAITYO_BASE).Rows
            ' item is Object, so these comparisons and assignments are late-bound against the
            ' DataRow's Item property.
            If item.Item("CERTIFICATE_STATUS") = "2" Then
                '認定可否が2の場合には変更なし
                Continue For
            End If

            If item.Item("CERTIFICATE_STATUS") = "99" Then
                item.Item("STATUS") = 4
            Else
                item.Item("STATUS") = 2
            End If
        Next
    End Sub

    ''' <summary>
    ''' 申請しない人の場合に随時編集が出来るようにする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setCellValidated(Optional flg As Boolean = False)
        '実行中（セル値の設定による再実行）は何もしない
        If blnCellValidating Then Exit Sub
        ' Set before any cell write so the CellValueChanged handlers raised by those writes return
        ' immediately. It is cleared in Finally even when an exception occurs.
        blnCellValidating = True
        Try
            ' Reads the start month from dgvEdit3, so it needs the row that setDataGridView adds.
            ' The result decides whether the prefectural tax columns 2 and 5 take input.
            Dim _isDofukenminzeiFlg As Boolean = clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString())

            With dgvEdit5.Columns(0).DefaultCellStyle
                '申請しない人の場合
                If chkShinseiShinaiHito.Checked Then
                    ' A "no application" record is always 不可. A default reason is written only
                    ' when the reason cell is empty.
                    dgvEdit4.Item(0, 0).Value = "不可"

                    If Not clsCommon.CheckSetValue(dgvEdit4.Item(1, 0).Value) Then
                        dgvEdit4.Item(1, 0).Value = clsDefine._strFuninteiRiyuShinseiNashi
                    End If

                    ' Locks the certification column so it cannot be changed away from 不可 while
                    ' the box stays checked.
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, True)
                    dgvEdit4.EndEdit()

                    '道府県民税利用フラグ=1の時には随時修正できるようにする
                    If _isDofukenminzeiFlg Then
                        ' With the prefectural flag on, all four tax columns stay editable.
                        ' Otherwise only the municipal columns 1 and 4 stay open, and columns 2
                        ' and 5 are cleared and locked.
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, False)
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, False)
                    Else
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                        dgvEdit5.Item(2, 0).Value = ""
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                        dgvEdit5.Item(5, 0).Value = ""
                    End If
                    dgvEdit5.EndEdit()

                    ' The addition division is cleared and locked for a "no application" record,
                    ' and the total is recomputed from whatever tax amounts remain.
                    dgvEdit6.Item(1, 0).Value = ""
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit6, 1, True)
                    dgvEdit6.Item(0, 0).Value = _
                        clsCommon.cnvMoneyArbcharTotal(dgvEdit5.Item(1, 0).Value, _
                                                       dgvEdit5.Item(2, 0).Value, _
                                                       dgvEdit5.Item(4, 0).Value, _
                                                       dgvEdit5.Item(5, 0).Value)
                    dgvEdit6.EndEdit()
                Else
                    ' Clearing the box reopens the certification and division columns. The 可/不可
                    ' value itself is decided by the caller, chkShinseiShinaiHito_CheckedChanged.
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, False)
                    dgvEdit4.EndEdit()

                    Call clsCommon.dgvReadOnlyColumn(dgvEdit6, 1, False)
                    dgvEdit6.EndEdit()

                    '保護者1の所得確認が設定されている時
                    If Not dgvEdit5.Item(0, 0).Value = "" Then
                        '保護者の所得確認が「なし」の場合
                        If CDbl(clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Item(0, 0).Value)) = 2 Then
                            '保護者1の入力欄をすべて操作不可にする
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, True)
                            ' When guardian 1's confirmation maps to code 2, both of that
                            ' guardian's tax cells are emptied and locked, so any old amount
                            ' cannot reach the total or the write-back.
                            dgvEdit5.Item(1, 0).Value = ""
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                            dgvEdit5.Item(2, 0).Value = ""
                        Else
                            '保護者1の所得確認が「なし」でない場合
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)

                            ' With confirmation present but not code 2, the municipal amount is
                            ' always editable, while the prefectural amount opens only when the
                            ' start month uses prefectural tax; otherwise it is emptied.
                            If _isDofukenminzeiFlg Then
                                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, False)
                            Else
                                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                                dgvEdit5.Item(2, 0).Value = ""
                            End If
                        End If
                        dgvEdit5.EndEdit()
                    End If

                    '保護者2の所得確認が設定されている時
                    If Not dgvEdit5.Item(3, 0).Value = "" Then
                        '保護者の所得確認が「なし」の場合
                        If CDbl(clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Item(3, 0).Value)) = 2 Then
                            '保護者2の入力欄をすべて操作不可にする
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, True)
                            ' Same rule for guardian 2: code 2 empties and locks columns 4 and 5.
                            dgvEdit5.Item(4, 0).Value = ""
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                            dgvEdit5.Item(5, 0).Value = ""
                        Else
                            '保護者2の所得確認が「なし」でない場合
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)

                            If _isDofukenminzeiFlg Then
                                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, False)
                            Else
                                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                                dgvEdit5.Item(5, 0).Value = ""
                            End If
                        End If
                        dgvEdit5.EndEdit()
                    End If

                    '所得確認が双方に入力されている場合
                    If Not flg AndAlso (dgvEdit5.Item(0, 0).Value <> "" And _
                            dgvEdit5.Item(3, 0).Value <> "") Then

                        ' The month passed to the limit lookup is the start month as yyyyMM. When
                        ' dgvEdit3 holds no parseable date, it falls back to the processing year
                        ' followed by "04".
                        Dim _yyyymm As String = String.Empty
                        If Not String.IsNullOrEmpty(dgvEdit3.Item(0, 0).Value.ToString) AndAlso _
                                IsDate(dgvEdit3.Item(0, 0).Value.ToString) Then

                            _yyyymm = CDate(dgvEdit3.Item(0, 0).Value.ToString).ToString("yyyyMM")
                        Else
                            _yyyymm = clsDefine._intShoriNendo.ToString & "04"
                        End If

                        ' Both confirmations are converted to codes and passed with the four raw
                        ' tax amounts. Item 4 of the result is the division code, which is shown
                        ' only when the list has exactly 5 items.
                        Dim _list = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, _yyyymm, _
                                        clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Item(0, 0).Value), _
                                        dgvEdit5.Item(1, 0).Value, _
                                        dgvEdit5.Item(2, 0).Value, _
                                        clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Item(3, 0).Value), _
                                        dgvEdit5.Item(4, 0).Value, _
                                        dgvEdit5.Item(5, 0).Value, _
                                        "1")

                        If _list.Count = 5 Then
                            dgvEdit6.Item(1, 0).Value = clsCommon.ConvSyotokuGendoName(_list(4).ToString, _
                                                                                       clsDefine._strSchoolShu, _
                                                                                       clsDefine._strSchoolCource)
                        End If

                        ' The total is recomputed from the current tax cells, so it reflects any
                        ' columns that were just emptied above.
                        dgvEdit6.Item(0, 0).Value = _
                            clsCommon.cnvMoneyArbcharTotal(dgvEdit5.Item(1, 0).Value, _
                                                           dgvEdit5.Item(2, 0).Value, _
                                                           dgvEdit5.Item(4, 0).Value, _
                                                           dgvEdit5.Item(5, 0).Value)
                        dgvEdit6.EndEdit()
                    End If
                End If
            End With

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            blnCellValidating = False
        End Try
    End Sub

    ''' <summary>
    ''' DB保存前の計算処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcData(ByVal strCertificationId As String)
        Try
            ' Recomputes the shown record's schedule from its BASE and SYUNYU data and replaces
            ' its rows in the STATE, KASAN, DETAIL, UNITS and GROUP_INFO tables. It finishes with
            ' AcceptChanges on the whole DataSet.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                        "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：開始", Nothing)

            ' ROW_ID links the BASE row to its SYUNYU, GROUP_INFO, STATE, KASAN, DETAIL and UNITS
            ' rows. Every filter and deletion below uses it.
            Dim _rowId As Object = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ROW_ID")

            Dim _SelectBaseRow As DataRow = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            Dim _SelectSyunyuRows() As DataRow = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & _rowId & "'")
            ' A full copy whose GROUP_INFO is then cut down to this record's groups, so
            ' funcCalcGroup receives only those rows and the real table is not touched.
            Dim _CopyDataSet As DataSet = dtSet.Copy
            Dim _copyRow As Integer

            _CopyDataSet.Tables(T_GROUP_INFO).Clear()
            Dim _selGroupRows() As DataRow = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & _rowId)

            For _copyRow = 0 To _selGroupRows.Length - 1
                _CopyDataSet.Tables(T_GROUP_INFO).ImportRow(_selGroupRows(_copyRow))
            Next

            ' With no SYUNYU row for this ROW_ID, nothing is recalculated, no rows are replaced
            ' and AcceptChanges is not called.
            If _SelectSyunyuRows.Length <> 0 Then

                If Not chkShinseiShinaiHito.Checked Then
                    '計算用の所得区分の取得
                    Dim _targetYYYYMM As String = String.Empty
                    Dim _applyDate As Date
                    If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso _
                            IsDate(dgvEdit3(0, 0).Value.ToString) Then
                        _applyDate = CDate(dgvEdit3(0, 0).Value.ToString)
                        _targetYYYYMM = _applyDate.ToString("yyyyMM")
                    Else
                        _targetYYYYMM = clsDefine._intShoriNendo.ToString & "04"
                    End If

                    ' Reads the SYUNYU values that updateDataRow has just written, using the start
                    ' month or the processing year plus "04" as the reference month, as
                    ' setCellValidated does.
                    Dim _kasanKbnList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, _
                                                                       clsDefine._strSchoolCource, _
                                                                       _targetYYYYMM, _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_1_KAKUNIN"), _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_1_INCOME"), _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_1_INCOME_2"), _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_2_KAKUNIN"), _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_2_INCOME"), _
                                                                       _SelectSyunyuRows(0)("GUARDIAN_2_INCOME_2"), _
                                                                       "1")

                    ' Items 0 to 3 replace the stored guardian tax amounts, and item 4 is the
                    ' computed division.
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = _kasanKbnList(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = _kasanKbnList(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = _kasanKbnList(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = _kasanKbnList(3).ToString

                    ' STATUS 3 marks a record whose stored division differs from the computed one;
                    ' a match gives 1. setStatus and updateDataRow may still change this value
                    ' afterwards.
                    If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString <> _kasanKbnList(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                End If

                Dim _stateHash As New Hashtable
                Dim _targetDate As DateTime = CDate(_SelectBaseRow("APPLY_DAY"))
                Dim _zankikan As Integer = CInt(_SelectBaseRow("ZANKIKAN"))
                ' The end month is APPLY_DAY plus ZANKIKAN minus one months. Example: ZANKIKAN 12
                ' ends 11 months after the start, covering 12 months including the start month.
                Dim _syuuryouYMD As Date = DateAdd(DateInterval.Month, _zankikan - 1, _targetDate)

                ' The state table starts as "0" over the whole period. The next step overwrites
                ' from the start to the capped end with "2" for certification "2" and "99" for any
                ' other certification.
                Dim _stateTable As Hashtable = clsCalcCommon.funcMakeJKSDaityoState(_targetDate, _syuuryouYMD, "0")

                Dim _startKikan As DateTime = clsCommon.funcStartKikan(_SelectBaseRow("APPLY_DAY"))
                Dim _endKikan As DateTime = clsCommon.funcEndKikan(_SelectBaseRow("APPLY_DAY"))
                Dim _HoninsyaSyuuryouYMD As Date = clsCommon.funcCompEndKikan(_syuuryouYMD, _endKikan)

                If _SelectBaseRow("CERTIFICATE_STATUS") = "2" Then
                    _stateTable = clsCalcCommon.funcModJKSDaityoState(_targetDate, _HoninsyaSyuuryouYMD, "2", _stateTable)
                Else
                    _stateTable = clsCalcCommon.funcModJKSDaityoState(_targetDate, _HoninsyaSyuuryouYMD, "99", _stateTable)
                End If


                ' The addition table spans the fiscal start and end derived from APPLY_DAY and is
                ' filled with this record's KASAN_KBN.
                Dim _kasanTable As Hashtable = clsCalcCommon.funcMakeJKSDaityoKasan(_startKikan, _endKikan, CStr(_SelectSyunyuRows(0)("KASAN_KBN")))

                Dim _creditUnitFees As Decimal = CDec(_SelectBaseRow("CREDIT_UNIT_FEES"))          '授業料(単位あたり)
                Dim _creditReduceFees As Decimal = CDec(_SelectBaseRow("CREDIT_REDUCE_FEES"))      '減免額(単位あたり)
                Dim _gendoGaku As Decimal = CDec(strGendogaku)

                ' Group amounts come from the per-credit fee, the per-credit reduction, the
                ' master's unit and yearly limits, ALL_UNITS and the record's own group rows from
                ' the copy.
                Dim _groupData As DataTable = clsCalcCommon.funcCalcGroup(_creditUnitFees, _
                                                                          _creditReduceFees, _
                                                                          drGendoMaster(0)("UNIT_GENDO").ToString, _
                                                                          CInt(_SelectBaseRow("ALL_UNITS")), _
                                                                          drGendoMaster(0)("YEAR_GENDO_UNITS").ToString, _
                                                                          _CopyDataSet.Tables(T_GROUP_INFO))

                ' Unit rows are computed against the current UNITS table. The detail step then
                ' uses those unit rows with the same state, addition tables and hash.
                Dim _dtJkJMeisai As DataTable = clsCalcCommon.funcCalcJKSDaityoUnits(dtSet.Tables(T_JKSDAITYO_UNITS), _
                                                                                     _groupData, _stateTable, _stateHash, _
                                                                                     _kasanTable, _targetDate, _syuuryouYMD)

                Dim _dtJkJUtiwake As DataTable = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dtSet.Tables(T_JKSDAITYO_DETAIL), _dtJkJMeisai, _stateTable, _
                                                                       _stateHash, _kasanTable, _targetDate, _syuuryouYMD)

                ' funcGetSikyuGetsugaku takes a kind number: 1 for fees and 2 for reductions;
                ' kinds 3 to 5 below give the base, addition and total payment.
                Dim _FEES As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(_targetDate, _dtJkJUtiwake, 1)  '授業料(単位あたり)
                Dim _REDUCE_AMOUNT As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(_targetDate, _dtJkJUtiwake, 2) '減免額(単位あたり)

                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("FEES") = _FEES
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REDUCE_AMOUNT") = _REDUCE_AMOUNT

                ' When the per-credit fee is below the per-credit reduction, all three payment
                ' amounts become 0. Example: fee 4812 and reduction 5000 give zeros, while equal
                ' values still compute.
                If _creditUnitFees >= _creditReduceFees Then
                    Dim _PLAN_BASE_AMOUNT As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(_targetDate, _dtJkJUtiwake, 3)       '支給額(基本額)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_BASE_AMOUNT") = _PLAN_BASE_AMOUNT

                    Dim _PLAN_ADD_AMOUNT As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(_targetDate, _dtJkJUtiwake, 4)        '支給額(加算額)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_ADD_AMOUNT") = _PLAN_ADD_AMOUNT

                    Dim _PLAN_PAY_AMOUNT As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(_targetDate, _dtJkJUtiwake, 5)         '支給額
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT") = _PLAN_PAY_AMOUNT

                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_BASE_AMOUNT") = 0        '支給額(基本額)   
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_ADD_AMOUNT") = 0         '支給額(加算額)   
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT") = 0        '支給額
                End If

                ' These fixed fields mark the record as credit-based (CREDIT_FLAG "1", the flag
                ' the existence query filters on), stamp the current school type and school, and
                ' copy APPLY_DAY into START_DT.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_FLAG") = "1"
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("SCHOOL_SYU") = clsDefine._strSchoolShu
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("SCHOOL_ID") = clsDefine._strSchoolCode
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("START_DT") = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY")
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID_FLG") = 1

                ' The period class and income period are derived from the START_DT that was just
                ' set, so this must follow the assignment above.
                _SelectSyunyuRows(0)("TARGET_YEAR") = clsDefine._intShoriNendo
                _SelectSyunyuRows(0)("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("START_DT"))
                _SelectSyunyuRows(0)("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("START_DT"))


                Dim r1 As DataRow = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

                ' Marks every existing row of this ROW_ID as deleted in the four derived tables,
                ' so the record's schedule is replaced rather than appended.
                For Each row As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    If r1("ROW_ID") = row("ROW_ID") Then
                        row.Delete()
                    End If
                Next

                For Each row As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If r1("ROW_ID") = row("ROW_ID") Then
                        row.Delete()
                    End If
                Next

                For Each row As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If r1("ROW_ID") = row("ROW_ID") Then
                        row.Delete()
                    End If
                Next

                For Each row As DataRow In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                    If r1("ROW_ID") = row("ROW_ID") Then
                        row.Delete()
                    End If
                Next

                Dim i As Integer

                '支給状況
                For i = 0 To _stateTable.Keys.Count - 1
                    ' Each state-table key becomes a TARGET_YEAR row, and entries 1 to 12 of its
                    ' value fill JUKYU_STATE_1 to JUKYU_STATE_12.
                    Dim _taisyouNendo As Integer = CInt(_stateTable.Keys(i))
                    Dim stateRow As DataRow = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                    stateRow("TARGET_YEAR") = _taisyouNendo
                    For s As Integer = 1 To 12
                        stateRow("JUKYU_STATE_" & s.ToString) = _stateTable(_taisyouNendo)(s)
                    Next
                    stateRow("CERTIFICATION_ID") = strCertificationId
                    stateRow("ROW_ID") = _rowId
                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(stateRow)
                Next

                '加算額
                For i = 0 To _kasanTable.Keys.Count - 1
                    ' Same layout for the addition table: one row per year key, with entries 1 to
                    ' 12 written to KASAN_KBN_1 to KASAN_KBN_12.
                    Dim _taisyouNendo As Integer = CInt(_kasanTable.Keys(i))
                    Dim kasanRow As DataRow = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                    kasanRow("TARGET_YEAR") = _taisyouNendo
                    For s As Integer = 1 To 12
                        kasanRow("KASAN_KBN_" & s.ToString) = _kasanTable(_taisyouNendo)(s)
                    Next
                    kasanRow("CERTIFICATION_ID") = strCertificationId
                    kasanRow("ROW_ID") = _rowId
                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(kasanRow)
                Next

                ' Computed detail rows are stamped with this record's certification id and ROW_ID
                ' before ImportRow copies them into the DataSet.
                For i = 0 To _dtJkJUtiwake.Rows.Count - 1
                    _dtJkJUtiwake.Rows(i)("CERTIFICATION_ID") = strCertificationId
                    _dtJkJUtiwake.Rows(i)("ROW_ID") = _rowId
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(_dtJkJUtiwake.Rows(i))
                Next

                ' Group rows are replaced only when some row already carries this certification
                ' id. The ROW_ID of the first match decides which rows are deleted.
                Dim _selRows() As DataRow = dtSet.Tables(T_GROUP_INFO).Select(String.Format("CERTIFICATION_ID='{0}'", _
                                                           strCertificationId.ToString))
                '次に単位情報をコピーする
                If _selRows.Length <> 0 Then
                    Dim key As String = _selRows(0)(("ROW_ID"))

                    ' Walks backwards so that deleting a row does not shift the positions still to
                    ' be visited.
                    For index As Integer = dtSet.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                        If key = dtSet.Tables(T_GROUP_INFO).Rows(index)(("ROW_ID")) Then
                            dtSet.Tables(T_GROUP_INFO).Rows(index).Delete()
                        End If
                    Next

                    'Add to Table
                    For index As Integer = 0 To _groupData.Rows.Count - 1
                        ' Adds the groups recomputed by funcCalcGroup in place of the deleted
                        ' ones.
                        dtSet.Tables(T_GROUP_INFO).ImportRow(_groupData.Rows(index))
                    Next
                End If

                '最後に質名別単位数の情報をコピーする
                For index As Integer = 0 To _dtJkJMeisai.Rows.Count - 1
                    ' Unit rows get the same certification id and ROW_ID stamping as the detail
                    ' rows before import.
                    _dtJkJMeisai.Rows(index)("CERTIFICATION_ID") = strCertificationId
                    _dtJkJMeisai.Rows(index)("ROW_ID") = _rowId
                    dtSet.Tables(T_JKSDAITYO_UNITS).ImportRow(_dtJkJMeisai.Rows(index))
                Next
                ' Commits the whole DataSet: rows marked deleted are removed, and every row,
                ' including other records, becomes Unchanged, so RowState no longer shows which
                ' records were edited.
                dtSet.AcceptChanges()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' DataGridView全項目入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkDgvAllVal() As Boolean
        ' Runs the checks in a fixed order and stops at the first failure after showing its
        ' warning, so the user sees one problem per press. Returns True only when every check
        ' passes.
        Try
            '申請しない人にチェックを入れたときに、既にその項目のレコードが存在する場合
            If dgvEdit4.Rows(0).Cells(0).Value = "抹消" AndAlso chkExistDBData() Then
                'MSG_008=既に設定されている情報が削除されます。\n\r申請しない人にしますか？
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID,
                                                                             "MSG_008",
                                                                             "", "", ""),
                                                     MessageBoxIcon.Exclamation,
                                                     MessageBoxButtons.OK,
                                                     MessageBoxDefaultButton.Button1)
                ' The database is queried only when the certification shows "抹消". Any matching
                ' saved credit-system record blocks the write-back.
                Return False
            End If

            '認定可否が「否」で且つ、認定可否の理由が未入力の場合
            If dgvEdit4.Rows(0).Cells(0).Value = "不可" _
               And dgvEdit4.Rows(0).Cells(1).Value = "" Then
                'メッセージ表示
                'MSG_007=認定「不可」の場合は、理由の入力が必須です。
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                             "MSG_007", _
                                                                             "", "", ""), _
                                                     MessageBoxIcon.Exclamation, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                ' A 不可 result needs a reason. The automatic rules fill a default reason in most
                ' cases, but a manually chosen 不可 with the reason left empty stops here.
                Return False
            End If

            '認定可否が「可」で、所得制限・加算の区分が未入力の場合
            If dgvEdit4.Rows(0).Cells(0).Value = "可" _
                And (Not clsCommon.CheckSetValue(dgvEdit6.Rows(0).Cells(1).Value) _
                OrElse dgvEdit6.Rows(0).Cells(1).Value = "選択してください") Then
                'メッセージ表示
                'MSG_003=必須項目が未入力です。\n {0}を入力して下さい。
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                             "MSG_003", _
                                                                             "所得期限・加算の区分", _
                                                                             "", ""), _
                                                     MessageBoxIcon.Exclamation, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                ' "選択してください" is the combo's placeholder, so it counts as no division selected,
                ' just like an empty cell.
                Return False
            End If


            ' The reason is limited to 1200 bytes as counted by CheckByteCount. The warning text
            ' comes from the clsCsvCommon message set rather than this form's set.
            If dgvEdit4.Rows(0).Cells(1).Value <> "" Then
                '入力されている場合に文字数チェック

                If Not clsCommon.CheckByteCount(dgvEdit4.Rows(0).Cells(1).Value, 1200) Then
                    'MSG_006=半角{0}文字以内で入力してください。
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", _
                                                                                 "MSG_006", _
                                                                                 "認定可否の理由", _
                                                                                 "1200", ""), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            Dim _cell As DataGridViewCell = Nothing
            '申請しない人が「無」選択時
            '保護者の所得確認1
            _cell = dgvEdit5.Rows(0).Cells(0)
            ' Guardian 1's confirmation is required unless "no application" is checked.
            If Not chkShinseiShinaiHito.Checked AndAlso Not clsCommon.CheckSetValue(_cell.Value) Then
                'メッセージ表示
                'DGVでのメッセージ表示
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                             "MSG_003", _
                                                                             "保護者1の所得確認", _
                                                                             "", ""), _
                                                     MessageBoxIcon.Exclamation, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                Return False
            End If
            _cell = Nothing
            '保護者1の市町村民税所得割額
            _cell = dgvEdit5.Rows(0).Cells(1)
            ' The strict tax checks apply only when guardian 1's confirmation maps to code 1.
            ' Otherwise only the 0 to 9999999 range is enforced for a value that is present.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(0).Value) AndAlso _
                    clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Rows(0).Cells(0).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then


                    If Not clsCommon.CheckSetValue(_cell.Value) Then
                        'メッセージ表示
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_004", _
                                                                                     "保護者1の市町村民税所得割額", _
                                                                                     "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)

                        ' Order of checks: empty gives MSG_004, then 1 to 99 gives MSG_005, then
                        ' outside 0 to 9999999 gives MSG_006. Example: 0 and 100 pass, 50 fails
                        ' with MSG_005, and 10000000 fails with MSG_006.
                        Return False
                    ElseIf clsCommon.CheckNumRange(_cell.Value, 1, 99) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_005", _
                                                                                     "", "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者1の市町村民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    ' For a "no application" record the amount is optional, but a value that is
                    ' present must still lie within 0 to 9999999.
                    If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者1の市町村民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                    Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                    'DGVでのメッセージ表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                 "MSG_006", _
                                                                                 "保護者1の市町村民税所得割額", _
                                                                                "0", "9999999"), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            _cell = Nothing
            '保護者1の道府県民税所得割額
            _cell = dgvEdit5.Rows(0).Cells(2)
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(0).Value) AndAlso _
                    clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Rows(0).Cells(0).Value) = 1 Then
                'MSG_004=必須項目が未入力です。\n {0}を入力して下さい。
                If Not chkShinseiShinaiHito.Checked Then
                    ' The prefectural amount is required only when the start month uses
                    ' prefectural tax. Otherwise an empty cell passes, and a value that is present
                    ' gets the same 1 to 99 and range checks.
                    If Not clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        CBool(clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString())) Then

                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_004", _
                                                                                     "保護者1の道府県民税所得割額", _
                                                                                     "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(_cell.Value) AndAlso _
                      clsCommon.CheckNumRange(_cell.Value, 1, 99) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_005", _
                                                                                     "", "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then

                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者1の道府県民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者1の道府県民税所得割額", _
                                                                                    "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                    Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                    'DGVでのメッセージ表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                 "MSG_006", _
                                                                                 "保護者1の道府県民税所得割額", _
                                                                                "0", "9999999"), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            _cell = Nothing
            '保護者の所得確認2
            _cell = dgvEdit5.Rows(0).Cells(3)
            ' Guardian 2 goes through the same sequence as guardian 1: confirmation required
            ' unless "no application" is checked, then the amount rules using column 3's code.
            If Not chkShinseiShinaiHito.Checked AndAlso Not clsCommon.CheckSetValue(_cell.Value) Then
                'MSG_003=必須項目が未入力です。\n {0}を入力して下さい。

                'メッセージ表示
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                             "MSG_003", _
                                                                             "保護者2の所得確認", _
                                                                             "", ""), _
                                                     MessageBoxIcon.Exclamation, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                Return False
            End If
            _cell = Nothing
            '保護者2の市町村民税所得割額
            _cell = dgvEdit5.Rows(0).Cells(4)
            ' Municipal amount for guardian 2: required with the same 1 to 99 and range ladder
            ' when the confirmation maps to code 1; otherwise range only.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(3).Value) AndAlso _
                    clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Rows(0).Cells(3).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then
                    If Not clsCommon.CheckSetValue(_cell.Value) Then
                        'メッセージ表示
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_004", _
                                                                                     "保護者2の市町村民税所得割額", _
                                                                                     "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False

                    ElseIf clsCommon.CheckNumRange(_cell.Value, 1, 99) Then
                        'メッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_005", _
                                                                                     "", "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then

                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者2の市町村民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者2の市町村民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                    Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                    'DGVでのメッセージ表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                 "MSG_006", _
                                                                                 "保護者2の市町村民税所得割額", _
                                                                                 "0", "9999999"), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            _cell = Nothing
            '保護者2の道府県民税所得割額
            _cell = dgvEdit5.Rows(0).Cells(5)
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(3).Value) AndAlso _
                    clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5.Rows(0).Cells(3).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then
                    ' Prefectural amount for guardian 2: required only when the start month uses
                    ' prefectural tax, mirroring the guardian 1 rule.
                    If Not clsCommon.CheckSetValue(_cell.Value) AndAlso _
                            CBool(clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString())) Then

                        'DGVでのメッセージ表示
                        'MSG_004=必須項目が未入力です。\n {0}を入力して下さい。
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_004", _
                                                                                     "保護者2の道府県民税所得割額", _
                                                                                     "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False

                    ElseIf clsCommon.CheckSetValue(_cell.Value) AndAlso _
                      clsCommon.CheckNumRange(_cell.Value, 1, 99) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_005", _
                                                                                     "", "", ""), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then

                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者2の道府県民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                        Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                        'DGVでのメッセージ表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                     "MSG_006", _
                                                                                     "保護者2の道府県民税所得割額", _
                                                                                     "0", "9999999"), _
                                                             MessageBoxIcon.Exclamation, _
                                                             MessageBoxButtons.OK, _
                                                             MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(_cell.Value) AndAlso _
                    Not clsCommon.CheckNumRange(_cell.Value, 0, 9999999) Then
                    'DGVでのメッセージ表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, _
                                                                                 "MSG_006", _
                                                                                 "保護者2の道府県民税所得割額", _
                                                                                 "0", "9999999"), _
                                                         MessageBoxIcon.Exclamation, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            _cell = Nothing

        Catch ex As Exception
            clsCommon.subException(Me, ex)
            ' Any exception, including a database failure rethrown from chkExistDBData, is
            ' reported and counted as a failed check, so the record is not written back.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 申請しない人が選択された時にデータベース内に既にその情報が存在する場合にはTrueを返す
    ''' </summary>
    Private Function chkExistDBData() As Boolean
        ' Counts saved credit-system BASE records with this certification id for the current
        ' school type, school and course in the school's database file.
        chkExistDBData = False

        Dim sqlDt As New DataTable
        Try
            Using _db As New clsDBCommon
                '対象コンフィグファイルグループをオープン
                Try
                    ' Opens the database file whose path was fixed when the form was created, then
                    ' fills sqlDt with the single-row count from CreateSQL_JksBaseData_Search.
                    _db.Open(strSchoolFile)
                    _db.Fill(CreateSQL_JksBaseData_Search(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID").ToString), sqlDt)
                Catch ex As Exception
                    Throw ex
                Finally
                    ' Close runs in this inner Finally whether or not Fill succeeds, before Using
                    ' disposes the object.
                    _db.Close()
                End Try
            End Using

            ' COUNT(*) without GROUP BY always returns one row. The result is True for one or
            ' more matches.
            If sqlDt.Rows(0)("COUNT") >= 1 Then
                ' Any count of 1 or more returns True. The function's default result is False.
                chkExistDBData = True
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Private Function CreateSQL_JksBaseData_Search(ByVal certificationid As String) As String
        Try
            ' Builds the count query as text. Each string value has single quotes doubled, so a'b
            ' becomes a''b and cannot end the literal early.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                            "[" & FRM_ID & "][" & FRM_NAME & "]" & _
                                            "CreateSQL_JksBaseData_Search：開始", Nothing)

            Dim stb As New StringBuilder
            ' The alias COUNT is the column name chkExistDBData reads from the result row.
            stb.AppendLine("SELECT COUNT(*) AS COUNT ")
            stb.AppendLine("FROM T_JKSDAITYO_BASE ")
            stb.AppendLine("WHERE CERTIFICATION_ID = '" & Replace(certificationid.ToString, "'", "''") & "' ")
            stb.AppendLine(" AND SCHOOL_SYU = '" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            stb.AppendLine(" AND SCHOOL_ID = '" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            stb.AppendLine(" AND COURSE = '" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")
            ' CREDIT_FLAG 1 limits the count to credit-based records, the same flag value CalcData
            ' writes.
            stb.AppendLine(" AND CREDIT_FLAG = 1 ")

            Return stb.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                            "[" & FRM_ID & "][" & FRM_NAME & "]" & _
                                            "CreateSQL_JksBaseData_Search：終了", Nothing)
        End Try
    End Function

End Class
