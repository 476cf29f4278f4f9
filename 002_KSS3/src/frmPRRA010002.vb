''' <summary>
''' Edits the records of a caller-supplied DataSet one at a time, showing the row at dtIndex across
''' seven single-row grids and a "申請しない人" checkbox. The constructor runs subInit to type, lock and
''' fill the grid columns, setDataGridView to load the row, and setCellValidated(True) to apply the
''' locking rules. Each decide button runs chkDgvAllVal and the tab check, then updateDataRow.
''' updateDataRow writes the grid values back to T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU, CalcData
''' rebuilds the row's STATE, KASAN and DETAIL child rows, and setStatus recomputes STATUS over
''' every base row. BASE and SYUNYU are both read by the same position dtIndex, so their rows must
''' line up one to one. blnCellValidating stops setCellValidated from re-entering through its own
''' cell writes, and the change and enter handlers are detached while a record is being loaded.
''' </summary>
Public Class frmPRRA010002
    ''' <summary>
    ''' Used as the message-catalog key for GetMessage and as the form tag in every trace log line.
    ''' </summary>
    Private Const FRM_ID As String = "frmPRRA010002"               ' 9.1.0 ADD
    ''' <summary>
    ''' Shown as the window title by subInit and written into every trace log line.
    ''' </summary>
    Private Const FRM_NAME As String = "支給資格審査(詳細情報)"   ' ADD
    ''' <summary>
    ''' Code-master category used to turn the stored COURSE code into the text shown in dgvEdit2.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    ''' <summary>
    ''' Category for the decision combo in dgvEdit4. ConvCodeMaster and ConvCodeMasterValue use it
    ''' to convert between CERTIFICATE_STATUS codes and the texts such as "可", "不可" and "抹消" that
    ''' the handlers compare.
    ''' </summary>
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    Private Const C_CODE_2 As String = "2"
    ''' <summary>
    ''' Passed to ConvCodeMasterValue as both the category and the item name. The code it yields is
    ''' the SHINSEI_SHINAI_FLG value that marks a checked box.
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"
#Region "テーブル種類定数定義"
    ''' <summary>
    ''' Table names used as keys into dtSet. The DataSet passed to the constructor must contain all
    ''' five tables, or the first lookup throws.
    ''' </summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
#End Region

    ''' <summary>
    ''' Holds the caller's DataSet object, not a copy, so every write made by updateDataRow and
    ''' CalcData is visible to the caller after the form closes.
    ''' </summary>
    Private dtSet As New DataSet
    ''' <summary>
    ''' Row position of the record on screen. The same index addresses T_JKSDAITYO_BASE and
    ''' T_JKSDAITYO_SYUNYU, and only the two navigation buttons move it.
    ''' </summary>
    Private dtIndex As Integer
    ''' <summary>
    ''' Limit-master rows for the current school type and course. Only row 0 is read, for
    ''' MONTH_GENDO.
    ''' </summary>
    Private drGendoMaster() As DataRow
    ''' <summary>
    ''' MONTH_GENDO of the first master row as text. CalcData converts it to Decimal, so it must
    ''' hold a number by then.
    ''' </summary>
    Private strGendogaku As String = ""
    ''' <summary>
    ''' Set on entry to setCellValidated and cleared in its Finally block. The cell writes it makes
    ''' can raise CellValueChanged, which calls it again, and this flag makes that nested call
    ''' return at once.
    ''' </summary>
    Private blnCellValidating As Boolean = False  'setCellValidated 実行中

    ''' <summary>
    ''' Path of the school database file: the config folder, then the prefecture code, school type
    ''' and school code joined, with a ".db" extension. It is built when the form instance is
    ''' created, from the clsDefine values at that moment, and chkExistDBData opens it.
    ''' </summary>
    Private strSchoolFile = clsDefine._strConfDbFolder & "\" & _
    String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

    Public Sub New(ByRef dstUser As DataSet, _
                   ByVal iRowIndex As Integer)
        ' Order matters here. The master row must be read before subInit and setDataGridView,
        ' because dgvEdit3 shows MONTH_GENDO from it. setCellValidated(True) must run after the
        ' row is loaded, so that the locks match the loaded values while the stored category is
        ' kept.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：開始", Nothing)
            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            'InitializeComponent() 呼び出しの後で初期化を追加します。
            ' データセット受け取り
            dtSet = dstUser
            ' 配列の開始Index受け取り
            dtIndex = iRowIndex

            ' If the master returns no row, the index 0 access on the next line throws. The Catch
            ' then reports it, and subInit and the grid load are skipped.
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Kept as text for CalcData, which converts it to Decimal as the monthly limit.
            strGendogaku = drGendoMaster(0).Item("MONTH_GENDO").ToString

            '初期処理実行
            subInit()

            '明細にデータセット
            setDataGridView()

            ' セル の入力チェック
            setCellValidated(True)

        Catch ex As Exception
            ' Any failure in the steps above is passed to subException, and the steps after the
            ' failing one do not run.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]New：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only writes the start and end trace lines. All setup is done in the constructor.
    ''' </summary>
    Private Sub frmPRRA010002_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Nothing in this Try can fail except the log call itself.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRRA010002_Load：開始", Nothing)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRRA010002_Load：終了", Nothing)
        End Try
    End Sub



    '反映して次へボタン
    Private Sub btnDecideBack_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideBack.Click
        ' Saves the current record, then moves to the next row. On the last row the record is
        ' saved but the display stays put.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：開始", Nothing)
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 1)

            ' 必須入力とMAX文字数チェック
            If Not chkDgvAllVal() Then
                ' A failed check has already shown its own message. dtIndex and the grids are left
                ' unchanged so the user can correct the input.
                Exit Sub
            End If
            ' 文字入力可能なコントロールの全テキスト内容に対してVBタブ検索
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                ' Stops before anything is written to the DataSet when any text control contains a
                ' tab character.
                Exit Sub
            End If

            '現レコードのテーブルにセット
            updateDataRow()

            '次のレコードを取得
            dtIndex = dtIndex + 1

            ' インデックスがMAX行を超えたら終了
            If dtIndex > dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 Then
                ' Example: with 5 base rows, index 4 becomes 5, which is greater than 4, so it is
                ' set back to 4. The record just saved stays displayed and is not reloaded.
                dtIndex = dtIndex - 1
                Exit Sub
            End If

            '明細にデータセット
            setDataGridView()

            ' セル の入力チェック
            setCellValidated(True)

        Catch ex As Exception
            ' Errors from updateDataRow or the reload land here. By then dtIndex may already point
            ' at the next row.
            clsCommon.subException(Me, ex)
        Finally
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 2)
            ' The log text names a different handler than the one in Handles. It is only a trace
            ' label.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
    '反映して戻るボタン
    Private Sub btnDecideFront_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideFront.Click
        ' Same sequence as the forward button, but it steps back one row and stops at the first.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：開始", Nothing)
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 1)

            ' 必須入力とMAX文字数チェック
            If Not chkDgvAllVal() Then
                Exit Sub
            End If
            ' 文字入力可能なコントロールの全テキスト内容に対してVBタブ検索
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            '現レコードのテーブルにセット
            updateDataRow()

            '前のレコードを取得
            dtIndex = dtIndex - 1

            ' インデックスが先頭行を超えたら終了
            If dtIndex < 0 Then
                ' Example: at index 0 the decrement gives -1, which is set back to 0. The first
                ' record's edits are saved, but the grids are not reloaded.
                dtIndex = 0
                Exit Sub
            End If

            '明細にデータセット
            setDataGridView()

            ' セル の入力チェック
            setCellValidated(True)

        Catch ex As Exception
            ' Errors from updateDataRow or the reload land here. By then dtIndex may already point
            ' at the previous row.
            clsCommon.subException(Me, ex)
        Finally
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub
    '反映して閉じる
    Private Sub btnDecideEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideEnd.Click
        ' Saves and closes only when both checks pass. Otherwise the form stays open, showing
        ' whatever message the failed check raised.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：開始", Nothing)
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 1)

            '入力必須、MAX文字数チェック
            If chkDgvAllVal() Then
                ' 文字入力可能なコントロールの全テキスト内容に対してVBタブ検索
                If Not clsCommon.ContainsVbTabInTextControl(Me, True) Then

                    'データセット更新
                    updateDataRow()

                    clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
                    ' Closes after the record has been written to dtSet. The Finally block then
                    ' runs subScreenProgress(Me, 2) a second time.
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' 2014.11.21 進捗ゲージ対応 start
            clsCommon.subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
    '閉じるボタン
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' Closes without calling updateDataRow, so edits made to the current record since it was
        ' loaded are not written to dtSet. Records already saved by the navigation buttons keep
        ' their changes.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)
            ' Closes only on OK. Button2, Cancel, is the default, so pressing Enter keeps the form
            ' open.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub

#Region "DataGridViewイベント"
    'DataGridView入力値エラー
    Private Sub dgvEdit_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvEdit4.DataError, _
                                                                                                dgvEdit5.DataError, _
                                                                                                dgvEdit6.DataError
        ' Raised when a cell value cannot be converted to the column's ValueType, for example text
        ' typed into one of dgvEdit5's Int32 amount columns.
        Try

            ' The three grids share this handler, so the grid is taken from sender.
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim typeColumnType As Type = dgv.Columns(e.ColumnIndex).ValueType
            Dim strMsgType As String = ""

            ' A DataError without an exception is ignored. Only failed conversions get a message.
            If e.Exception IsNot Nothing Then

                ' Picks the hint that fits the column type. Any other type leaves strMsgType
                ' empty, so MSG_002 is shown with an empty insert.
                Select Case typeColumnType
                    Case GetType(Int32)
                        strMsgType = "整数値で入力してください。"
                    Case GetType(Date)
                        strMsgType = "日付形式で入力してください。"
                End Select

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", strMsgType, "", ""), _
                                            Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                ' CancelEdit puts back the value from before the edit. e.Cancel keeps the grid
                ' from raising the exception itself, and the cell stays current.
                dgv.CancelEdit()
                e.Cancel = True
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Checks the text being typed in the dgvEdit5 amount columns before it is committed. Blank, or
    ''' a whole value from 0 to 9999999, is accepted.
    ''' </summary>
    Private Sub dgvEdit5_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvEdit5.CellValidating
        ' 当該コントロールが表示セルのときのみvalidation
        If e.RowIndex <= -1 Then
            ' Header cells have RowIndex -1 and are never validated.
            Exit Sub
        End If

        ' 整数項目のみ
        If e.ColumnIndex <> 1 AndAlso e.ColumnIndex <> 2 AndAlso e.ColumnIndex <> 4 AndAlso e.ColumnIndex <> 5 Then
            ' Columns 0 and 3 are the income-check combos. Only 1, 2, 4 and 5 hold amounts.
            Exit Sub
        End If

        ' 数値書式のセルならvalidationはパス
        If dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format <> "" Then
            ' CellBeginEdit clears the column format to "" and CellEndEdit sets it back to "C0". A
            ' non-empty format therefore means the cell is not in an edit begun by the user, and
            ' the value is not checked.
            Exit Sub
        End If

        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' 未入力または範囲内ならOK
        If Not clsCommon.CheckSetValue(e.FormattedValue) Or _
            (clsCommon.CheckSetValue(e.FormattedValue) AndAlso _
             clsCommon.CheckNumRange(e.FormattedValue, _
                                     0, _
                                     9999999)) Then
            ' Example: "12345" passes the range and is accepted. "10000000" is above 9999999, so
            ' execution continues to the warning.
            Exit Sub
        End If

        ''表示文字列を取り消して、編集モードを終了する
        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", ""), _
                                        Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
        ' Discards the rejected text and restores the previous value. e.Cancel then keeps focus in
        ' the cell.
        dgv.CancelEdit()
        e.Cancel = True

    End Sub
    '列が変更されたイベント
    Private Sub dgvEdit5_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit5.CellValueChanged
        ' Runs after a dgvEdit5 value is committed. It reapplies the locks and category through
        ' setCellValidated(False), then forces the decision to "不可" when either guardian's income
        ' check is "未提出（書類不備）".
        Try
            ' 当該コントロールが表示セルのときのみ処理
            If e.RowIndex > -1 Then

                ' 整数項目のみ
                If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                    ' An amount that is blank or within 0–9999999 triggers a recompute. An
                    ' out-of-range amount is left for chkDgvAllVal to report, and the category and
                    ' total are not recomputed from it.
                    If Not clsCommon.CheckSetValue(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Or _
                       (clsCommon.CheckSetValue(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso _
                        clsCommon.CheckNumRange(dgvEdit5.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, _
                           0, _
                           9999999)) Then
                        ' False makes setCellValidated recompute the category and total from the
                        ' four amounts, not keep the stored category.
                        setCellValidated(False)
                    End If
                Else
                    ' Columns 0 and 3 are the income-check combos. A change there alters which
                    ' amount cells are locked, so the rules are reapplied.
                    setCellValidated(False)
                End If

            End If

            ' With the checkbox set, setCellValidated has already forced "不可" with the
            ' no-application reason, so this step is skipped.
            If Not chkShinseiShinaiHito.Checked Then
                ' Guardian 1's income check. A blank combo is skipped.
                If dgvEdit5(0, 0).Value <> "" Then
                    If dgvEdit5(0, 0).Value = "未提出（書類不備）" Then
                        dgvEdit4(0, 0).Value = "不可"
                        If Not clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                            ' The default reason is written only when the reason cell is empty, so
                            ' a reason the user typed is kept.
                            dgvEdit4(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi ' 2014.10.23 追加
                        End If
                    End If
                End If
                ' Guardian 2 is checked the same way. Either guardian alone is enough to force
                ' "不可".
                If dgvEdit5(3, 0).Value <> "" Then
                    If dgvEdit5(3, 0).Value = "未提出（書類不備）" Then
                        dgvEdit4(0, 0).Value = "不可"
                        If Not clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                            dgvEdit4(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi
                        End If
                    End If
                End If
                ' コミット
                dgvEdit4.EndEdit()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Runs when dgvEdit6 changes, either the total in column 0 or the category in column 1. In
    ''' both cases it reads the category, and "所得制限" forces the decision to "不可".
    ''' </summary>
    Private Sub dgvEdit6_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit6.CellValueChanged
        Try
            ' setCellValidated also writes here, so this runs after its category recompute as well
            ' as after the user picks a category.
            If dgvEdit6(1, 0).Value <> "" Then
                If dgvEdit6(1, 0).Value = "所得制限" Then
                    dgvEdit4(0, 0).Value = "不可"
                    ' The limit reason is filled in only when the reason cell is empty.
                    If Not clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                        dgvEdit4(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                    End If
                End If
            End If
            ' コミット
            dgvEdit4.EndEdit()

        Catch ex As Exception
            ' Unlike the other handlers, errors are rethrown. They reach the code whose cell write
            ' raised this event, such as setCellValidated's Catch.
            Throw ex
        Finally

        End Try
    End Sub


    'セルが編集された場合
    Private Sub dgvEdit5_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit5.CellBeginEdit
        ' Clears the currency format of the amount column before editing, so the editor shows
        ' plain digits. The format is set on the whole column, which holds the single row.
        Try
            ' 整数項目のみ
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                ' An empty format is what makes dgvEdit5_CellValidating check the typed value.
                dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Puts the "C0" currency display back after an edit, but only when the committed value is
    ''' blank or within 0–9999999.
    ''' </summary>
    Private Sub dgvEdit5_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit5.CellEndEdit
        Try
            ' 整数項目のみ
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 4 OrElse e.ColumnIndex = 5 Then
                ' Row 0 is read directly because setDataGridView adds exactly one row to each
                ' grid.
                If Not clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value) Or _
                   (clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value) AndAlso _
                    clsCommon.CheckNumRange(dgvEdit5.Rows(0).Cells(e.ColumnIndex).Value, _
                           0, _
                           9999999)) Then
                    ' An out-of-range value leaves the format at "", so CellValidating keeps
                    ' checking the cell on the next edit.
                    dgvEdit5.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub
    ''DataGridView Cell Enter
    Private Sub dgvEdit_CellEnter(sender As Object, e As DataGridViewCellEventArgs) _
    Handles dgvEdit1.CellEnter, _
            dgvEdit2.CellEnter, _
            dgvEdit3.CellEnter, _
            dgvEdit4.CellEnter, _
            dgvEdit5.CellEnter, _
            dgvEdit6.CellEnter, _
            dgvEdit7.CellEnter

        ' Shared by all seven grids. Entering any cell opens it for editing at once, so combos and
        ' text cells accept input without another click.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        Try

            ' 合計列は編集モードにしない。
            If dgv.Name = "dgvEdit6" AndAlso e.ColumnIndex = 0 Then
                ' Column 0 of dgvEdit6 is the computed total, which subInit makes read-only. It is
                ' left out of edit mode.
                Exit Sub
            End If

            ' 編集モード開始
            dgv.BeginEdit(True)

        Catch ex As Exception
            ' BeginEdit can fail on a read-only cell. Such errors are reported and the cell stays
            ' selected.
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub
    ' Cell Validated
    Private Sub dgvEdit_Validated(sender As Object, e As EventArgs) _
    Handles dgvEdit1.Validated, _
            dgvEdit2.Validated, _
            dgvEdit3.Validated, _
            dgvEdit4.Validated, _
            dgvEdit5.Validated, _
            dgvEdit6.Validated, _
            dgvEdit7.Validated

        ' Runs when a grid loses focus. For keyboard moves it sends focus to the next or previous
        ' input along the chain dgvEdit1, dgvEdit2, dgvEdit3, checkbox, dgvEdit4, dgvEdit5,
        ' dgvEdit6, dgvEdit7.
        Dim dgv As DataGridView = CType(sender, DataGridView)

        Try

            ' キー操作によるフォーカス遷移時のみ、次の入力欄へ移動する。
            If IsNothing(dgv.CurrentCell) Then Exit Sub ' validation処理中はcurrentを外される
            ' Control.MouseButtons is read through sender. Any pressed button means the user
            ' clicked somewhere, and the click's target is kept.
            If sender.MouseButtons <> Windows.Forms.MouseButtons.None Then Exit Sub

            ' 逆タブの場合
            If sender.ModifierKeys = Keys.Shift Then
                ' Shift means the user tabbed backwards. From column 0 of a grid, focus goes to
                ' the last column of the grid before it (column 3 of dgvEdit1, 1 of dgvEdit2, 5 of
                ' dgvEdit3, 1 of dgvEdit4, 5 of dgvEdit5, 1 of dgvEdit6).
                If dgv.Name = "dgvEdit2" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    dgvEdit1.Focus()
                    dgvEdit1.Rows(0).Cells(3).Selected = True
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit3" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    dgvEdit2.Focus()
                    dgvEdit2.Rows(0).Cells(1).Selected = True
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit4" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    ' The checkbox sits between dgvEdit3 and dgvEdit4 in the chain, so backing out
                    ' of dgvEdit4 lands on it.
                    chkShinseiShinaiHito.Focus()
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit5" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    dgvEdit4.Focus()
                    dgvEdit4.Rows(0).Cells(1).Selected = True
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit6" AndAlso _
                    dgv.CurrentCell.ColumnIndex = 0 Then
                    dgvEdit5.Focus()
                    dgvEdit5.Rows(0).Cells(5).Selected = True
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit7" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    dgvEdit6.Focus()
                    dgvEdit6.Rows(0).Cells(1).Selected = True
                    Exit Sub
                End If

                ' dgvEdit1 is the start of the chain, so there is nothing before it.
                If dgv.Name = "dgvEdit1" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    Exit Sub
                End If
            Else

                ' Forward tabbing: from the last column of a grid, focus goes to column 0 of the
                ' next grid.
                If dgv.Name = "dgvEdit1" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 3 Then
                    dgvEdit2.Focus()
                    dgvEdit2.Rows(0).Cells(0).Selected = True
                    Exit Sub
                End If

                If dgv.Name = "dgvEdit2" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 1 Then
                    dgvEdit3.Focus()
                    dgvEdit3.Rows(0).Cells(0).Selected = True
                    Exit Sub
                End If

                If dgv.Name = "dgvEdit3" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 5 Then
                    ' Forward from dgvEdit3 goes to the checkbox. chkBoxEdit_Validated then
                    ' carries on to dgvEdit4.
                    chkShinseiShinaiHito.Focus()
                    Exit Sub
                End If

                If dgv.Name = "dgvEdit4" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 1 Then
                    dgvEdit5.Focus()
                    dgvEdit5.Rows(0).Cells(0).Selected = True
                    Exit Sub
                End If
                If dgv.Name = "dgvEdit5" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 5 Then
                    dgvEdit6.Focus()
                    dgvEdit6.Rows(0).Cells(0).Selected = True
                    Exit Sub
                End If

                If dgv.Name = "dgvEdit6" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 1 Then
                    dgvEdit7.Focus()
                    dgvEdit7.Rows(0).Cells(0).Selected = True
                    Exit Sub
                End If

                ' dgvEdit7 is the end of the chain, so focus leaves by the normal tab order.
                If dgv.Name = "dgvEdit7" AndAlso _
                   dgv.CurrentCell.ColumnIndex = 0 Then
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub ' dgvEdit_Validated
    ' Cell Validated
    Private Sub chkBoxEdit_Validated(sender As Object, e As EventArgs) _
    Handles chkShinseiShinaiHito.Validated

        ' Links the checkbox into the keyboard chain: Shift goes back to column 5 of dgvEdit3,
        ' otherwise on to column 0 of dgvEdit4.
        Try
            ' A click elsewhere moved focus, so the chain is not applied.
            If sender.MouseButtons <> Windows.Forms.MouseButtons.None Then Exit Sub

            '逆タブの場合
            If sender.ModifierKeys = Keys.Shift Then
                dgvEdit3.Focus()
                dgvEdit3.Rows(0).Cells(5).Selected = True
                Exit Sub
            Else
                dgvEdit4.Focus()
                dgvEdit4.Rows(0).Cells(0).Selected = True
                Exit Sub
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub ' chkBoxEdit_Validated


#End Region


    ''' <summary>
    ''' Runs on user clicks; setDataGridView detaches it while loading a record, so a loaded
    ''' decision is kept. setCellValidated(False) runs first, so the category it recomputes is the
    ''' one read below.
    ''' </summary>
    Private Sub chkShinseiShinaiHito_CheckedChanged(sender As Object, e As EventArgs) Handles chkShinseiShinaiHito.CheckedChanged
        Try
            ' Reapplies the locks for the new state. When checked, this alone forces "不可" with the
            ' no-application reason.
            Call setCellValidated(False)

            ' Unchecked: the decision is derived from the category. A blank category, "選択してください"
            ' or "所得制限" gives "不可", and any other category gives "可".
            If Not chkShinseiShinaiHito.Checked Then
                If clsCommon.CheckSetValue(dgvEdit6(1, 0).Value) Then
                    ' Example: category "所得制限" with an empty reason sets "不可" and the income-limit
                    ' reason. "選択してください" sets "不可" and leaves the reason as it is.
                    If dgvEdit6(1, 0).Value = "選択してください" Or dgvEdit6(1, 0).Value = "所得制限" Then     ' 20150513
                        dgvEdit4(0, 0).Value = "不可"
                        If dgvEdit6(1, 0).Value = "所得制限" Then
                            If Not clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                                dgvEdit4(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                            End If
                        End If
                    Else
                        ' A chosen category other than the limit sets "可". The reason cell is left
                        ' as it is.
                        dgvEdit4(0, 0).Value = "可"
                    End If
                Else
                    ' No category at all means the decision cannot be "可".
                    dgvEdit4(0, 0).Value = "不可"
                End If
            End If
            ' コミット
            dgvEdit4.EndEdit()

        Catch ex As Exception
            ' The decision may be partly updated when an error is reported here.
            clsCommon.subException(Me, ex)
        End Try
    End Sub

    '初期処理
    Private Sub subInit()
        ' Runs once from the constructor, before any record is loaded. It fixes column types,
        ' read-only columns and combo lists for the life of the form.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)
            ' Reads the master again and replaces the array set in the constructor. strGendogaku
            ' is not refreshed here.
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            '画面初期処理
            Call clsCommon.sysInitialize(Me)

            ' The title comes from FRM_NAME, not from the designer.
            Me.Text = FRM_NAME

            '--------------------------------------------
            'アイコン表示
            '--------------------------------------------
            Call clsCommon.getSystemIcon(Me)

            '最大化ボタンの無効化
            MaximizeBox = False

            ' 最大化無効なので、ウィンドウサイズ変更も無効にしておく 20150427
            Me.FormBorderStyle = FormBorderStyle.FixedSingle

            '日付型のDataGridView列指定
            dgvEdit1.Columns(3).ValueType = GetType(DateTime)

            ' dgvEdit3 shows the start month as "yyyy年MM月" and the remaining-month count with
            ' "0月". Int32 column types make a bad conversion raise DataError rather than store
            ' text.
            With dgvEdit3
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(Int32)
                .Columns(2).ValueType = GetType(Int32)
                .Columns(3).ValueType = GetType(Int32)
                .Columns(4).ValueType = GetType(Int32)
                .Columns(5).ValueType = GetType(Int32)
                .Columns(5).DefaultCellStyle.Format = "0月"
            End With

            ' 数値型のDataGridView列指定
            With dgvEdit5
                ' Only the four amount columns are Int32. Columns 0 and 3 are combos and keep
                ' their designer types.
                .Columns(1).ValueType = GetType(Int32)
                .Columns(2).ValueType = GetType(Int32)
                .Columns(4).ValueType = GetType(Int32)
                .Columns(5).ValueType = GetType(Int32)
            End With
            ' The total column of dgvEdit6 is Int32, so the totals written by setCellValidated
            ' must convert to a number.
            dgvEdit6.Columns(0).ValueType = GetType(Int32)

            '--------------------------------------------
            'DataGridView初期化
            '--------------------------------------------
            With Me
                ' dgvEdit1–3, which are made fully read-only below, get the argument 1. The
                ' editable grids dgvEdit4–7 get 2.
                clsCommon.dgvInitialize(dgvEdit1, 1)
                clsCommon.dgvInitialize(dgvEdit2, 1)
                clsCommon.dgvInitialize(dgvEdit3, 1)
                clsCommon.dgvInitialize(dgvEdit4, 2)
                clsCommon.dgvInitialize(dgvEdit5, 2) ' 20150413
                clsCommon.dgvInitialize(dgvEdit6, 2)
                clsCommon.dgvInitialize(dgvEdit7, 2)
            End With

            ' Header height grows to fit the longer headers of dgvEdit5.
            dgvEdit5.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            ' 読取専用セルとする
            With Me
                ' Every column of dgvEdit1–3 is display only. dgvEdit4 starts editable, and
                ' setCellValidated later locks column 0 when the checkbox is set.
                clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit1, 2, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit1, 3, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit2, 0, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit2, 1, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 3, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 4, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 5, True)
                ' Decision and reason start editable and are locked per record by
                ' setCellValidated.
                clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, False)
                clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                ' The total is computed, never typed.
                clsCommon.dgvReadOnlyColumn(dgvEdit6, 0, True) ' 20150519 同意なしの場合は、AIの計算をしない。
            End With

            ' コンボボックス設定
            clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(0), _
                                                 C_CATEGORY_NIS_ST, False)
            ' Both guardian combos use the same income-check category. Its item texts are what
            ' setCellValidated and chkDgvAllVal turn back into codes 1 or 2.
            clsCommon.MakeComboCodeMaster(dgvEdit5.Columns(0), _
                                             C_CATEGORY_INCOME, True)
            clsCommon.MakeComboCodeMaster(dgvEdit5.Columns(3), _
                                 C_CATEGORY_INCOME, True)
            ' Category list for the current school type and course. ConvSyotokuGendoName and
            ' ConvSyotokuGendoCode later convert between these names and the stored KASAN_KBN
            ' code.
            clsCommon.MakeComboSyotokuGendoMaster(dgvEdit6.Columns(1), _
                                                    clsDefine._strSchoolShu, clsDefine._strSchoolCource, _
                                                    True, False)
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    '明細設定
    Private Sub setDataGridView()
        ' Copies the row at dtIndex into the seven grids. dgvEdit1–4 and dgvEdit7 read
        ' T_JKSDAITYO_BASE, while dgvEdit5 and dgvEdit6 read T_JKSDAITYO_SYUNYU at the same index,
        ' and the checkbox follows SHINSEI_SHINAI_FLG.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)
            ' 2014.12.01 ADD
            ' データグリッドクリア
            dgvEdit1.Rows.Clear()
            ' Each grid is emptied so that the Rows.Add calls below leave exactly one row. All
            ' other code addresses row 0 on that basis.
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()
            dgvEdit6.Rows.Clear()
            dgvEdit7.Rows.Clear()
            ' Mono は Rows.Add で値を入れる前に CellEnter（編集開始）を、値を入れると CellValueChanged を
            ' 発生させる（空の編集値が確定されて消える）ので、明細を設定する間は外す
            RemoveHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            ' Without this, adding rows would run the dgvEdit6 handler and could overwrite the
            ' loaded decision with "不可".
            RemoveHandler dgvEdit6.CellValueChanged, AddressOf dgvEdit6_CellValueChanged
            ' CellEnter is detached from every grid, because Rows.Add can move the current cell
            ' and open an edit while a value is still empty.
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6, dgvEdit7}
                RemoveHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next

            ' 認定番号、生徒氏名、ふりがな、生年月日
            dgvEdit1.Rows.Add(New Object() {dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATION_ID").ToString, _
                                                 dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("NAME").ToString, _
                                                 dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("NAME_KANA").ToString, _
                                                 clsCommon.cnvDateTime(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("BIRTHDAY").ToString)})

            ' 住所、学校種・課程等
            dgvEdit2.Rows.Add( _
                New Object() {dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ADDRESS").ToString, _
                              clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, _
                                                       dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("COURSE").ToString)})
            ' 開始年月、授業料(月額)、減免額(月額)、、、
            dgvEdit3.Rows.Add( _
                New Object() {clsCommon.cnvDateTime( _
                                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("APPLY_DAY").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("FEES").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("REDUCE_AMOUNT").ToString), _
                              clsCommon.convArbchar(drGendoMaster(0).Item("MONTH_GENDO").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_PAY_AMOUNT").ToString), _
                              clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ZANKIKAN").ToString)})

            ' 認定可否、認定可否の理由
            dgvEdit4.Rows.Add( _
             New Object() {clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, _
                                                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATE_STATUS").ToString), _
                           dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("REASON").ToString _
                           })

            ' 保護者 1 2 収入のチェック--------------------------------
            ' 保護者1、保護者1収入(年額)--------------------------------
            dgvEdit5.Rows.Add( _
             New Object() {clsCommon.ConvCodeMaster("所得確認", _
                                                     dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_KAKUNIN").ToString), _
                           clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME").ToString), _
                           clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2").ToString), _
                           clsCommon.ConvCodeMaster("所得確認", _
                                                     dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_KAKUNIN").ToString), _
                           clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME").ToString), _
                           clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2").ToString)})

            ' 所得割額の合計、所得制限・加算の区分
            dgvEdit6.Rows.Add( _
             New Object() {clsCommon.cnvMoneyArbcharTotal(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME").ToString, _
                                                          dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2").ToString, _
                                                          dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME").ToString, _
                                                          dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2").ToString), _
                           clsCommon.ConvSyotokuGendoName( _
                                                           dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString, _
                                                            clsDefine._strSchoolShu, _
                                                            clsDefine._strSchoolCource) _
                           })


            ' 備考
            dgvEdit7.Rows.Add( _
             New Object() {dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("BIKOU").ToString})
            ' Reattached only after every grid has its row. From here on, user edits again trigger
            ' the recompute and decision logic, and the caller's setCellValidated(True) applies
            ' the locks.
            AddHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            AddHandler dgvEdit6.CellValueChanged, AddressOf dgvEdit6_CellValueChanged
            ' Restores the shared CellEnter handler on the same seven grids it was removed from.
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6, dgvEdit7}
                AddHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next

            ' チェックボックスON/OFF
            RemoveHandler chkShinseiShinaiHito.CheckedChanged, AddressOf chkShinseiShinaiHito_CheckedChanged
            ' The inner Finally reattaches CheckedChanged even if the flag lookup throws. The
            ' outer Catch then reports the error.
            Try
                ' Only a flag equal to the code the master gives for the no-application item
                ' checks the box. Any other value, empty included, leaves it unchecked.
                If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("SHINSEI_SHINAI_FLG").ToString = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString Then
                    ' CheckedChanged is detached while Checked is assigned, so the stored
                    ' category and decision are kept.
                    Me.chkShinseiShinaiHito.Checked = True
                Else
                    ' Unchecking also runs with the handler detached, so the decision loaded from
                    ' CERTIFICATE_STATUS is kept.
                    Me.chkShinseiShinaiHito.Checked = False
                End If
            Finally
                AddHandler chkShinseiShinaiHito.CheckedChanged, AddressOf chkShinseiShinaiHito_CheckedChanged
            End Try

        Catch ex As Exception
            ' A missing column or a dtIndex beyond either table ends the load here, and the grids
            ' keep only the rows added before the failure.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub


    '変更値をDataSetに保持
    Private Sub updateDataRow()
        Try
            ' Writes the grids back into the current BASE and SYUNYU rows, then recalculates and
            ' sets STATUS. CERTIFICATION_ID is only read, for CalcData.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：開始", Nothing)
            ' ROW_ID, CERTIFICATION_ID へのUpdateは絶対行わないこと
            Dim strCertificationID As Object = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATION_ID")

            '所得情報
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATE_STATUS") = clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, _
                                                                                                                dgvEdit4.Rows(0).Cells(0).Value)
            ' The reason is stored as the raw cell value, not converted to a code.
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("REASON") = dgvEdit4.Rows(0).Cells(1).Value
            ' A blank combo is stored as an empty string, not converted through the master.
            If clsCommon.CheckSetValue(dgvEdit5(0, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_KAKUNIN") = clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5(0, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_KAKUNIN") = String.Empty
            End If
            ' These amounts are written from the grid, but when the checkbox is clear CalcData
            ' overwrites all four with the values returned by funcRsltSyotokuGendo.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME") = dgvEdit5.Rows(0).Cells(1).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2") = dgvEdit5.Rows(0).Cells(2).Value
            If clsCommon.CheckSetValue(dgvEdit5(3, 0).Value) Then
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_KAKUNIN") = clsCommon.ConvCodeMasterValue("所得確認", dgvEdit5(3, 0).Value)
            Else
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_KAKUNIN") = String.Empty
            End If
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME") = dgvEdit5.Rows(0).Cells(4).Value
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2") = dgvEdit5.Rows(0).Cells(5).Value

            ' The shown category name is converted back to its code. CalcData then compares this
            ' code with the recomputed category to pick STATUS 1 or 3.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN") = _
                                        clsCommon.ConvSyotokuGendoCode(dgvEdit6.Rows(0).Cells(1).Value, _
                                                                       clsDefine._strSchoolShu, _
                                                                       clsDefine._strSchoolCource)

            '備考
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("BIKOU") = dgvEdit7.Rows(0).Cells(0).Value

            ' 申請しない人（希望しない人）チェックボックス
            Dim strShinseiShinaiHito As String = String.Empty
            ' Unchecked leaves the flag as an empty string, which setDataGridView reads back as
            ' unchecked.
            If chkShinseiShinaiHito.Checked = True Then
                strShinseiShinaiHito = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If
            ' The flag is stored before CalcData, which also reads the checkbox itself to decide
            ' whether to call the calculation.
            dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("SHINSEI_SHINAI_FLG") = strShinseiShinaiHito

            ' 年額自動計算
            CalcData(strCertificationID)

            ' ステータスセット
            setStatus()

            ' 同意なし一覧に表示するためにステータス設定 20150514
            If Not chkShinseiShinaiHito.Checked _
                AndAlso ((dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_KAKUNIN") = "3" _
                Or dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_KAKUNIN") = "3") _
                And dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATE_STATUS") = "2") Then
                ' Runs after CalcData and setStatus, so it has the final word. Example: checkbox
                ' clear, guardian 2 check "3", and CERTIFICATE_STATUS "2" give STATUS 3, whatever
                ' CalcData set.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 3
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]updateDataRow：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes STATUS for every base row, not just the current one. CERTIFICATE_STATUS "99"
    ''' gives 4 and any value other than "2" gives 2, while "2" keeps the STATUS CalcData or an
    ''' earlier save set.
    ''' </summary>
    Private Sub setStatus()
        ' Rows are used late bound, which is why Item is read through an Object variable.
        For Each item As Object In dtSet.Tables(T_JKSDAITYO_BASE).Rows
            ' Example: the current row with "2" keeps the 1 or 3 set by CalcData, and another row
            ' with "1" becomes 2.
            If item.Item("CERTIFICATE_STATUS") = "2" Then
            Else
                If item.Item("CERTIFICATE_STATUS") = "99" Then
                    item.Item("STATUS") = 4
                Else
                    item.Item("STATUS") = 2
                End If
            End If
        Next
    End Sub

    ' 引数省略可能にする。
    Private Sub setCellValidated(Optional ByVal flg As Boolean = False)

        ' Applies the locking rules for the current row and refreshes the total. flg = True
        ' (loading and navigation) keeps the stored category. flg = False (user edits) recomputes
        ' it from the amounts.
        '実行中（セル値の設定による再実行）は何もしない
        If blnCellValidating Then Exit Sub
        ' Set before any cell write, so CellValueChanged handlers that call back in return at
        ' once.
        blnCellValidating = True
        Try

            ' 所得制限出力学校判定
            Dim existFus As Boolean = clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString)

            '↓↓2014.08.20 障害対応（No.276）↓↓
            Dim operDgvStyle As DataGridViewCellStyle = dgvEdit5.Columns(0).DefaultCellStyle

            ' No-application branch: the decision is locked to "不可", the category is cleared and
            ' locked, and only the amount cells remain, for reference.
            If chkShinseiShinaiHito.Checked Then
                ' 申請しない人の場合
                dgvEdit4(0, 0).Value = "不可"
                ' The default no-application reason fills only an empty reason cell.
                If Not clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                    dgvEdit4(1, 0).Value = clsDefine._strFuninteiRiyuShinseiNashi
                End If
                ' Locking follows the value write, so the forced "不可" cannot be changed while the
                ' box is checked.
                clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, True)
                ' コミット
                dgvEdit4.EndEdit()
                ' 府県民税を使う学校である場合、cell編集可
                If existFus Then
                    ' existFus comes from the start month in dgvEdit3. When it is true, both
                    ' municipal columns (1, 4) and both prefectural columns (2, 5) stay editable.
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, False)
                Else
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)
                    ' When the prefectural tax is not used, columns 2 and 5 are locked and
                    ' cleared, so they add nothing to the total below.
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                    dgvEdit5(2, 0).Value = ""
                    clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                    dgvEdit5(5, 0).Value = ""
                End If
                ' コミット
                dgvEdit5.EndEdit()
                ' Clearing the category here also runs dgvEdit6_CellValueChanged. It finds no
                ' "所得制限" and makes no change to the decision.
                dgvEdit6(1, 0).Value = ""
                clsCommon.dgvReadOnlyColumn(dgvEdit6, 1, True)
                ' The total is the sum of the four amount cells as they stand after the clearing
                ' above.
                dgvEdit6(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit5(1, 0).Value, _
                                                              dgvEdit5(2, 0).Value, _
                                                              dgvEdit5(4, 0).Value, _
                                                              dgvEdit5(5, 0).Value)
                ' コミット
                dgvEdit6.EndEdit()
            Else
                ' 通常
                clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, False)
                ' コミット
                dgvEdit4.EndEdit()
                ' Normal branch: the decision and category are unlocked again, undoing the locks
                ' of the checked state.
                clsCommon.dgvReadOnlyColumn(dgvEdit6, 1, False)
                ' コミット
                dgvEdit6.EndEdit()

                ' Guardian 1: an income-check code of 2 locks and clears both of its amounts.
                ' Otherwise the municipal amount opens, and the prefectural amount follows
                ' existFus.
                If dgvEdit5(0, 0).Value <> "" Then
                    ' 世帯確認 = 課税の場合
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(0, 0).Value) = 2 Then
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, True)
                        dgvEdit5(1, 0).Value = ""
                        ' 20150406 ↓
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                        dgvEdit5(2, 0).Value = ""
                    Else
                        ' Code 1, or any code other than 2, opens the municipal amount.
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                        ' 府県民税を使う学校である場合、既存値を表示
                        If existFus Then
                            ' The prefectural amount keeps its value when the start month uses
                            ' that tax, and is cleared and locked when it does not.
                            clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, False)
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit5, 2, True)
                            dgvEdit5(2, 0).Value = ""     ' 20150406 ↑
                        End If
                    End If
                    ' コミット
                    dgvEdit5.EndEdit()
                End If
                ' Guardian 2 follows the same rules, with columns 4 and 5.
                If dgvEdit5(3, 0).Value <> "" Then
                    ' 世帯確認 = 課税の場合
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(3, 0).Value) = 2 Then
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, True)
                        dgvEdit5(4, 0).Value = ""
                        ' 20150406 ↓
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                        dgvEdit5(5, 0).Value = ""
                    Else
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 4, False)
                        ' 府県民税を使う学校である場合、既存値を表示
                        If existFus Then
                            clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, False)
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit5, 5, True)
                            dgvEdit5(5, 0).Value = ""     ' 20150406 ↑
                        End If
                    End If
                    ' コミット
                    dgvEdit5.EndEdit()
                End If

                ' The category and total are recomputed only for user edits (flg False) and only
                ' when both guardians' checks are chosen. Loading passes True, so the stored
                ' category is shown unchanged.
                If Not flg AndAlso (dgvEdit5(0, 0).Value <> "" And dgvEdit5(3, 0).Value <> "") Then
                    Dim strTaishoYm As String = String.Empty

                    ' The target month comes from the start month shown in dgvEdit3. Example: a
                    ' start in month 6 of year Y gives "Y06".
                    If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso _
                       IsDate(dgvEdit3(0, 0).Value.ToString) Then
                        strTaishoYm = CDate(dgvEdit3(0, 0).Value.ToString).ToString("yyyyMM")
                    Else
                        ' Without a usable start date, the target month becomes the processing
                        ' year followed by "04". A year value Y gives "Y04".
                        strTaishoYm = clsDefine._intShoriNendo.ToString & "04"
                    End If

                    ' Sends both guardians' income-check codes and all four amounts, plus the
                    ' constant "1", to the limit calculation.
                    Dim listRs As ArrayList = _
                        clsCommon.funcRsltSyotokuGendo( _
                            clsDefine._strSchoolShu, _
                            clsDefine._strSchoolCource, _
                            strTaishoYm, _
                            clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(0, 0).Value), _
                            dgvEdit5(1, 0).Value, _
                            dgvEdit5(2, 0).Value, _
                            clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(3, 0).Value), _
                            dgvEdit5(4, 0).Value, _
                            dgvEdit5(5, 0).Value, _
                            "1")

                    ' Only a five-element result replaces the category. Element 4 is the category
                    ' code, which is converted to the name shown in the combo.
                    If listRs.Count = 5 Then
                        dgvEdit6(1, 0).Value = clsCommon.ConvSyotokuGendoName(listRs(4).ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
                    End If

                    ' The total is refreshed from the four amount cells, whether or not the
                    ' category changed.
                    dgvEdit6(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit5(1, 0).Value, _
                                                                          dgvEdit5(2, 0).Value, _
                                                                          dgvEdit5(4, 0).Value, _
                                                                          dgvEdit5(5, 0).Value)
                    ' コミット
                    dgvEdit6.EndEdit()

                End If

            End If
            operDgvStyle = Nothing
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' Cleared even when an error was reported, so later edits can run the rules again.
            blnCellValidating = False
        End Try
    End Sub

    '各種支給額の再計算

    Private Sub CalcData(ByVal strCertificationId As String)
        ' Recalculates the current record. It sets STATUS, stores the incomes and category-related
        ' amounts, and replaces the record's STATE, KASAN and DETAIL rows with rebuilt ones.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：開始", Nothing)
            ' ROW_ID ties the base row to its SYUNYU row and to all rebuilt child rows.
            Dim strRowID As Object = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ROW_ID")

            'チェックデータ取得
            Dim drBase As DataRow = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            ' The value is placed in quotes in a Select filter, so the match is made on the ROW_ID
            ' text.
            Dim dr() As DataRow = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & strRowID & "'")

            ' Without a matching SYUNYU row nothing is recalculated, and STATUS and the child
            ' tables stay as they were.
            If dr.Length = 0 Then
                Exit Sub
            End If

            ' 同意なしならAIの計算は行わない 20150518
            If Not chkShinseiShinaiHito.Checked Then


                ' Filled only when the checkbox is clear. With the box checked the income fields
                ' keep the grid values written by updateDataRow.
                Dim listRs As ArrayList
                Dim strTaishoYm As String = String.Empty

                ' Same target-month rule as setCellValidated, so both calls to
                ' funcRsltSyotokuGendo see the same month.
                If Not String.IsNullOrEmpty(dgvEdit3(0, 0).Value.ToString) AndAlso _
                   IsDate(dgvEdit3(0, 0).Value.ToString) Then
                    Dim dateDT As DateTime = CDate(dgvEdit3(0, 0).Value.ToString)
                    strTaishoYm = dateDT.ToString("yyyyMM")
                Else
                    strTaishoYm = clsDefine._intShoriNendo.ToString & "04"
                End If


                ' The same inputs as the recompute in setCellValidated. Here the result is written
                ' to the DataSet instead of the grid.
                listRs = _
                    clsCommon.funcRsltSyotokuGendo( _
                         clsDefine._strSchoolShu, _
                         clsDefine._strSchoolCource, _
                         strTaishoYm, _
                         clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(0, 0).Value), _
                         dgvEdit5(1, 0).Value, _
                         dgvEdit5(2, 0).Value, _
                         clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5(3, 0).Value), _
                         dgvEdit5(4, 0).Value, _
                         dgvEdit5(5, 0).Value, _
                         "1")

                ' Elements 0 to 3 replace the four amounts just written from the grid, in the
                ' order guardian 1 municipal, guardian 1 prefectural, guardian 2 municipal,
                ' guardian 2 prefectural.
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME") = listRs(0).ToString
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2") = listRs(1).ToString
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME") = listRs(2).ToString
                dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2") = listRs(3).ToString

                ' 区分が変更された場合、ステータスを3とする
                If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString <> listRs(4).ToString Then
                    ' KASAN_KBN still holds the category chosen on screen. Example: if the user's
                    ' code differs from listRs(4), STATUS becomes 3, and a match gives 1.
                    ' setStatus later overrides both unless CERTIFICATE_STATUS is "2".
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 3
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
                End If

            Else
                ' With the checkbox set, no category comparison is made, and STATUS starts at 1.
                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
            End If

            ' 入力フォームからデータを取得
            Dim hasGetsugaku As New Hashtable
            ' Start month of dgvEdit3 as a Date. A blank cell fails this conversion, and the error
            ' goes to the Catch below.
            Dim dtTaisyoDate As Date = dgvEdit3(0, 0).Value()
            ' Column 5 holds the remaining-month count.
            Dim intRyouShimaiSu As Integer = dgvEdit3(5, 0).Value()
            ' Last month equals the start plus (count − 1) months. Example: a start in month 4
            ' with 12 remaining months ends in month 3 of the next year.
            Dim dtLastDate As Date = DateAdd(DateInterval.Month, intRyouShimaiSu - 1, dtTaisyoDate)
            ' Columns 1 and 2 of dgvEdit3 hold FEES and REDUCE_AMOUNT as loaded by
            ' setDataGridView.
            Dim decKojoMaeSu As Decimal = dgvEdit3(1, 0).Value
            Dim decKojoGoSu As Decimal = dgvEdit3(2, 0).Value
            ' MONTH_GENDO text converted to Decimal. Text that is not numeric throws here.
            Dim decMonthGendo As Decimal = strGendogaku

            ' 時系列給付状況（対象年度ごとに１２ヵ月の配列）の初期生成
            Dim dicSikyuJokyo As Hashtable = clsCalcCommon.funcMakeJKSDaityoState(dtTaisyoDate, dtLastDate, "0")

            ' Start and end of the period come from the start month, and funcCompEndKikan combines
            ' that end with dtLastDate to bound the state marking below.
            Dim dtSikyuDate As Date = clsCommon.funcStartKikan(dgvEdit3(0, 0).Value)
            Dim dtLastKikan As Date = clsCommon.funcEndKikan(dgvEdit3(0, 0).Value)
            Dim dtSikyuEndDate As Date = clsCommon.funcCompEndKikan(dtLastDate, dtLastKikan)

            ' 28.05.22 追加 start
            If dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATE_STATUS") = "2" Then
                ' 同意ありならそのまま支給停止状態を記録
                dicSikyuJokyo = clsCalcCommon.funcModJKSDaityoState(dtTaisyoDate, dtSikyuEndDate, "2", dicSikyuJokyo)
            Else
                ' 同意なしなら全期間支給停止として記録
                dicSikyuJokyo = clsCalcCommon.funcModJKSDaityoState(dtTaisyoDate, dtSikyuEndDate, "99", dicSikyuJokyo)
            End If
            ' 28.05.22 追加 end


            ' 所得制限・加算区分の計算
            Dim dicKasanKbn As Hashtable = clsCalcCommon.funcMakeJKSDaityoKasan(dtSikyuDate, dtLastKikan, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString)


            ' 金額計算
            Dim dataAfter As DataTable = clsCalcCommon.funcCalcJKSDaityoDetail(dtSet.Tables(T_JKSDAITYO_DETAIL), dtTaisyoDate, dtLastDate, decKojoMaeSu, decKojoGoSu, decMonthGendo, dicSikyuJokyo, hasGetsugaku, dicKasanKbn)

            ' Arguments 3, 4 and 5 select the base, the additional and the total monthly amounts
            ' from the calculated detail rows, and they are stored as PLAN_BASE_AMOUNT,
            ' PLAN_ADD_AMOUNT and PLAN_PAY_AMOUNT.
            Dim decSikyuGaku As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtTaisyoDate, dataAfter, 3)
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_BASE_AMOUNT") = decSikyuGaku
            Dim decSikyuAddGaku As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtTaisyoDate, dataAfter, 4)
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_ADD_AMOUNT") = decSikyuAddGaku
            Dim decTotalGaku As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtTaisyoDate, dataAfter, 5)
            ' PLAN_PAY_AMOUNT is what dgvEdit3 shows the next time this record is loaded.
            dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_PAY_AMOUNT") = decTotalGaku

            ' Reference to the current base row, used to match child rows by ROW_ID.
            Dim rowB As DataRow = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

            ' Removes the record's existing state rows, so the rows built below replace them
            ' instead of adding a second set.
            For Each rowS As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                If rowB("ROW_ID") = rowS("ROW_ID") Then
                    rowS.Delete()
                End If
            Next

            ' Same removal for the category-by-month rows.
            For Each rowK As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                If rowB("ROW_ID") = rowK("ROW_ID") Then
                    rowK.Delete()
                End If
            Next

            ' Same removal for the detail rows, before the new detail table is merged in.
            For Each rowD As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                If rowB("ROW_ID") = rowD("ROW_ID") Then
                    rowD.Delete()
                End If
            Next

            Dim rowTempState As DataRow
            Dim rowTempKasan As DataRow

            ' One STATE row per target year in the hashtable. The row order follows the key
            ' enumeration, not the year.
            For rowCntd As Integer = 0 To dicSikyuJokyo.Keys.Count - 1
                Dim intTargetYear As Integer = dicSikyuJokyo.Keys(rowCntd)
                rowTempState = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                rowTempState("TARGET_YEAR") = intTargetYear
                For intMonthCntd As Integer = 1 To 12
                    ' Each year's value is indexed by month 1 to 12 and written to JUKYU_STATE_1
                    ' through JUKYU_STATE_12.
                    rowTempState("JUKYU_STATE_" & intMonthCntd.ToString) = dicSikyuJokyo(intTargetYear)(intMonthCntd)
                Next
                ' New rows are keyed to the same ROW_ID and CERTIFICATION_ID as the base row, so
                ' the next recalculation finds and removes them.
                rowTempState("ROW_ID") = strRowID
                rowTempState("CERTIFICATION_ID") = strCertificationId
                dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(rowTempState)
            Next

            ' Builds the KASAN rows in the same way, with KASAN_KBN_1 through KASAN_KBN_12 per
            ' target year.
            For rowCntd As Integer = 0 To dicKasanKbn.Keys.Count - 1
                Dim intTargetYear As Integer = dicKasanKbn.Keys(rowCntd)
                rowTempKasan = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                rowTempKasan("TARGET_YEAR") = intTargetYear
                For intMonthCntd As Integer = 1 To 12
                    rowTempKasan("KASAN_KBN_" & intMonthCntd.ToString) = dicKasanKbn(intTargetYear)(intMonthCntd)
                Next
                rowTempKasan("ROW_ID") = strRowID
                rowTempKasan("CERTIFICATION_ID") = strCertificationId
                dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(rowTempKasan)
            Next

            ' 新しい明細テーブルをマージ
            For cntd As Integer = 0 To dataAfter.Rows.Count - 1
                ' Each calculated row is stamped with the record keys before ImportRow adds it to
                ' the DETAIL table.
                dataAfter.Rows(cntd).Item("ROW_ID") = strRowID
                dataAfter.Rows(cntd).Item("CERTIFICATION_ID") = strCertificationId
                dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dataAfter.Rows(cntd))
            Next

            ' Commits the whole DataSet. Deleted child rows are dropped, and every row of every
            ' record, including earlier edits, becomes Unchanged, so RowState no longer shows what
            ' this form changed.
            dtSet.AcceptChanges()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：終了", Nothing)
        End Try
    End Sub

    '各種チェック(必須入力、MAX文字数)
    Private Function chkDgvAllVal() As Boolean

        ' Checks run in a fixed order, and the first failure shows one message and returns False:
        ' deletion against the database, reason, category, reason length, then each income check
        ' and its amounts.
        Try

            ' 抹消の場合、登録済みデータの有無をチェックする。
            If dgvEdit4.Rows(0).Cells(0).Value = "抹消" AndAlso chkExistDBData() = True Then
                ' The decision "抹消" is refused while the record already exists in the school
                ' database.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), _
                                                   Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                ' The record is not saved, and the decision stays "抹消" for the user to change.
                Return False
            End If
            ' 認定可否が不可なら理由の必須チェック
            If dgvEdit4.Rows(0).Cells(0).Value = "不可" And _
                dgvEdit4.Rows(0).Cells(1).Value = "" Then

                ' A decision of "不可" with an empty reason is refused.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), _
                                                   Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' 認定可否が可かつ加算所得区分未選択なら警告 20150428
            If dgvEdit4.Rows(0).Cells(0).Value = "可" And _
               (Not clsCommon.CheckSetValue(dgvEdit6.Rows(0).Cells(1).Value) _
               OrElse dgvEdit6.Rows(0).Cells(1).Value = "選択してください") Then
                ' "可" requires a real category: a blank cell and "選択してください" are both refused.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "所得期限・加算の区分", "", ""), _
                                                   Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If

            'MAX文字数
            If dgvEdit4.Rows(0).Cells(1).Value <> "" Then
                ' The reason may be at most 1200 bytes as counted by CheckByteCount. The message
                ' comes from the clsCsvCommon catalog, with the limit as its insert.
                If Not clsCommon.CheckByteCount(dgvEdit4.Rows(0).Cells(1).Value, 1200) Then
                   clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定可否の理由", "1200", ""), _
                                                   Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            ' 20150428
            Dim cell1 As DataGridViewCell = dgvEdit5.Rows(0).Cells(0)
            ' Guardian 1's income check must be chosen unless the no-application box is checked.
            If Not chkShinseiShinaiHito.Checked AndAlso Not clsCommon.CheckSetValue(cell1.Value) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者1の所得確認", "", ""), _
                                                       Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
            cell1 = Nothing

            ' 20150428
            Dim cell2 As DataGridViewCell = dgvEdit5.Rows(0).Cells(1)
            ' Code 1 for guardian 1 brings in the strict rules for the municipal amount. Any other
            ' code, or a blank one, only range-checks a value that was entered.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(0).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5.Rows(0).Cells(0).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then

                    ' 必須入力チェック
                    If Not clsCommon.CheckSetValue(cell2.Value) Then
                        ' With code 1 and the box clear, the municipal amount is required.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の市町村民税所得割額", "", ""), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 混在属性チェック
                    If clsCommon.CheckNumRange(cell2.Value, 1, 99) Then
                        ' Values from 1 to 99 are refused. Example: 50 gives MSG_005, while 0 and
                        ' 100 pass to the range check.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                                                            Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 入力範囲チェック
                    If Not clsCommon.CheckNumRange(cell2.Value, _
                                                0, _
                                                9999999) Then
                        ' Example: 10000000 is refused with the limits "0" and "9999999" inserted
                        ' into the message.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Else

                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell2.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell2.Value, _
                                                0, _
                                                9999999) Then
                        ' With the box checked, an amount is optional, but an entered one must
                        ' still be from 0 to 9999999.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If
            Else
                ' 入力範囲チェック
                If clsCommon.CheckSetValue(cell2.Value) AndAlso _
                    Not clsCommon.CheckNumRange(cell2.Value, _
                                            0, _
                                            9999999) Then
                    ' Codes other than 1 leave the amount optional, with the same range rule.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999"), _
                                                Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            cell2 = Nothing

            ' 20150428
            Dim cell3 As DataGridViewCell = dgvEdit5.Rows(0).Cells(2)
            ' Guardian 1's prefectural amount uses the same rules, except that it is required only
            ' when IsDofukenminzeiUse holds for the start month.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(0).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5.Rows(0).Cells(0).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then

                    ' 必須入力チェック
                    If Not clsCommon.CheckSetValue(cell3.Value) _
                        AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString) Then
                        ' Missing prefectural amount for a start month that uses the tax.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の道府県民税所得割額", "", ""), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 混在チェック
                    If clsCommon.CheckSetValue(cell3.Value) AndAlso _
                        clsCommon.CheckNumRange(cell3.Value, 1, 99) Then
                        ' The 1–99 refusal applies only to a prefectural amount that was entered,
                        ' since it may be blank.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                                                            Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell3.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell3.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                                                           Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Else

                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell3.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell3.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                                                           Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If
            Else
                ' 入力範囲チェック
                If clsCommon.CheckSetValue(cell3.Value) AndAlso _
                    Not clsCommon.CheckNumRange(cell3.Value, _
                                            0, _
                                            9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999"), _
                                               Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            cell3 = Nothing

            Dim cell4 As DataGridViewCell = dgvEdit5.Rows(0).Cells(3)
            ' Guardian 2's income check is required unless the box is checked, as for guardian 1.
            If Not chkShinseiShinaiHito.Checked AndAlso Not clsCommon.CheckSetValue(cell4.Value) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者2の所得確認", "", ""), _
                                                       Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End If
            cell4 = Nothing

            Dim cell5 As DataGridViewCell = dgvEdit5.Rows(0).Cells(4)
            ' Guardian 2's municipal amount follows the guardian 1 rules, keyed on the combo in
            ' column 3.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(3).Value) AndAlso _
                clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5.Rows(0).Cells(3).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then

                    ' 必須入力チェック
                    If Not clsCommon.CheckSetValue(cell5.Value) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の市町村民税所得割額", "", ""), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 混在属性チェック
                    If clsCommon.CheckNumRange(cell5.Value, 1, 99) Then
                        ' Example: 99 is refused as a value in the 1–99 band, and 0 is accepted.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                                                        Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 入力範囲チェック
                    If Not clsCommon.CheckNumRange(cell5.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Else

                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell5.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell5.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If
            Else
                ' 入力範囲チェック
                If clsCommon.CheckSetValue(cell5.Value) AndAlso _
                    Not clsCommon.CheckNumRange(cell5.Value, _
                                            0, _
                                            9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999"), _
                                                Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

            End If
            cell5 = Nothing

            Dim cell6 As DataGridViewCell = dgvEdit5.Rows(0).Cells(5)
            ' Guardian 2's prefectural amount: required with code 1 only when the start month uses
            ' the tax, and otherwise range-checked when entered.
            If clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(3).Value) AndAlso _
                clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit5.Rows(0).Cells(3).Value) = 1 Then
                If Not chkShinseiShinaiHito.Checked Then

                    ' 必須入力チェック
                    If Not clsCommon.CheckSetValue(cell6.Value) _
                        AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit3(0, 0).Value.ToString) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の道府県民税所得割額", "", ""), _
                                                    Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 混在属性チェック
                    If clsCommon.CheckSetValue(cell6.Value) AndAlso _
                       clsCommon.CheckNumRange(cell6.Value, 1, 99) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), _
                                                        Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell6.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell6.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                                                           Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Else

                    ' 入力範囲チェック
                    If clsCommon.CheckSetValue(cell6.Value) AndAlso _
                       Not clsCommon.CheckNumRange(cell6.Value, _
                                                0, _
                                                9999999) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                                                           Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If
            Else
                ' 入力範囲チェック
                If clsCommon.CheckSetValue(cell6.Value) AndAlso _
                    Not clsCommon.CheckNumRange(cell6.Value, _
                                            0, _
                                            9999999) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999"), _
                                               Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            cell6 = Nothing
            ' 20150428

        Catch ex As Exception
            ' Errors, including a failed database lookup from chkExistDBData, are reported, and
            ' the save is blocked by returning False.
            clsCommon.subException(Me, ex)
            Return False
        End Try

        ' Reached only when every check above passed.
        Return True ' 20150428
    End Function

    ''データベースの登録有無チェック用関数
    Private Function chkExistDBData() As Boolean
        ' Returns True when the COUNT query returns 1 or more; 0 gives False.
        ' Errors are rethrown to chkDgvAllVal.
        Dim bolRtn As Boolean = False
        ' Receives the single COUNT row from the query.
        Dim cntDt As New DataTable
        Try
            ' The Finally closes the connection even when Fill fails, and Using then disposes it.
            Using dbCommonDate As New clsDBCommon()
                Try
                    ' Opens the school database file whose path was built when the form was
                    ' created.
                    dbCommonDate.Open(strSchoolFile)
                    ' Looks up the certification ID of the current base row, not a value from the
                    ' grids.
                    dbCommonDate.Fill(CreateSQL_JksBaseData_Search(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATION_ID").ToString), cntDt)

                Catch ex As Exception
                    ' Failures to open or query pass up, after Close, to chkDgvAllVal's Catch.
                    Throw ex
                Finally
                    dbCommonDate.Close()
                End Try
            End Using

            ' COUNT(*) returns one row even when nothing matches, so row 0 exists. Example: a
            ' count of 2 gives True, and 0 gives False.
            If cntDt.Rows(0)("COUNT") >= 1 Then
                bolRtn = True
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return bolRtn

    End Function

    ''' <summary>
    ''' Builds a COUNT query over T_JKSDAITYO_BASE restricted to this certification ID and to the
    ''' current school type, school ID and course, counting only rows with CREDIT_FLAG 0.
    ''' </summary>
    Private Function CreateSQL_JksBaseData_Search(ByVal certificationid As String) As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_JksBaseData_Search：開始", Nothing)
            '【簡易検索】T_JKSDAITYO_BASEから認定番号で検索するクエリの生成
            Dim strSQL As New System.Text.StringBuilder
            Dim strRtn As String = Nothing

            ' The alias COUNT is the column name chkExistDBData reads.
            strSQL.AppendLine("SELECT COUNT(*) AS COUNT ")
            strSQL.AppendLine("FROM T_JKSDAITYO_BASE ")
            ' Every quoted value passes through funcEscapeSql before it is placed inside the
            ' single quotes.
            strSQL.AppendLine("WHERE CERTIFICATION_ID = '" + funcEscapeSql(certificationid.ToString()) + "' ")
            strSQL.AppendLine(" AND SCHOOL_SYU = '" + funcEscapeSql(clsDefine._strSchoolShu) + "' ")
            strSQL.AppendLine(" AND SCHOOL_ID = '" + funcEscapeSql(clsDefine._strSchoolCode) + "' ")
            strSQL.AppendLine(" AND COURSE = '" + funcEscapeSql(clsDefine._strSchoolCource) + "' ")
            strSQL.AppendLine(" AND CREDIT_FLAG = 0 ")

            strRtn = strSQL.ToString

            Return strRtn
        Catch ex As Exception
            ' Errors rise to chkExistDBData. The Finally still writes the end log line.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CreateSQL_JksBaseData_Search：終了", Nothing)
        End Try

    End Function

    ' SQL文字列リテラル用のエスケープ
    Private Function funcEscapeSql(ByVal value As String) As String
        ' Nothing becomes an empty string, so the literal in the query becomes ''.
        If value Is Nothing Then
            Return ""
        End If
        ' Each single quote is doubled to stay inside the literal. Example: ab'c becomes ab''c.
        Return value.Replace("'", "''")
    End Function


End Class
