' Edits the records of a shared DataSet one at a time, spreading the current record over six
' one-row grids and a checkbox. The constructor loads the master limits, prepares the grids, fills
' them from row dtIndex, and then runs setCellValidated to lock or unlock the income columns. The
' Back, Next and Apply buttons each validate with chkDgvAllVal and check for tab characters. They
' then call updateDataRow, which copies the grid values into the base and income rows and calls
' CalcData to rebuild the state, addition and detail rows that share the record's ROW_ID. While
' the user types, setCellValidated recomputes the income total and the income-limit/addition
' category, using blnCellValidating to block re-entry from its own cell writes.
Imports System.Globalization

''' <summary>
''' The DataSet handed to the constructor is kept by reference, so every write made through
''' updateDataRow and CalcData lands in the caller's own tables. Row dtIndex of the base table and
''' row dtIndex of the income table are assumed to describe the same record, because both are
''' addressed by that one position.
''' </summary>
Public Class frmSCRA010002
    Private Const FRM_ID As String = "frmSCRA010002"                                '画面ID
    Private Const FRM_NAME As String = "受給資格申請(詳細画面)"                    '画面名

    Private Const C_CATEGORY_COURSE As String = "課程"                              'カテゴリ - 課程
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"                      'カテゴリ - 学校種別
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"                 'カテゴリ - 所得確認
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"         'カテゴリ - 所得制限・加算の区分
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"         'カテゴリ - 申請しない人（希望しない人）
    Private Const C_CODE_2 As String = "2"                                          'コード - 2

    'DB用定数
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"               '受給台帳_収入
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"                   '受給台帳_基本
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"                 '受給台帳_状況
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"                 '受給台帳_加算
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"               '受給台帳_詳細

#Region "グローバル変数定義"
    ''' <summary>
    ''' The constructor replaces this with the caller's DataSet before any method reads it.
    ''' </summary>
    Private dtSet As DataSet = New DataSet       'データソース表格
    ''' <summary>
    ''' Position shared by the base and income tables. Assigning Nothing to an Integer gives 0. The
    ''' Back and Next buttons keep it between 0 and the base table's row count minus one.
    ''' </summary>
    Private dtIndex As Integer = Nothing         '前のデータの行数      
    ''' <summary>
    ''' Only row 0 is read, for MONTH_GENDO here and in setDataGridView and for GENDO_KIKAN in
    ''' chkDgvAllVal. The lookup must return at least one row or the constructor stops at the next
    ''' line.
    ''' </summary>
    Private drGendoMaster As DataRow()           '限度月額のマスターデータ
    ''' <summary>
    ''' When True, dgvEdit1 column 0 is shown and column 1 is hidden; when False, the reverse. When
    ''' False, chkDgvAllVal also rejects a guardian confirmation whose code value is 3.
    ''' </summary>
    Private bdspFlg As Boolean                   '表示/非表示のフラグを格納する
    ''' <summary>
    ''' Zero makes dgvEdit1 column 0 editable; any other value makes it read-only (see
    ''' setDisplayMode).
    ''' </summary>
    Private iDesFlg As Integer = 0               'データ有無のフラグを格納する
    ''' <summary>
    ''' Monthly limit text taken once from the master. CalcData converts it to Decimal, so it must
    ''' hold a numeric string.
    ''' </summary>
    Private strGendogaku As String = ""          '限度月額
    Private strSchoolFile
    ''' <summary>
    ''' Set while setCellValidated runs, so the CellValueChanged and CheckedChanged events raised by
    ''' its own cell writes return at once instead of recursing.
    ''' </summary>
    Private blnCellValidating As Boolean = False  'setCellValidated 実行中
#End Region

    ''' <summary>
    ''' Receives the caller's DataSet, the starting row index, the display flag and the decision
    ''' flag, then builds the form and shows that row. Any exception during setup goes to
    ''' subException, and the remaining steps are skipped.
    ''' </summary>
    Public Sub New(ByRef dstUser As DataSet, ByVal iRowIndex As Integer, ByVal bdispFlg As Boolean, ByVal iDesideFlg As Integer)
        strSchoolFile = clsDefine._strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", _
                                                                           clsDefine._strTDFKCode, _
                                                                           clsDefine._strSchoolShu, _
                                                                           clsDefine._strSchoolCode)
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "New：開始", Nothing)

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            Call InitializeComponent()

            ' InitializeComponent() 呼び出しの後で初期化を追加します。
            dtSet = dstUser
            dtIndex = iRowIndex
            bdspFlg = bdispFlg
            iDesFlg = iDesideFlg
            'マスタ取得した値を表示する
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Throws if the master lookup returned no rows, which skips every step below.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString

            ' The order matters. subInit sets the column value types and fills the combo lists,
            ' and setDataGridView depends on those combo items when it fills in default
            ' confirmation values.
            Call Me.subInit()
            '表示/非表示の設定
            Call Me.setDisplayMode()

            'データを取得する
            Call Me.setDataGridView()

            ' Passing True refreshes the read-only state and clears locked cells but skips the
            ' income-limit recalculation. Because of that, the category shown is the one stored on
            ' the record rather than a freshly computed one.
            Call Me.setCellValidated(True)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "New：終了", Nothing)
        End Try
    End Sub

    ''・・・・・・・・画面制御フラグ - START・・・・・・・・・・'

    Private Sub frmSCRA010002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The Load event only writes trace logs; all setup is done in the constructor.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "frmSCRA010002_Load：開始", Nothing)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "frmSCRA010002_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 前へボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideBack_Click：開始", Nothing)

            ' Mode 1 puts the screen into its busy state and mode 2 restores it. The Finally block
            ' always runs mode 2, even when validation exits early.
            Call clsCommon.subScreenProgress(Me, 1)
            ' 入力チェックを行う
            If Not chkDgvAllVal() Then
                Exit Sub
            End If

            'タブチェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            ' The current row is written back and recalculated before the index moves. If
            ' validation fails, this is not reached and the index stays where it was.
            Call updateDataRow()
            ' On the first row the index is put back to 0 and the grids are not reloaded. The
            ' current row has still been written and recalculated by updateDataRow.
            dtIndex = dtIndex - 1
            If dtIndex < 0 Then
                dtIndex = 0
            Else
                Call setDataGridView()

                Call setCellValidated(True)
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 次へボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideNext.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideNext_Click：開始", Nothing)

            Call clsCommon.subScreenProgress(Me, 1)
            ' 入力チェックを行う
            If Not chkDgvAllVal() Then
                Exit Sub
            End If

            'タブチェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            Call updateDataRow()
            dtIndex = dtIndex + 1
            ' With 3 base rows and the index at 2, the increment gives 3, which exceeds 2, so the
            ' index returns to 2. The last row stays shown after being saved.
            If dtIndex > dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 Then
                dtIndex = dtIndex - 1
            Else
                Call setDataGridView()

                Call setCellValidated(True)
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 反映ボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideEnd_Click：開始", Nothing)

            Call clsCommon.subScreenProgress(Me, 1)

            ' 入力チェックを行う
            If Not chkDgvAllVal() Then
                Exit Sub
            End If

            'タブチェック
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            ' Only the current row is written here. Rows reached earlier with Back or Next were
            ' already saved when the user left them.
            Call updateDataRow()

            Call clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnClose_Click：開始", Nothing)

            ' Closes without calling updateDataRow, so edits to the current grids are not copied
            ' into dtSet. The default button is the second one (Cancel), so pressing Enter keeps
            ' the form open.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "btnClose_Click：終了", Nothing)
        End Try
    End Sub

#Region "DGVイベント"
    ''' <summary>
    ''' dgv_共通イベント（暗黙的な型変換）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
        Handles dgvEdit6.DataError, dgvEdit5.DataError, dgvEdit4.DataError, dgvEdit3.DataError, dgvEdit2.DataError, dgvEdit1.DataError
        ' Raised when text typed into a cell cannot be converted to the column's ValueType.
        ' Integer columns accept a trailing 月, and DateTime columns accept eight compact digits.
        ' Any other failure shows a warning and reverts the edit.
        Try
            Dim dgvEdit As DataGridView
            Dim types As Type
            Dim date_cell As String
            Dim dt As Date
            Dim msg As String = ""
            Dim IsReEdit As Boolean = True

            dgvEdit = CType(sender, DataGridView)
            types = dgvEdit.Columns(e.ColumnIndex).ValueType

            If e.Exception IsNot Nothing Then

                ' The raw typed text is read from the text-box editing control, because the cell
                ' value itself failed to convert.
                date_cell = CType(dgvEdit.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue.ToString

                Select Case types
                    Case GetType(Integer)

                        '「月」が入っていた場合は編集を許可するようにする
                        If date_cell.EndsWith("月") Then
                            dgvEdit.CurrentCell.Value = Replace(date_cell, "月", "")
                            CType(dgvEdit.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = Replace(date_cell, "月", "")
                            dgvEdit.EndEdit()
                            IsReEdit = False
                        Else
                            msg = "整数値で入力してください。"
                        End If

                    Case GetType(DateTime)
                        ' Compact input such as eight digits in year-month-day order is parsed
                        ' exactly with the current culture and rewritten as a short date string,
                        ' so the column's DateTime conversion then succeeds.
                        If DateTime.TryParseExact(date_cell, "yyyyMMdd", DateTimeFormatInfo.CurrentInfo, DateTimeStyles.None, dt) Then
                            dgvEdit.CurrentCell.Value = dt.ToShortDateString
                            CType(dgvEdit.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = dt.ToShortDateString
                            dgvEdit.EndEdit()
                            IsReEdit = False
                        Else
                            msg = "日付形式で入力してください。"
                        End If
                End Select

                ' IsReEdit stays True both for unrecognised text and for column types not listed
                ' above. In that case the warning is shown and CancelEdit restores the value that
                ' was there before editing.
                If IsReEdit Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", msg, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    dgvEdit.CancelEdit()
                End If
                e.Cancel = True
            End If

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 一覧の整数値チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit4_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) _
    Handles dgvEdit4.CellValidating
        ' Columns 1, 2, 4 and 5 hold the four guardian income amounts. The check runs only while
        ' the column's format is empty, which is the state CellBeginEdit sets during editing.
        If e.RowIndex > -1 Then
            If e.ColumnIndex = 1 OrElse
                e.ColumnIndex = 2 OrElse
                e.ColumnIndex = 4 OrElse
                e.ColumnIndex = 5 Then
                If Me.dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "" Then

                    Dim dgvSender As DataGridView = CType(sender, DataGridView)
                    '未入力または範囲内の整数値の場合はエラーとしない
                    If Not clsCommon.CheckSetValue(e.FormattedValue) Or
                       clsCommon.CheckSetValue(e.FormattedValue) AndAlso clsCommon.CheckNumRange(e.FormattedValue, 0, 9999999) Then
                        Exit Sub
                    End If

                    'ユーザー入力の値が整数値以外はエラーとする
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    dgvSender.CancelEdit()
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 一覧の値変更チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit4_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
    Handles dgvEdit4.CellValueChanged
        Try
            ' Any change in row 0 triggers a recalculation. For the amount columns, a value that
            ' is set but outside 0 to 9999999 is the one case that skips it. The combo columns 0
            ' and 3 always recalculate, so changing a confirmation code re-locks the amount
            ' columns.
            If e.RowIndex > -1 Then
                If e.ColumnIndex = 1 OrElse
                    e.ColumnIndex = 2 OrElse
                    e.ColumnIndex = 4 OrElse
                    e.ColumnIndex = 5 Then

                    'ユーザー入力の値確認
                    If Not clsCommon.CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Or
                       clsCommon.CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso
                       clsCommon.CheckNumRange(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, 0, 9999999) Then
                        Call setCellValidated(False)
                    End If
                Else
                    Call setCellValidated(False)
                End If
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' 金額・期間の列がフォーカスを取得する場合、書式を解除する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) _
        Handles dgvEdit3.CellBeginEdit
        ' The format is set on the whole column, which is fine because each grid holds one row.
        ' Clearing it lets the user edit plain digits instead of currency or 0月 text. CellEndEdit
        ' below puts the format back.
        Try
            'フォーカスが入っているセルの書式を解除し入力可能にする
            If e.ColumnIndex = 1 OrElse
                e.ColumnIndex = 2 OrElse
                e.ColumnIndex = 5 Then
                Me.dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 金額・期間の列のフォーカスが外れる場合、書式を戻す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
        Handles dgvEdit3.CellEndEdit
        Try
            'フォーカスが外れる場合、書式を戻す
            If e.ColumnIndex = 1 OrElse
                e.ColumnIndex = 2 Then
                ' Columns 1 and 2 go back to whole-currency display, and column 5 goes back to the
                ' month suffix, for example 6 shown as 6月.
                Me.dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
            ElseIf e.ColumnIndex = 5 Then
                Me.dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0月"
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' DabaGridView編集用に書式変換（編集系で）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit4_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) _
        Handles dgvEdit4.CellBeginEdit
        Try
            ' Same format removal as dgvEdit3, for the four income amount columns, so that
            ' CellValidating's range check applies while editing.
            If e.ColumnIndex = 1 OrElse
                e.ColumnIndex = 2 OrElse
                e.ColumnIndex = 4 OrElse
                e.ColumnIndex = 5 Then
                'フォーカスが入っているセルの書式を解除し入力可能にする
                Me.dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' フォーカスが外す場合、書式を変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit4_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
        Handles dgvEdit4.CellEndEdit
        Try
            ' The currency format is restored only when the value is empty or within 0 to 9999999.
            ' An invalid value leaves the format empty, which keeps CellValidating checking that
            ' column. Row 0 is read directly because the grid has a single row.
            If e.ColumnIndex = 1 OrElse
                e.ColumnIndex = 2 OrElse
                e.ColumnIndex = 4 OrElse
                e.ColumnIndex = 5 Then

                'ユーザー入力の値確認
                If Not clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) Or
                       clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) AndAlso
                       clsCommon.CheckNumRange(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value, 0, 9999999) Then
                    '書式を変換して、金額のフォーマットにする
                    Me.dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' フォーカスを取る時に、セルを編集モードに
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
        Handles dgvEdit6.CellEnter, dgvEdit5.CellEnter, dgvEdit4.CellEnter, dgvEdit3.CellEnter, dgvEdit2.CellEnter, dgvEdit1.CellEnter
        ' A single handler serves all six grids, so the grid is identified by its Name.
        Dim dgvSender As DataGridView = CType(sender, DataGridView)
        Try
            ' Column 0 of dgvEdit5 is the read-only total, so it is selected without entering edit
            ' mode.
            If dgvSender.Name = "dgvEdit5" AndAlso
                e.ColumnIndex = 0 Then
                '合計額の列は編集モード状態にしない
                Exit Sub
            End If
            ' Passing True selects the whole cell text, so typing replaces the old value.
            dgvSender.BeginEdit(True)
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' フォーカス移動時別の入力項目へ遷移（Shift+Tabキーで逆循環）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvEdit_Validated(ByVal sender As Object, ByVal e As EventArgs) _
        Handles dgvEdit6.Validated, dgvEdit5.Validated, dgvEdit4.Validated, dgvEdit3.Validated, dgvEdit2.Validated, dgvEdit1.Validated
        '---一覧イベントのタブシフト処理
        Dim dgvSender As DataGridView = CType(sender, DataGridView)

        ' Runs when focus leaves a grid and carries keyboard navigation on to the next input area.
        ' With Shift held it goes to the previous area instead. Mouse-driven focus changes are
        ' ignored because a button is held.
        Try
            'Cell選択か判定し実行
            If Not IsNothing(dgvSender.CurrentCell) Then '取得できないセルではEXEされないようにする

                ' sender is an Object, so MouseButtons and ModifierKeys are reached through late
                ' binding to the shared Control properties.
                If sender.MouseButtons = MouseButtons.None Then
                    If sender.ModifierKeys = Keys.Shift Then
                        If dgvSender.Name = "dgvEdit2" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            Me.dgvEdit1.Focus()
                            ' Backward chain: dgvEdit2 column 0 to dgvEdit1 column 4, dgvEdit3
                            ' column 0 to dgvEdit2 column 1, dgvEdit4 column 0 to the checkbox,
                            ' dgvEdit5 column 0 to dgvEdit4 column 5, and dgvEdit6 column 0 to
                            ' dgvEdit5 column 1.
                            Me.dgvEdit1.Rows(0).Cells(4).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit3" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            Me.dgvEdit2.Focus()
                            Me.dgvEdit2.Rows(0).Cells(1).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit4" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            Me.chkShinseiShinaiHito.Focus()

                        ElseIf dgvSender.Name = "dgvEdit5" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            Me.dgvEdit4.Focus()
                            Me.dgvEdit4.Rows(0).Cells(5).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit6" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            Me.dgvEdit5.Focus()
                            Me.dgvEdit5.Rows(0).Cells(1).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit1" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                        End If

                    Else
                        '受給資格申請(詳細)【生年月日】
                        If dgvSender.Name = "dgvEdit1" AndAlso
                        dgvSender.CurrentCell.ColumnIndex = 4 Then
                            ' Forward chain: dgvEdit1 column 4, dgvEdit2 column 1, dgvEdit3 column
                            ' 5, dgvEdit4 column 5 and dgvEdit5 column 1 each move to the first
                            ' cell of the next area. The checkbox sits between dgvEdit3 and
                            ' dgvEdit4. When the current cell is not the last one of its grid,
                            ' nothing happens.
                            Me.dgvEdit2.Focus()
                            Me.dgvEdit2.Rows(0).Cells(0).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit2" AndAlso
                        dgvSender.CurrentCell.ColumnIndex = 1 Then
                            '---④受給資格申請(詳細)【学校種・課程等】
                            Me.dgvEdit3.Focus()
                            Me.dgvEdit3.Rows(0).Cells(0).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit3" AndAlso
                        dgvSender.CurrentCell.ColumnIndex = 5 Then
                            '---⑤受給資格申請(詳細)【支給限度期間 】
                            Me.chkShinseiShinaiHito.Focus()

                        ElseIf dgvSender.Name = "dgvEdit4" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 5 Then
                            '---⑥受給資格申請(詳細)【保護者2の道府県民税所得割額】
                            Me.dgvEdit5.Focus()
                            Me.dgvEdit5.Rows(0).Cells(0).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit5" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 1 Then
                            '---⑦受給資格申請(詳細)【所得制限・加算の区分】
                            Me.dgvEdit6.Focus()
                            Me.dgvEdit6.Rows(0).Cells(0).Selected = True

                        ElseIf dgvSender.Name = "dgvEdit6" AndAlso
                            dgvSender.CurrentCell.ColumnIndex = 0 Then
                            '備考からの遷移は発動しない
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 【申請しない人（希望しない人）】のバリデートを呼ぶ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkBoxEdit_Validated(sender As System.Object, e As System.EventArgs) _
        Handles chkShinseiShinaiHito.Validated
        Try
            'ユーザー操作の場合
            If sender.MouseButtons = MouseButtons.None Then
                If sender.ModifierKeys = Keys.Shift Then
                    '---「申請しないチェックボックス」から『⑤受給資格申請(詳細)【支給限度期間】』へ
                    Me.dgvEdit3.Focus()
                    Me.dgvEdit3.Rows(0).Cells(5).Selected = True
                Else
                    '---「申請しないチェックボックス」から『⑥受給資格申請(詳細)【保護者1の所得確認】』へ
                    Me.dgvEdit4.Focus()
                    Me.dgvEdit4.Rows(0).Cells(0).Selected = True
                End If

            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' 「申請しない人（希望しない人）」チェックボックスフラグ立てた時に所得計算を呼ぶ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkShinseiShinaiHito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkShinseiShinaiHito.CheckedChanged
        Try
            ' Called with flg False, so toggling the box also recomputes the income-limit category
            ' when both confirmation codes are set. It also fires while setDataGridView assigns
            ' Checked, but only if the value actually changes.
            setCellValidated()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

#End Region

    ''・・・・・・・・画面制御フラグ - END・・・・・・・・・・・'

    '・・・・・・・・INITIALIZE初期処理 - START・・・・・・・・・・'

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Run once from the constructor, before any data is loaded. It fixes the window style,
        ' column value types, read-only columns and combo lists that the rest of the form relies
        ' on.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "subInit：開始", Nothing)

            Call clsCommon.sysInitialize(Me)
            Me.Text = FRM_NAME
            Call clsCommon.getSystemIcon(Me)
            Me.MaximizeBox = False
            Me.FormBorderStyle = FormBorderStyle.FixedSingle

            ' Both labels are red. setCellValidated later hides lblName2 while the checkbox is
            ' checked.
            lblName1.ForeColor = Color.Red
            lblName2.ForeColor = Color.Red

            ' dgv初期設定
            Call clsCommon.dgvInitialize(dgvEdit1, 2)
            Call clsCommon.dgvInitialize(dgvEdit2, 2)
            Call clsCommon.dgvInitialize(dgvEdit3, 2)
            Call clsCommon.dgvInitialize(dgvEdit4, 2)
            Call clsCommon.dgvInitialize(dgvEdit5, 2)
            Call clsCommon.dgvInitialize(dgvEdit6, 2)

            ' dgvEdit4 has six columns of headers, so its header height is sized to fit their
            ' text.
            dgvEdit4.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            'セルの型の設定
            dgvEdit1.Columns(4).ValueType = GetType(DateTime)

            'セルの型の設定
            With dgvEdit3
                ' The ValueType settings decide which branch of the DataError handler applies to
                ' each column. Column 0 shows only year and month, but it holds a full date.
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(3).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
                .Columns(5).DefaultCellStyle.Format = "0月"
            End With

            With dgvEdit4
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
            End With


            ' The total column is typed as Integer so that the value setCellValidated writes is
            ' treated as a number.
            dgvEdit5.Columns(0).ValueType = GetType(Integer)

            'Dgvの読み取り専用参照
            Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, True)
            ' Read-only columns: dgvEdit1 column 1, dgvEdit2 column 1 (course), dgvEdit3 columns 3
            ' (monthly limit from the master) and 4 (planned payment), and dgvEdit5 column 0
            ' (total).
            Call clsCommon.dgvReadOnlyColumn(dgvEdit2, 1, True)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit3, 4, True)
            Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 0, True)

            'コンボボックスの設定
            Call clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(0), C_CATEGORY_SHOTOKU_KAKUNIN, True)
            Call clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(3), C_CATEGORY_SHOTOKU_KAKUNIN, True)

            ' The category list is filtered by the configured school type and course. The display
            ' name chosen here is turned back into the stored code in updateDataRow.
            Call clsCommon.MakeComboSyotokuGendoMaster(dgvEdit5.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, False)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示モードを設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDisplayMode()
        Try

            ' The display flag swaps which of dgvEdit1's first two columns is visible. Both are
            ' still filled by setDataGridView.
            If bdspFlg Then
                '表示
                Me.dgvEdit1.Columns(0).Visible = True
                Me.dgvEdit1.Columns(1).Visible = False
            Else
                '非表示
                Me.dgvEdit1.Columns(0).Visible = False
                Me.dgvEdit1.Columns(1).Visible = True
            End If

            ' Column 0, the register number, becomes read-only whenever the decision flag is
            ' nonzero.
            If iDesFlg = 0 Then
                Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, False)
            Else
                Call clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, True)
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub


    '・・・・・・・・INITIALIZE初期処理 - END・・・・・・・・・・・'

    '・・・・・・・・CONTROL入力チェック処理 - START・・・・・・・・・・・'

    '・・・・・・・・CONTROL入力チェック処理 - END・・・・・・・・・・・'

    '・・・・・・・・CONTROLデータをセットする - START・・・・・・・・・・・'

    ''' <summary>
    ''' 画面情報のデータ表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        ' Rebuilds every grid from row dtIndex, leaving each grid with exactly one row. All other
        ' methods address row 0 on that basis.
        Try

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "setGridDataView：開始", Nothing)

            ' Clearing dgvEdit5 first makes setCellValidated exit early while the other grids are
            ' refilled. This is because its guard tests dgvEdit5.Rows.Count.
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()
            dgvEdit6.Rows.Clear()

            With dgvEdit1
                ' The cell order is register ID, certification ID, name, kana and birthday. The
                ' birthday text is converted to a date for the DateTime column.
                .Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REGISTER_ID").ToString,
                         dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID").ToString,
                         dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME").ToString,
                         dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME_KANA").ToString,
                         clsCommon.cnvDateTime(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIRTHDAY").ToString))
            End With

            With dgvEdit2
                .Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ADDRESS").ToString,
                          clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("COURSE").ToString))
            End With

            With dgvEdit3
                ' Column 3 comes from the master limit, not the record, so it shows the same value
                ' for every record.
                .Rows.Add(clsCommon.cnvDateYearMonth(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("FEES").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REDUCE_AMOUNT").ToString),
                          clsCommon.convArbchar(drGendoMaster(0)("MONTH_GENDO").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ZANKIKAN").ToString))
            End With

            With dgvEdit4
                ' Stored confirmation codes are converted to combo display names, while the four
                ' amounts are passed through convArbchar.
                .Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString),
                          clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString),
                          clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString))
            End With

            With dgvEdit5
                ' The total is computed from the four stored amounts rather than read from the
                ' record. The category code is turned into its display name for the current school
                ' type and course.
                .Rows.Add(clsCommon.cnvMoneyArbcharTotal(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME").ToString,
                                               dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2").ToString,
                                               dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME").ToString,
                                               dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2").ToString),
                          clsCommon.ConvSyotokuGendoName(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource))
            End With

            With dgvEdit6
                .Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU").ToString)
            End With

            '申請しないフラグ
            If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                chkShinseiShinaiHito.Checked = True
            Else
                chkShinseiShinaiHito.Checked = False
            End If

            ' For a record that is being applied for, blank confirmation combos are filled with
            ' the second item of their list. That keeps the later calculation from running with an
            ' empty confirmation.
            If chkShinseiShinaiHito.Checked = False Then
                Dim dgvCbx As DataGridViewComboBoxCell
                If dgvEdit4.Rows(0).Cells(0).Value = "" Then
                    dgvCbx = dgvEdit4.Rows(0).Cells(0)
                    dgvEdit4.Rows(0).Cells(0).Value = dgvCbx.Items(1)
                End If
                If dgvEdit4.Rows(0).Cells(3).Value = "" Then
                    dgvCbx = dgvEdit4.Rows(0).Cells(3)
                    dgvEdit4.Rows(0).Cells(3).Value = dgvCbx.Items(1)
                End If
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "setGridDataView：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' dgvの値を取得し、dtSetに上書き
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateDataRow()
        ' Copies row 0 of each grid into the base and income rows at dtIndex, then calls CalcData
        ' to rebuild the related tables. Callers must have passed chkDgvAllVal first, because the
        ' date and numeric conversions below assume valid values.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "updateDataRow：開始", Nothing)

            Dim registerId
            Dim certificationId As String
            Dim dtStart As Date
            Dim strType As String

            ' The register ID is padded to four digits, for example 7 becomes 0007. The padded
            ' value is both stored and used to derive the certification number.
            registerId = dgvEdit1.Rows(0).Cells(0).Value.PadLeft(4, "0"c)
            certificationId = clsCommon.funcCertificationNum(registerId)
            ' The start month is kept once and written to both APPLY_DAY and START_DT. It is also
            ' passed to funcGeIncomeKikan below.
            dtStart = FormatDateTime(dgvEdit3.Rows(0).Cells(0).Value, DateFormat.ShortDate)

            '基本設定する
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REGISTER_ID") = registerId                                                                '通し番号
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CERTIFICATION_ID") = certificationId                                                      '認定番号
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME") = dgvEdit1.Rows(0).Cells(2).Value            '生徒氏名
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("NAME_KANA") = dgvEdit1.Rows(0).Cells(3).Value       'ふりがな
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIRTHDAY") = FormatDateTime(dgvEdit1.Rows(0).Cells(4).Value, DateFormat.ShortDate) '生年月日
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ADDRESS") = dgvEdit2.Rows(0).Cells(0).Value         '住所
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("APPLY_DAY") = dtStart                                                                     '始期
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("FEES") = dgvEdit3.Rows(0).Cells(1).Value                                            '授業料
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("REDUCE_AMOUNT") = dgvEdit3.Rows(0).Cells(2).Value                                  '減免額
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("START_DT") = dtStart                                                                     '始期
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ZANKIKAN") = dgvEdit3.Rows(0).Cells(5).Value                                       '残期間

            '収入
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("CERTIFICATION_ID") = certificationId
            '保護者1所得確認
            If clsCommon.CheckSetValue(dgvEdit4(0, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = String.Empty
            End If

            '保護者1市町村民税所得割額
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = dgvEdit4.Rows(0).Cells(1).Value
            '保護者1道府県民税所得割額
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = dgvEdit4.Rows(0).Cells(2).Value

            '保護者2所得確認
            If clsCommon.CheckSetValue(dgvEdit4(3, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = String.Empty
            End If


            '保護者2市町村民税所得割額
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = dgvEdit4.Rows(0).Cells(4).Value
            '保護者2道府県民税所得割額
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = dgvEdit4.Rows(0).Cells(5).Value

            ' The category display name in dgvEdit5 is turned back into its code. CalcData
            ' compares this stored code with a freshly computed one to choose STATUS.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN") = clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource)                                                             '加算区分
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KIKAN_KBN") = clsCommon.funcGetKikanKbn(FormatDateTime(dgvEdit3.Rows(0).Cells(0).Value, DateFormat.ShortDate))                      '期間区分
            ' TARGET_YEAR is always the configured processing year, not the year of the start
            ' month.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("TARGET_YEAR") = clsDefine._intShoriNendo
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtStart)

            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("BIKOU") = dgvEdit6.Rows(0).Cells(0).Value              '備考

            ' The flag stays empty unless the box is checked. This matches the comparison made in
            ' setDataGridView.
            strType = String.Empty
            If chkShinseiShinaiHito.Checked = True Then
                strType = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If
            ' All fields must be written before CalcData runs. CalcData reads KASAN_KBN from this
            ' row and overwrites the four income amounts and STATUS.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("SHINSEI_SHINAI_FLG") = strType

            '計算する
            Call CalcData(certificationId)

            '所得確認
            If chkShinseiShinaiHito.Checked = False AndAlso (dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_KAKUNIN") = "3" _
                Or dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_KAKUNIN") = "3") Then
                ' Runs after CalcData, so for a record being applied for, a confirmation code of 3
                ' on either guardian replaces the STATUS chosen there with 4.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 4
            End If

        Catch ex As Exception
            ' The exception is rethrown so that the calling button handler reports it and skips
            ' the navigation or close.
            Throw
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "updateDataRow：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' バリバレトバインド
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setCellValidated(Optional ByVal flg As Boolean = False)
        '明細の行を追加している間（dgvEdit5 の行がまだない）と実行中（セル値の設定による再実行）は何もしない
        If dgvEdit5.Rows.Count = 0 OrElse blnCellValidating Then Exit Sub
        ' This point is reached only when dgvEdit5 has its row and no other call is running. The
        ' flag is cleared in Finally, so an exception cannot leave the method blocked.
        blnCellValidating = True
        Try
            '道府県民税使用の判定
            Dim IsDofukenminzeiUse As Boolean
            ' Whether the prefectural-tax columns (2 and 5) apply is decided from the start month
            ' in dgvEdit3. When it is False they are locked and cleared.
            IsDofukenminzeiUse = clsCommon.IsDofukenminzeiUse(dgvEdit3.Item(0, 0).Value.ToString())

            Dim dgvCbx As DataGridViewCellStyle = dgvEdit4.Columns(0).DefaultCellStyle

            '申請しない人（希望しない人）にチェックがある場合
            If chkShinseiShinaiHito.Checked = True Then
                ' When the box is checked, the guardian amounts are optional. The municipal
                ' columns stay editable, the prefectural ones follow the start-month rule, and the
                ' category is cleared and locked.
                lblName2.Visible = False

                If IsDofukenminzeiUse = True Then
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, False)
                Else
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, True)
                    dgvEdit4(2, 0).Value = ""
                    Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, True)
                    dgvEdit4(5, 0).Value = ""
                End If

                '入力項目確定のため、EndEdit()コール
                dgvEdit4.EndEdit()

                ' The total is still recomputed from whatever amounts remain, even though no
                ' category is selected.
                dgvEdit5(1, 0).Value = ""
                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, True)

                dgvEdit5(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value)

                '入力項目確定のため、EndEdit()コール
                dgvEdit5.EndEdit()
            Else
                ' When the box is unchecked, each guardian's amount columns are locked or unlocked
                ' from that guardian's confirmation code.
                lblName2.Visible = True

                Call clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)

                ' With late binding, a cell holding Nothing compares equal to "", so a blank or
                ' null combo skips the block.
                If dgvEdit4(0, 0).Value <> "" Then
                    ' A confirmation code value of 2 locks and clears both of that guardian's
                    ' amounts. Any other code opens the municipal column, and opens the
                    ' prefectural column only when it applies.
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value) = 2 Then
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, True)
                        dgvEdit4(1, 0).Value = ""
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, True)
                        dgvEdit4(2, 0).Value = ""
                    Else
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                        If IsDofukenminzeiUse = True Then
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                        Else
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, True)
                            dgvEdit4(2, 0).Value = ""
                        End If
                    End If
                    '入力項目確定のため、EndEdit()コール
                    dgvEdit4.EndEdit()
                End If

                ' Guardian 2 follows the same rule as guardian 1, using columns 3, 4 and 5.
                If dgvEdit4(3, 0).Value <> "" Then
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value) = 2 Then
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, True)
                        dgvEdit4(4, 0).Value = ""
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, True)
                        dgvEdit4(5, 0).Value = ""
                    Else
                        Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                        If IsDofukenminzeiUse = True Then
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, False)
                        Else
                            Call clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, True)
                            dgvEdit4(5, 0).Value = ""
                        End If
                    End If

                    '入力項目確定のため、EndEdit()コール
                    dgvEdit4.EndEdit()
                End If

                ' The category is recalculated only when flg is False and both confirmation combos
                ' hold a value. And and AndAlso share precedence, so all three conditions must be
                ' true.
                If flg = False AndAlso dgvEdit4(0, 0).Value <> "" And dgvEdit4(3, 0).Value <> "" Then
                    Dim targetDate As String = String.Empty

                    ' The calculation month is yyyyMM from the start-month cell. When that cell is
                    ' blank or not a date, processing year Y gives Y followed by 04.
                    If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso IsDate(dgvEdit3(0, 0).Value.ToString) Then
                        targetDate = CType(dgvEdit3(0, 0).Value.ToString, Date).ToString("yyyyMM")
                    Else
                        targetDate = clsDefine._intShoriNendo.ToString & "04"
                    End If

                    Dim list As ArrayList
                    list = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, targetDate, clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value), _
                                           dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value), _
                                           dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value, "1")
                    '最後に算出されるもの（加算区分）を所得制限区分にセット
                    If list.Count = 5 Then ' 要素数が5以外の場合は、何もしない
                        ' The result is used only when the list has five elements. Element 4 is
                        ' the category code, which is shown as its display name.
                        dgvEdit5(1, 0).Value = clsCommon.ConvSyotokuGendoName(list.Item(4).ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
                    End If

                    ' The total is refreshed from the amounts, which may just have been cleared
                    ' above.
                    dgvEdit5(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit4(1, 0).Value, dgvEdit4(2, 0).Value, dgvEdit4(4, 0).Value, dgvEdit4(5, 0).Value)

                    '入力項目確定のため、EndEdit()コール
                    dgvEdit5.EndEdit()
                End If
            End If


        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            ' Cleared here so the next user edit can run the recalculation again.
            blnCellValidating = False
        End Try
    End Sub

    '・・・・・・・・CONTROLデータをセットする - End・・・・・・・・・・・'

    '・・・・・・・・データレイアウトと入力チェックを行う処理 - START・・・・・・・・・・・'

    ''' <summary>
    ''' 入力チェックを行う
    ''' </summary>
    ''' <returns>入力チェック制御値</returns>
    ''' <remarks></remarks>
    Private Function chkDgvAllVal() As Boolean

        ' Checks the fields in screen order. The first failure shows one warning and returns
        ' False; True means every check passed. Any exception is reported and also returns False,
        ' so callers never save after an error.
        Dim row As Integer
#Region "グリットコントロールデータの遺漏を検査する"

        Try

#Region "受給資格申請(詳細画面)"

#Region "通し番号 ※"
            ' The register number is required, must be between 1 and 9999, and must not match the
            ' register ID of any other row in the base table.
            With dgvEdit1.Rows(0).Cells(0)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "通し番号", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                ElseIf Not clsCommon.CheckNumRange(.Value, 1, 9999) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "通し番号", "1", "9999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '通し番号の重複チェック
                For row = 0 To dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1

                    '行IDが当行と異なる場合のみチェック
                    If Not row = dtIndex Then
                        '通し番号が既存データと重複している場合
                        If dgvEdit1.Item(0, 0).Value.PadLeft(4, "0"c) = dtSet.Tables(T_JKSDAITYO_BASE).Rows(row)("REGISTER_ID").ToString.PadLeft(4, "0"c) Then

                            'すでに存在していることを表すエラーメッセージを出力する
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            ' Both sides are padded to four digits before comparing, so 12 matches
                            ' a stored 0012. The current row is skipped, so keeping its own number
                            ' is allowed.
                            Return False
                        End If
                    End If
                Next row

            End With
#End Region

#Region "生徒氏名 ※"
            With dgvEdit1.Rows(0).Cells(2)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生徒氏名", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '半角が入力されている場合
                If (Not clsCommon.CheckNameWithFullSpase(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "生徒氏名", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#Region "ふりがな ※"
            With dgvEdit1.Rows(0).Cells(3)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "ふりがな", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '半角が入力されている場合
                If (Not clsCommon.CheckNameWithFullSpase(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "ふりがな", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#Region "生年月日 ※"
            With dgvEdit1.Rows(0).Cells(4)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生年月日", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '年齢取得
                If clsCommon.GetAge(DateTime.Parse(.Value), Today()) < 0 Then
                    ' A negative age means the birth date lies after today.
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", 0, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#Region "開始年月 ※"
            With dgvEdit3.Rows(0).Cells(0)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "開始年月", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                'チェック処理（始期日付）
                If DateTime.Compare(DateTime.Parse("2014/04/01"), DateTime.Parse(.Value)) > 0 Then
                    ' A start month before the fixed earliest start date is rejected. The warning
                    ' receives that date's year and month.
                    Dim startYear As String
                    Dim startMonth As String

                    Dim startDate As Date
                    startDate = DateTime.Parse("2014/04/01")
                    startYear = startDate.ToString("yyyy")
                    startDate = DateTime.Parse("2014/04/01")
                    startMonth = startDate.ToString("MM")

                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", startYear, startMonth, ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '処理年度範囲内チェック
                If DateTime.Compare(DateTime.Parse(.Value), DateTime.Parse(clsDefine._intShoriNendo.ToString & "/04/01")) < 0 Then
                    ' The start month must fall within the processing year. For processing year N,
                    ' the window runs from April 1 of N to March 31 of N+1, inclusive.
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                ' The end of the window is in the year after the processing year.
                Dim endYear As Integer = clsDefine._intShoriNendo + 1

                'チェック処理（終期日付）
                If DateTime.Compare(DateTime.Parse(endYear.ToString() & "/03/31"), DateTime.Parse(.Value)) < 0 Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#Region "授業料（月額）※"
            With dgvEdit3.Rows(0).Cells(1)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "授業料（月額）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                Else
                    '範囲外
                    If (Not clsCommon.CheckNumRange(.Value, 1, 9999999)) Then
                        ' The fee must be at least 1, while the reduction below may be 0. Both are
                        ' capped at 9999999.
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "授業料（月額）", "1", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If
            End With
#End Region

#Region "減免額（月額）※"
            With dgvEdit3.Rows(0).Cells(2)
                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "減免額（月額）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                Else
                    '範囲外
                    If (Not clsCommon.CheckNumRange(.Value, 0, 9999999)) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "減免額（月額）", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If
            End With
#End Region


#Region "減免額<授業料のチェック"
            With dgvEdit3.Rows(0)
                '授業料より減免額が高くなっている場合
                If .Cells(1).Value < .Cells(2).Value Then
                    ' A reduction equal to the fee passes; only a reduction larger than the fee is
                    ' rejected.
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "減免額（月額）", "授業料（月額）", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With

#End Region

#Region "支給限度期間 ※"
            With dgvEdit3.Rows(0).Cells(5)
                '支給残期間がマスタの「限度期間」の範囲外の場合はエラーとする
                Dim gendoKikan As Integer
                ' The upper bound comes from the master. The warning shows both bounds with the
                ' month suffix, for example 1月 to 36月 when the master value is 36.
                gendoKikan = drGendoMaster(0)("GENDO_KIKAN")

                '未入力
                If (Not clsCommon.CheckSetValue(.Value)) Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "支給限度期間", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False

                    '範囲外
                ElseIf (Not clsCommon.CheckNumRange(.Value, 1, gendoKikan)) Then

                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "支給限度期間", "1月", gendoKikan & "月"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#Region "保護者1の所得確認 ※"

            With dgvEdit4.Rows(0).Cells(0)

                ' Confirmation is required only when the box is unchecked. A code value of 3 is
                ' additionally rejected only when bdspFlg is False.
                If chkShinseiShinaiHito.Checked = False Then
                    '未入力
                    If (Not clsCommon.CheckSetValue(.Value)) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者1の所得確認", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False

                        '受理時（受理時チェック）、所得確認<未提出>（所得確認未提出）チェック
                    ElseIf Not bdspFlg AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, .Value) = 3 Then

                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If

            End With
#End Region

#Region "保護者1の市町村民税所得割額"

            With dgvEdit4.Rows(0).Cells(1)
                ' Strict checks apply only when guardian 1's confirmation code value is 1 and the
                ' box is unchecked. In every other case an amount is optional but must lie within
                ' 0 to 9999999.
                If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) AndAlso
                clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(0).Value) = 1 Then
                    If chkShinseiShinaiHito.Checked = False Then
                        '未入力
                        If (Not clsCommon.CheckSetValue(.Value)) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の市町村民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        Else
                            '1～99の値
                            If (clsCommon.CheckNumRange(.Value, 1, 99)) Then
                                ' Amounts from 1 to 99 are rejected on their own, so with the next
                                ' check the accepted values are 0 or 100 to 9999999. For example,
                                ' 50 fails, while 0 and 100 pass.
                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If

                            '0以上数値のチェック
                            If (Not clsCommon.CheckNumRange(.Value, 0, 9999999)) Then

                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If
                        End If
                    Else
                        '0以上数値のチェック（チェック：申請しない人（希望しない人）がチェックあり）
                        If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        End If
                    End If
                Else
                    '0以上数値のチェック
                    If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If

            End With
#End Region

#Region "保護者1の道府県民税所得割額"
            With dgvEdit4.Rows(0).Cells(2)
                If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) AndAlso
                    clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(0).Value) = 1 Then

                    If chkShinseiShinaiHito.Checked = False Then
                        '未入力
                        If Not clsCommon.CheckSetValue(.Value) AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.ToString()) Then
                            ' The prefectural amount is required only when the start month makes
                            ' it apply. Otherwise an empty value skips straight to the
                            ' optional-range checks.
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の道府県民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        Else
                            '1～99の値
                            If clsCommon.CheckSetValue(.Value) AndAlso clsCommon.CheckNumRange(.Value, 1, 99) Then

                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If

                            '0以上数値のチェック
                            If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then

                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If
                        End If
                    Else
                        '0以上数値のチェック（チェック：申請しない人（希望しない人）がチェックあり）
                        If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        End If
                    End If
                Else
                    '0以上数値のチェック
                    If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If

            End With
#End Region

#Region "保護者2の所得確認 ※"

            With dgvEdit4.Rows(0).Cells(3)
                ' Guardian 2's confirmation follows the same rules as guardian 1's.
                If chkShinseiShinaiHito.Checked = False Then
                    '未入力
                    If (Not clsCommon.CheckSetValue(.Value)) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者2の所得確認", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False

                        '受理時（受理時チェック）、所得確認<未提出>（所得確認未提出）チェック
                    ElseIf Not bdspFlg AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, .Value) = 3 Then

                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If
            End With
#End Region

#Region "保護者2の市町村民税所得割額"

            With dgvEdit4.Rows(0).Cells(4)

                ' Guardian 2's municipal amount mirrors guardian 1's: it is strict only for
                ' confirmation code value 1 with the box unchecked.
                If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(3).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(3).Value) = 1 Then
                    If chkShinseiShinaiHito.Checked = False Then
                        '未入力
                        If (Not clsCommon.CheckSetValue(.Value)) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の市町村民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        Else
                            '1～99の値
                            If (clsCommon.CheckNumRange(.Value, 1, 99)) Then
                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If

                            '0以上数値のチェック
                            If (Not clsCommon.CheckNumRange(.Value, 0, 9999999)) Then

                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If
                        End If
                    Else
                        '0以上数値のチェック（チェック：申請しない人（希望しない人）がチェックあり）
                        If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        End If
                    End If
                Else
                    '0以上数値のチェック
                    If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If

            End With
#End Region

#Region "保護者2の道府県民税所得割額"

            With dgvEdit4.Rows(0).Cells(5)

                ' Guardian 2's prefectural amount is required only when the start month makes it
                ' apply.
                If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(3).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4.Rows(0).Cells(3).Value) = 1 Then
                    If chkShinseiShinaiHito.Checked = False Then
                        '未入力
                        If (Not clsCommon.CheckSetValue(.Value)) AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit3.Rows(0).Cells(0).Value.ToString()) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の道府県民税所得割額", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        Else
                            '1～99の値
                            If (clsCommon.CheckSetValue(.Value)) AndAlso clsCommon.CheckNumRange(.Value, 1, 99) Then
                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If

                            '0以上数値のチェック
                            If (clsCommon.CheckSetValue(.Value)) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                Return False
                            End If
                        End If
                    Else
                        '0以上数値のチェック（チェック：申請しない人（希望しない人）がチェックあり）
                        If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        End If
                    End If
                Else
                    '0以上数値のチェック
                    If clsCommon.CheckSetValue(.Value) AndAlso Not clsCommon.CheckNumRange(.Value, 0, 9999999) Then
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        Return False
                    End If
                End If

            End With
#End Region

#Region "受給資格申請(詳細)【所得制限・加算の区分】チェック"
            '受給資格申請(詳細)【所得制限・加算の区分】が未選択の場合はエラーとする
            With dgvEdit5.Rows(0)
                ' The category combo's placeholder text counts as no selection. An empty value is
                ' not rejected here.
                If .Cells(1).Value = "選択してください" Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", C_CATEGORY_KASAN_KUBUN, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If
            End With
#End Region

#End Region
#End Region


        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
            Return False
        End Try
        Return True
    End Function

    '・・・・・・・・データレイアウトと入力チェックを行う処理 - END・・・・・・・・・・・'

    '● 所得計算
    Private Sub CalcData(strCertificationId As String)

        ' Recomputes the record's amounts and STATUS, then replaces the state, addition and detail
        ' rows that share its ROW_ID. It ends with AcceptChanges over the whole DataSet.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "CalcData：開始", Nothing)

            Dim idTmp As Object
            ' ROW_ID links the base row to its income, state, addition and detail rows.
            idTmp = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("ROW_ID")
            Dim drTmp As DataRow = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            'row_idをキーとして該当する収入データを取得し受給台帳_詳細を更新する
            Dim drSelect As DataRow() = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & idTmp & "'")
            ' When no income row has this ROW_ID, nothing is recalculated and AcceptChanges is not
            ' called.
            If drSelect.Length = 0 Then

            Else
                ' For a record being applied for, the four income amounts are replaced by the
                ' calculated values. STATUS becomes 3 when the stored category differs from the
                ' computed one (element 4), and 1 when they match. A checked box always gives 1.
                If Not chkShinseiShinaiHito.Checked Then
                    '所得や、加算の取得する
                    Dim strTargetDate As String = String.Empty

                    If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso IsDate(dgvEdit3(0, 0).Value.ToString) Then
                        Dim tgtDate As Date = CType(dgvEdit3(0, 0).Value.ToString, Date)
                        strTargetDate = tgtDate.ToString("yyyyMM")
                    Else
                        strTargetDate = clsDefine._intShoriNendo.ToString & "04"
                    End If

                    Dim listtmp As ArrayList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strTargetDate, clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(0, 0).Value),
                                                                                dgvEdit4(1, 0).Value,
                                                                                dgvEdit4(2, 0).Value,
                                                                                clsCommon.ConvCodeMasterValue(C_CATEGORY_SHOTOKU_KAKUNIN, dgvEdit4(3, 0).Value),
                                                                                dgvEdit4(4, 0).Value,
                                                                                dgvEdit4(5, 0).Value,
                                                                                "1")

                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME") = listtmp(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_1_INCOME_2") = listtmp(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME") = listtmp(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("GUARDIAN_2_INCOME_2") = listtmp(3).ToString

                    '加算区分が算出結果と異なる場合
                    If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString <> listtmp(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("STATUS") = 1
                End If
                Dim htmlTmp As New Hashtable
                Dim startDate As Date = CType(dgvEdit3(0, 0).Value, Date)
                Dim iZankikan As Integer = CType(dgvEdit3(5, 0).Value, Integer)
                ' The end month is the start plus the remaining period minus one. For example, 12
                ' remaining months end 11 months after the start, covering 12 months inclusive.
                Dim endDate As Date = DateAdd(DateInterval.Month, iZankikan - 1, startDate)
                Dim sikyuGetsu As Decimal = CType(dgvEdit3(1, 0).Value, Decimal)
                Dim genGetsu As Decimal = CType(dgvEdit3(2, 0).Value, Decimal)
                ' The master monthly limit is converted from its stored text here.
                Dim gendoGetsu As Decimal = CType(strGendogaku, Decimal)

                'グリットコントロールから取得したデータで、受給台帳_状況マスター用のデータを作る
                Dim jkshtmp As Hashtable = clsCalcCommon.funcMakeJKSDaityoState(startDate, endDate, "0")
                Dim JKSDTState As Hashtable = Nothing
                Dim DTtmpStart As Date
                Dim DTtmpEnd As Date
                Dim CompEndDate As Date

                ' A period start and end are derived from the start-month cell. The state table is
                ' then marked with 1 from the start up to the end returned by funcCompEndKikan.
                DTtmpStart = clsCommon.funcStartKikan(dgvEdit3(0, 0).Value)
                DTtmpEnd = clsCommon.funcEndKikan(dgvEdit3(0, 0).Value)
                CompEndDate = clsCommon.funcCompEndKikan(endDate, DTtmpEnd)
                jkshtmp = clsCalcCommon.funcModJKSDaityoState(startDate, CompEndDate, "1", jkshtmp)

                '受給台帳_加算用のデータを作る
                JKSDTState = clsCalcCommon.funcMakeJKSDaityoKasan(DTtmpStart, DTtmpEnd, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex)("KASAN_KBN").ToString)

                ' The previous detail rows, the amounts, the limit and both monthly tables feed
                ' the calculation, which returns a new detail table for the period.
                Dim dt As DataTable = clsCalcCommon.funcCalcJKSDaityoDetail(dtSet.Tables(T_JKSDAITYO_DETAIL), startDate, endDate, sikyuGetsu, genGetsu, gendoGetsu, jkshtmp, htmlTmp, JKSDTState)

                ' 詳細より計算
                'CMD:計画支給額算出（詳細）
                Dim monthlypaymentAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(startDate, dt, 3)
                ' Selectors 3, 4 and 5 pick the base, addition and total planned amounts from the
                ' detail table, in that order.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_BASE_AMOUNT") = monthlypaymentAmount
                'CMD:計画加算額
                Dim monthlypaymentKasanAmount = clsCalcCommon.funcGetSikyuGetsugaku(startDate, dt, 4)
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_ADD_AMOUNT") = monthlypaymentKasanAmount
                'CMD:計画給付額
                Dim totalmonthlypaymentAmount = clsCalcCommon.funcGetSikyuGetsugaku(startDate, dt, 5)
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("PLAN_PAY_AMOUNT") = totalmonthlypaymentAmount

                '上書対象行
                Dim dr = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

                'データ保存の前に、既存のデータを削除する
                'ROW_ID一致
                For Each drState As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    ' Rows belonging to this record are marked deleted before the new ones are
                    ' added, so only freshly calculated rows remain after AcceptChanges.
                    If dr("ROW_ID") = drState("ROW_ID") Then drState.Delete()
                Next

                For Each drKasan As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If dr("ROW_ID") = drKasan("ROW_ID") Then drKasan.Delete()
                Next

                For Each drDetail As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If dr("ROW_ID") = drDetail("ROW_ID") Then drDetail.Delete()
                Next
                Dim nYearTmp As Integer
                Dim nYearItem As Integer
                Dim nMonthItem As Integer
                Dim nCnt As Integer

                '受給台帳_状況マスターを保存
                For nYearTmp = 0 To jkshtmp.Keys.Count - 1
                    Dim drjzItem As DataRow
                    ' Each key of the state table is a year, and each value is indexed 1 to 12 to
                    ' fill the monthly columns of one row.
                    nYearItem = jkshtmp.Keys(nYearTmp)
                    drjzItem = dtSet.Tables(T_JKSDAITYO_STATE).NewRow()
                    drjzItem("TARGET_YEAR") = nYearItem

                    'JUKYU_STATE_1~12にデータ格納する
                    For nCnt = 1 To 12
                        drjzItem("JUKYU_STATE_" & nCnt.ToString) = jkshtmp(nYearItem)(nCnt)
                    Next
                    drjzItem("ROW_ID") = idTmp
                    drjzItem("CERTIFICATION_ID") = strCertificationId

                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(drjzItem)
                Next nYearTmp

                '受給台帳_加算を保存
                For nYearTmp = 0 To JKSDTState.Keys.Count - 1
                    Dim drJksdtItem As DataRow
                    nYearItem = JKSDTState.Keys(nYearTmp)
                    drJksdtItem = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow()
                    drJksdtItem("TARGET_YEAR") = nYearItem

                    'KASAN_KBN_1~12にデータ格納する
                    For nCnt = 1 To 12
                        ' The addition table is stored the same way, one row per year with twelve
                        ' monthly category columns.
                        drJksdtItem("KASAN_KBN_" & nCnt.ToString) = JKSDTState(nYearItem)(nCnt)
                    Next
                    drJksdtItem("ROW_ID") = idTmp
                    drJksdtItem("CERTIFICATION_ID") = strCertificationId

                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(drJksdtItem)
                Next nYearTmp

                '受給台帳_詳細を保存
                For nMonthItem = 0 To dt.Rows.Count - 1
                    '行IDを個別に設定する
                    dt.Rows(nMonthItem)("ROW_ID") = idTmp
                    ' The detail rows are stamped with the record's keys before ImportRow copies
                    ' them into the shared detail table.
                    dt.Rows(nMonthItem)("CERTIFICATION_ID") = strCertificationId
                    '受給台帳_詳細DataTableに取り込み
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dt.Rows(nMonthItem))
                Next nMonthItem

                ' This removes the deleted rows and resets the change state of every table in
                ' dtSet, including edits saved earlier for other rows.
                dtSet.AcceptChanges()
            End If

        Catch ex As Exception
            ' The exception is rethrown so that it passes through updateDataRow to the button
            ' handler.
            Throw
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "]" & "[" & FRM_NAME & "]" & "CalcData：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Dgv3_セルの値変更したときに呼ばれるイベント
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">パラメータ．カラムインデックス、行インデックス．</param>
    ''' <remarks></remarks>
    Private Sub dgvEdit3_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit3.CellValueChanged
        ' When a date is present and the fee cell is null or not numeric, the fee is filled from
        ' the school master. A change to the start month also triggers a recalculation.
        Dim drSelect As DataRow()
        Try
            If IsDate(dgvEdit3(0, 0).Value) And (IsDBNull(dgvEdit3(1, 0).Value) Or Not IsNumeric(dgvEdit3(1, 0).Value)) Then
                ' The school master is filtered by the configured prefecture, school type, school
                ' code and course. At least one row must match, or drSelect(0) throws and
                ' subException reports it.
                drSelect = clsDefine._dtSchoolMaster.Select("TDFK_ID ='" & clsDefine._strTDFKCode & "' AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' " &
                               "AND SCHOOL_ID='" & clsDefine._strSchoolCode & "' AND COURSE = '" & clsDefine._strSchoolCource & "'")
                ' Writing the fee raises this event again. The fee is then numeric, so only the
                ' column check below runs on that pass.
                dgvEdit3(1, 0).Value = drSelect(0).Item("MONTH_FEES") 'その時の月額授業料
            End If
            ' The start month affects whether the prefectural columns apply and which calculation
            ' month is used, so it is the only column here that triggers setCellValidated.
            If e.RowIndex > -1 AndAlso e.ColumnIndex = 0 Then
                setCellValidated()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

End Class
