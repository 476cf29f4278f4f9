' Edits the change applications in the caller's DataSet one T_SHINSEIINFO row at a time, showing
' each in five one-row grids whose editable cells follow the change kind chosen in dgvEdit1. The
' decide buttons run CheckInputData, a tab check and UpdateDataRow, then step past rows whose
' SHINSEI_APPLY_KUBUN is "06" or close the form. g_dstData takes every write, while g_dstCopy is
' only read, both as the pre-edit values and as the source for ResetCertificationData. CalcData
' rebuilds the monthly rows for most kinds, while kind "11" reloads them from a CSV file.
' setDataGridView, then setDgvReadOnlyColumnWithEvent, must follow every change of
' g_intShinseiRowIndex.
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Public Class frmSCMD010002

#Region "メンバー定数"
    ''' <summary>
    ''' Passed as the first argument of every clsMsgCommon.GetMessage call in this form, so the
    ''' MSG_0xx identifiers used below are looked up under this key.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCMD010002"                                    ' フォームＩＤ
    ''' <summary>
    ''' Set as the window title by subInit and embedded in every trace log line; each method writes
    ''' a start entry and an end entry that name it.
    ''' </summary>
    Private Const FRM_NAME As String = "受給者情報変更申請 (詳細画面)"                  ' フォーム名
#End Region

#Region "準定数"
    ''' <summary>
    ''' Category names handed to the clsCommon code-master helpers. As used in this form,
    ''' ConvCodeMaster turns a code such as "06" into the text a combo shows, and
    ''' ConvCodeMasterValue turns that text back into the code.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"
    Private Const C_CATEGORY_SYOUMETSU_RIYUU As String = "消滅理由"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
#End Region

#Region "メンバー変数"

    ''' <summary>
    ''' This field holds the caller's DataSet object itself, not a copy. Every value that
    ''' UpdateDataRow, CalcData and the CSV reload write lands here and is visible to the caller
    ''' after the form closes.
    ''' </summary>
    Private g_dstData As New DataSet                    ' 親画面のデータセット
    ''' <summary>
    ''' Second DataSet from the caller. It is read as the values before this edit (status, fees,
    ''' reduction, ZANKIKAN, DATE2, and the state and detail tables), and it is the source when
    ''' ResetCertificationData restores a certificate's rows.
    ''' </summary>
    Private g_dstCopy As New DataSet                    ' 親画面のデータセット（コピー）
    ''' <summary>
    ''' Index into T_SHINSEIINFO of the row on screen. The validation, update and recalculation code
    ''' all read it, so it must change only together with a call to setDataGridView. Initialising it
    ''' with Nothing gives 0.
    ''' </summary>
    Private g_intShinseiRowIndex As Integer = Nothing   ' 対象の行インデックス
    ''' <summary>
    ''' Last index actually displayed. When the back or next search runs off either end of the
    ''' table, the current index is reset to this value so the index and the screen stay in step.
    ''' </summary>
    Private g_intFinalDispIndex As Integer              ' 最終で表示したレコードが格納されている行インデックス
    ''' <summary>
    ''' Limit master rows for the school kind and course. Only row 0 is read, for GENDO_KIKAN,
    ''' GENDO_UNITS and MONTH_GENDO.
    ''' </summary>
    Private g_drGendoMaster() As DataRow                ' 限度マスタ
    Private g_intDispMode As Integer                    ' 表示モード
    ''' <summary>
    ''' Monthly limit amount as text, taken from row 0 of the limit master in the constructor and
    ''' converted with CDec in CalcData.
    ''' </summary>
    Private g_strGendogaku As String = ""               ' 限度額(月)
    ''' <summary>
    ''' Database file that getSyoumetsuStartYm and getBeforeSyoumetsuCount open, and that CalcData
    ''' passes to the clsCalcCommon table builders.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()  ' DBファイル
    ''' <summary>
    ''' Folder where setSyoumetsumaeInfo looks for, or copies in, the "&lt;certificate ID&gt;_*.csv"
    ''' file for change kind "11". A "99_取込済みCSV" subfolder must also exist here, or that method
    ''' returns False.
    ''' </summary>
    Private g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")
#End Region


#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="p_dstData">データセット(受給者情報)</param>
    ''' <param name="p_intRowIndex">行インデックス</param>
    ''' <param name="p_intDispMode">表示モード</param>
    Public Sub New(ByRef p_dstData As DataSet, ByVal p_intRowIndex As Integer, ByVal p_intDispMode As Integer, _
                   ByRef p_dstCopy As DataSet)

        ' Order matters here. InitializeComponent creates the five grids, and the fields must be
        ' set before subInit and setDataGridView read them. subInit sets column types and combo
        ' lists before setDataGridView adds the row, and the read-only pass needs that row's
        ' change kind. An exception at any step is reported through clsCommon.subException instead
        ' of reaching the caller, and the trace end entry is written in every case.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]New：開始", Nothing)

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            '---------------------------------------------------------
            '   メンバー変数初期化
            '---------------------------------------------------------
            g_dstData = p_dstData                                   ' データセット(受給者情報)
            ' Both indexes start at the row the caller chose, so a back or next search that finds
            ' no displayable row returns to it.
            g_intShinseiRowIndex = p_intRowIndex                    ' 行インデックス
            g_intFinalDispIndex = p_intRowIndex                     ' 行インデックス（初期設定）
            g_intDispMode = p_intDispMode                           ' 表示モード
            g_dstCopy = p_dstCopy                                   ' データセット(受給者情報)
            ' Looked up once per form. CheckInputData and CalcData rely on row 0 existing; if the
            ' lookup returns no rows, the next line throws and the constructor reports it through
            ' subException.
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString

            ' 初期化処理
            subInit()

            'データグリッドビュー設定
            setDataGridView()

            '読み取り専用カラムの設定（イベント発生あり）
            setDgvReadOnlyColumnWithEvent()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]New：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "コントロールイベント"

#Region "ボタンクリック"

#Region "反映して戻るボタン"
    ''' <summary>
    ''' 反映して戻るボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub btnDecideBack_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles btnDecideBack.Click
        ' Saves the record on screen and moves to the nearest earlier row that is not a "06"
        ' application. The call with 1 is paired with the call with 2 in Finally, so every Exit
        ' Sub below still runs the restoring call. The checks return before anything is written.
        ' The exception is UpdateDataRow, which for kind "11" can return False after it has
        ' already set APPLY_KUBUN and BIKOU.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideBack_Click：開始", Nothing)

            '-----------------------------------------------------
            '   スクリーンコントロールの無効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 1)

            '-----------------------------------------------------
            '   入力データチェック
            '-----------------------------------------------------
            If CheckInputData() = False Then Exit Sub

            '-----------------------------------------------------
            '   スペース文字チェック
            '-----------------------------------------------------
            If clsCommon.ContainsVbTabInTextControl(Me, True) = True Then Exit Sub

            '-----------------------------------------------------
            '   データセットの更新
            '-----------------------------------------------------
            If UpdateDataRow() = False Then Exit Sub

            '-----------------------------------------------------
            '   デクリメントを行い、表示対象の行インデックスを求める
            '-----------------------------------------------------
            Dim intIndex As Integer = g_intShinseiRowIndex - 1
            ' The index is moved first and then pushed further back by the loop. If the loop takes
            ' it below 0, the block after the loop puts back the last displayed index.
            g_intShinseiRowIndex = intIndex

            '-----------------------------------------------------
            '   表示対象の行インデックスを求める
            '-----------------------------------------------------
            For i As Integer = intIndex To 0 Step -1
                ' Rows whose SHINSEI_APPLY_KUBUN is "06" are skipped. Example: with row 3 on
                ' screen, row 2 holding "06" and row 1 holding "02", the index becomes 2. Row 2 is
                ' "06", so the index becomes 1. Row 1 stops the loop, is recorded in
                ' g_intFinalDispIndex, and is displayed.
                If g_dstData.Tables("T_SHINSEIINFO").Rows(i)("SHINSEI_APPLY_KUBUN").ToString = "06" Then
                    g_intShinseiRowIndex = g_intShinseiRowIndex - 1
                Else
                    g_intFinalDispIndex = i
                    Exit For
                End If
            Next

            '-----------------------------------------------------
            '   戻す対象がなくなった場合は、終了する
            '-----------------------------------------------------
            ' デクリメントが "0" より小さくなった場合、最後に表示した行インデックスを設定
            If g_intShinseiRowIndex < 0 Then
                ' Reached when every earlier row is "06", or when row 0 was on screen. The edit
                ' has been saved, the index returns to the row still displayed, and the grids are
                ' left as they are. Example: from row 0 the index becomes -1, the loop does not
                ' run, and row 0 stays.
                g_intShinseiRowIndex = g_intFinalDispIndex
                Exit Sub
            End If

            'データグリッドビュー設定
            setDataGridView()

            '読み取り専用カラムの設定（イベント発生あり）
            setDgvReadOnlyColumnWithEvent()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '-----------------------------------------------------
            '   スクリーンコントロールの有効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映して次へボタン"
    ''' <summary>
    ''' 反映して次へボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub btnDecideNext_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnDecideNext.Click
        ' Same sequence as the back button, but searching forward. The current record is checked
        ' and written, then the next row whose SHINSEI_APPLY_KUBUN is not "06" is shown.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideNext_Click：開始", Nothing)

            '-----------------------------------------------------
            '   スクリーンコントロールの無効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 1)

            '-----------------------------------------------------
            '   入力データチェック
            '-----------------------------------------------------
            If CheckInputData() = False Then Exit Sub

            '-----------------------------------------------------
            '   スペース文字チェック
            '-----------------------------------------------------
            If clsCommon.ContainsVbTabInTextControl(Me, True) = True Then Exit Sub

            '-----------------------------------------------------
            '   データセットの更新
            '-----------------------------------------------------
            If UpdateDataRow() = False Then Exit Sub

            '-----------------------------------------------------
            '   インクリメントを行い、表示対象の行インデックスを求める
            '-----------------------------------------------------
            Dim intIndex As Integer = g_intShinseiRowIndex + 1
            ' The index is advanced, and the loop below moves it past each "06" row. The loop
            ' variable and the index advance together, so when the loop stops they name the same
            ' row.
            g_intShinseiRowIndex = intIndex

            '-----------------------------------------------------
            '   表示対象の行インデックスを求める
            '-----------------------------------------------------
            For intIndex = g_intShinseiRowIndex To g_dstData.Tables("T_SHINSEIINFO").Rows.Count() - 1
                ' Example: with 5 rows, row 3 on screen and row 4 holding "06", the index becomes
                ' 4 and then 5 after the skip. The loop ends without a match, and the check below
                ' restores 3.
                If g_dstData.Tables("T_SHINSEIINFO").Rows(intIndex)("SHINSEI_APPLY_KUBUN").ToString = "06" Then
                    g_intShinseiRowIndex = g_intShinseiRowIndex + 1
                Else
                    g_intFinalDispIndex = intIndex
                    Exit For
                End If
            Next

            '-----------------------------------------------------
            '   表示対象がなくなった場合は、終了する
            '-----------------------------------------------------
            ' インクリメントが データセットの行数よりも大きくなった場合、最後に表示した行インデックスを設定
            If g_intShinseiRowIndex > g_dstData.Tables("T_SHINSEIINFO").Rows.Count() - 1 Then
                ' Past the last row nothing is redisplayed. The record was still saved, and the
                ' index goes back to the row on screen.
                g_intShinseiRowIndex = g_intFinalDispIndex
                Exit Sub
            End If

            'データグリッドビュー設定
            setDataGridView()

            '読み取り専用カラムの設定（イベント発生あり）
            setDgvReadOnlyColumnWithEvent()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '-----------------------------------------------------
            '   スクリーンコントロールの有効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "反映ボタン"
    ''' <summary>
    ''' 反映ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub btnDecideEnd_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles btnDecideEnd.Click
        ' Saves the record on screen and closes the form. If a check fails or UpdateDataRow
        ' returns False, the form stays open on the same record, with the controls restored by
        ' Finally.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideEnd_Click：開始", Nothing)

            '-----------------------------------------------------
            '   スクリーンコントロールの無効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 1)

            '-----------------------------------------------------
            '   入力データチェック
            '-----------------------------------------------------
            If CheckInputData() = False Then Exit Sub

            '-----------------------------------------------------
            '   スペース文字チェック
            '-----------------------------------------------------
            If clsCommon.ContainsVbTabInTextControl(Me, True) = True Then Exit Sub

            '-----------------------------------------------------
            '   データセットの更新
            '-----------------------------------------------------
            If UpdateDataRow() = False Then Exit Sub

            '-----------------------------------------------------
            '   フォームを閉じる
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            ' Close runs after the controls are restored; the Finally block then makes the
            ' restoring call a second time.
            Close()


        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '-----------------------------------------------------
            '   スクリーンコントロールの有効化
            '-----------------------------------------------------
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "閉じるボタン"
    ''' <summary>
    ''' 閉じるボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles btnClose.Click
        ' Closes after the MSG_001 question is answered OK; Cancel is the default button.
        ' CheckInputData and UpdateDataRow are not run, so unsaved grid edits are dropped. Records
        ' already saved with the decide buttons stay in the caller's DataSet.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Close()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#End Region

#Region "CellValueChanged"

#Region "データグリッドビュー"
    ''' <summary>
    ''' DataGridView(dgvEdit4)の内容が変更されたときの処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit4_CellValueChanged(ByVal sender As System.Object, _
                                     ByVal e As System.Windows.Forms.DataGridViewCellEventArgs _
                                     ) Handles dgvEdit4.CellValueChanged

        ' Reacts to dgvEdit4 only. A value set in column 0, or any change in column 3, reruns
        ' setDataGridViewStartYm, which updates the start month and remaining period only when the
        ' kind is "06". Clearing column 0 leaves those derived cells as they were.
        Try
            '-----------------------------------------------------
            '   変更列限定処理
            '-----------------------------------------------------
            Select Case e.ColumnIndex
                Case 0 '在学終了年月
                    '値がセットされている場合
                    If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) Then
                        setDataGridViewStartYm()
                    End If

                Case 3 '消滅理由
                    setDataGridViewStartYm()
                Case Else '何もしない
            End Select

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try

    End Sub
#End Region

#End Region

#Region "DataError"

#Region "データグリッドビュー"
    ''' <summary>
    ''' データグリッドビューのデータエラー時の処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit_DataError(ByVal sender As System.Object, _
                                  ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
                                  Handles dgvEdit1.DataError, _
                                          dgvEdit2.DataError, _
                                          dgvEdit3.DataError, _
                                          dgvEdit4.DataError, _
                                          dgvEdit5.DataError
        ' Handles text that a typed column could not convert; the column types are set in subInit.
        ' An Int32 column accepts a trailing 月, and a DateTime column accepts an eight-digit
        ' yyyyMMdd text; both rewrite the cell and commit the edit. Any other failure shows
        ' MSG_002 and rolls the edit back.
        Try
            Dim dgView As DataGridView
            Dim dt As DateTime
            Dim strCellValue As String
            Dim objColType As Type
            Dim strMessage As String = ""
            Dim DispMessageFlg As Boolean = True

            dgView = CType(sender, DataGridView)
            objColType = dgView.Columns(e.ColumnIndex).ValueType

            If Not e.Exception Is Nothing Then

                ' Only a text-box editor can be read back. With any other editor the error is
                ' cancelled and no message is shown.
                Dim txtEditing As DataGridViewTextBoxEditingControl = TryCast(dgView.EditingControl, DataGridViewTextBoxEditingControl)
                If txtEditing Is Nothing Then
                    e.Cancel = True
                    Exit Try
                End If
                strCellValue = txtEditing.EditingControlFormattedValue.ToString

                Select Case objColType
                    Case GetType(Int32)
                        ' The "0月" display format of dgvEdit3 column 6 puts 月 into the edit text.
                        ' Example: "12月" fails Int32 conversion, becomes "12", is written and
                        ' committed, and no message appears. Text such as "abc" gets the integer
                        ' warning instead.
                        If strCellValue.EndsWith("月") Then
                            dgView.CurrentCell.Value = Replace(strCellValue, "月", "")
                            CType(dgView.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = Replace(strCellValue, "月", "")
                            dgView.EndEdit()
                            DispMessageFlg = False
                        Else
                            strMessage = "整数値で入力してください。"
                        End If
                    Case GetType(System.DateTime)
                        ' Example: "20240401" parses under the current culture's calendar and is
                        ' written back as that culture's short date text, which the DateTime
                        ' column can convert. Text that is not exactly eight digits in
                        ' year-month-day order gets the date warning.
                        If Date.TryParseExact(strCellValue, "yyyyMMdd", System.Globalization.DateTimeFormatInfo.CurrentInfo, System.Globalization.DateTimeStyles.None, dt) Then
                            dgView.CurrentCell.Value = dt.ToShortDateString()
                            CType(dgView.EditingControl, DataGridViewTextBoxEditingControl).EditingControlFormattedValue = dt.ToShortDateString()
                            dgView.EndEdit()
                            DispMessageFlg = False
                        Else
                            strMessage = "日付形式で入力してください。"
                        End If
                    ' Other column types leave strMessage empty, so MSG_002 is shown without
                    ' detail text and the edit is cancelled.
                    Case Else

                End Select
                If DispMessageFlg = True Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", strMessage, "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    '編集の取り消し
                    dgView.CancelEdit()
                End If

                ' Set for both the repaired case and the rejected case, whenever an exception is
                ' present.
                e.Cancel = True

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#End Region


#Region "CellEnter"

#Region "データグリッドビュー"
    ''' <summary>
    ''' セルエリア移動時処理（データグリッドビュー）
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
                                  Handles dgvEdit1.CellEnter, _
                                          dgvEdit2.CellEnter, _
                                          dgvEdit3.CellEnter, _
                                          dgvEdit4.CellEnter, _
                                          dgvEdit5.CellEnter
        Dim dgView As DataGridView

        dgView = CType(sender, DataGridView)
        ' Starting edit mode on entry, with the contents selected, lets typing replace a cell's
        ' value without first clicking into it.
        Try
            '編集開始
            dgView.BeginEdit(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

#End Region

#End Region

#Region "Validated"

#Region "データグリッドビュー"
    ''' <summary>
    ''' データグリッドビュー検証完了時処理
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit_Validated(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles dgvEdit1.Validated, _
                                          dgvEdit2.Validated, _
                                          dgvEdit3.Validated, _
                                          dgvEdit4.Validated, _
                                          dgvEdit5.Validated
        Dim dgView As DataGridView

        dgView = CType(sender, DataGridView)
        Try
            'データグリッドビュー(編集中の項目がない場合)
            If Not IsNothing(dgView.CurrentCell) AndAlso sender.MouseButtons = Windows.Forms.MouseButtons.None Then

                'シフトキーが押されているか
                If sender.ModifierKeys = Keys.Shift Then
                    ' With Shift held, leaving the first column of grids 2 to 5 selects the last
                    ' cell of the grid before: dgvEdit1 column 5, dgvEdit2 column 1, dgvEdit3
                    ' column 6 or dgvEdit4 column 4.
                    If dgView.Name = "dgvEdit2" AndAlso dgView.CurrentCell.ColumnIndex = 0 Then
                        dgvEdit1.Focus()
                        dgvEdit1.Rows(0).Cells(5).Selected = True
                    ElseIf dgView.Name = "dgvEdit3" AndAlso dgView.CurrentCell.ColumnIndex = 0 Then
                        dgvEdit2.Focus()
                        dgvEdit2.Rows(0).Cells(1).Selected = True
                    ElseIf dgView.Name = "dgvEdit4" AndAlso dgView.CurrentCell.ColumnIndex = 0 Then
                        dgvEdit3.Focus()
                        dgvEdit3.Rows(0).Cells(6).Selected = True
                    ElseIf dgView.Name = "dgvEdit5" AndAlso dgView.CurrentCell.ColumnIndex = 0 Then
                        dgvEdit4.Focus()
                        dgvEdit4.Rows(0).Cells(4).Selected = True
                    ElseIf dgView.Name = "dgvEdit1" AndAlso dgView.CurrentCell.ColumnIndex = 0 Then
                        '最初の項目
                    End If
                Else
                    ' Without Shift, leaving the last column of grids 1 to 4 selects column 0 of
                    ' the next grid. Leaving dgvEdit5 column 1 forwards, or dgvEdit1 column 0
                    ' backwards, does nothing.
                    If dgView.Name = "dgvEdit1" AndAlso dgView.CurrentCell.ColumnIndex = 5 Then
                        dgvEdit2.Focus()
                        dgvEdit2.Rows(0).Cells(0).Selected = True
                    ElseIf dgView.Name = "dgvEdit2" AndAlso dgView.CurrentCell.ColumnIndex = 1 Then
                        dgvEdit3.Focus()
                        dgvEdit3.Rows(0).Cells(0).Selected = True
                    ElseIf dgView.Name = "dgvEdit3" AndAlso dgView.CurrentCell.ColumnIndex = 6 Then
                        dgvEdit4.Focus()
                        dgvEdit4.Rows(0).Cells(0).Selected = True
                    ElseIf dgView.Name = "dgvEdit4" AndAlso dgView.CurrentCell.ColumnIndex = 4 Then
                        dgvEdit5.Focus()
                        dgvEdit5.Rows(0).Cells(0).Selected = True
                    ElseIf dgView.Name = "dgvEdit5" AndAlso dgView.CurrentCell.ColumnIndex = 1 Then
                        '最後の項目
                    End If
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try

    End Sub
#End Region

#End Region

#Region "CellBeginEdit"

#Region "データグリッドビュー"
    ''' <summary>
    ''' セル編集開始時処理（データグリッドビュー）
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit3_CellBeginEdit(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit3.CellBeginEdit
        Try
            ' Clears the display format of the two amount columns and the month-count column while
            ' editing. The editor then shows a bare number, for example 12 rather than "12月",
            ' which converts back to Int32. dgvEdit3_CellEndEdit puts the formats back.
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 OrElse e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub

#End Region

#End Region

#Region "CellEndEdit"

#Region "データグリッドビュー"
    ''' <summary>
    ''' セル編集終了時処理（データグリッドビュー）
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit3_CellEndEdit(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit3.CellEndEdit
        Try
            If e.ColumnIndex = 1 OrElse e.ColumnIndex = 2 Then
                ' Columns 1 and 2 return to "C0", which is currency with no decimals in the
                ' current culture. Column 6 returns to "0月", so 12 shows as "12月".
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
            ElseIf e.ColumnIndex = 6 Then
                dgvEdit3.Columns(e.ColumnIndex).DefaultCellStyle.Format = "0月"
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
        End Try
    End Sub
#End Region

#End Region

#Region "CurrentCellDirtyStateChanged"

#Region "データグリッドビュー"
    ''' <summary>
    ''' セルの値が変更されコミットされた時処理（データグリッドビュー）
    ''' </summary>
    ''' <param name="sender">イベントの発生元オブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    Private Sub dgvEdit1_CurrentCellDirtyStateChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) Handles dgvEdit1.CurrentCellDirtyStateChanged, dgvEdit1.CellValueChanged
        ' Mono は選択の確定で CurrentCellDirtyStateChanged を起こさないため、確定した値の変更（CellValueChanged）でも設定し直す
        Try
            ' Column 1 is the change-kind combo. While it is the current cell, each dirty-state or
            ' value change re-locks every column, unlocks the set for the new kind, and re-enters
            ' edit mode on the combo. Exceptions are ignored here, without the report the other
            ' handlers make.
            If dgvEdit1.CurrentCell.ColumnIndex = 1 Then
                setDgvReadOnlyColumnWithEvent()
                dgvEdit1.BeginEdit(True)
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "サブルーチン"

#Region "初期化処理"

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Private Sub subInit()
        ' Called once, from the constructor, before any row exists. Setting ValueType makes the
        ' grids convert typed text to Int32 or DateTime, which is the conversion dgvEdit_DataError
        ' repairs. The formats set here decide what that handler and dgvEdit3's edit events have
        ' to strip.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]subInit：開始", Nothing)

            'システム設定
            clsCommon.sysInitialize(Me)
            Me.Text = FRM_NAME
            clsCommon.getSystemIcon(Me)                   ' タイトルバーアイコン設定
            Me.MaximizeBox = False                        ' 最大化ボタンを無効
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle  ' ウィンドウを固定
            lblName1.ForeColor = Color.Red                ' ※は必須項目ですの文字色


            'データグリッドビュー初期設定
            clsCommon.dgvInitialize(dgvEdit1, 2)
            clsCommon.dgvInitialize(dgvEdit2, 2)
            clsCommon.dgvInitialize(dgvEdit3, 2)
            clsCommon.dgvInitialize(dgvEdit4, 2)
            clsCommon.dgvInitialize(dgvEdit5, 2)

            'データグリッドビュー初期設定
            With dgvEdit1
                ' Birthday column of dgvEdit1. UpdateDataRow later reads it with CDate and
                ' FormatDateTime for kind "05".
                .Columns(5).ValueType = GetType(DateTime)
            End With
            With dgvEdit3
                ' dgvEdit3 holds, in column order, the start month, fees, reduction, the three
                ' plan amounts and ZANKIKAN, matching the row that setDataGridView adds.
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(Int32)
                .Columns(2).ValueType = GetType(Int32)
                .Columns(3).ValueType = GetType(Int32)
                .Columns(4).ValueType = GetType(Int32)
                .Columns(5).ValueType = GetType(Int32)
                .Columns(6).ValueType = GetType(Int32)
                ' Column 6 is the period in months, shown as "12月" for 12.
                .Columns(6).DefaultCellStyle.Format = "0月"

            End With
            With dgvEdit4
                ' dgvEdit4 columns 0 to 2 hold the end month, start month and DATE1. Column 3 gets
                ' its reason list from the code master right after this block, and column 4 holds
                ' BIKOU.
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(DateTime)
                .Columns(1).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(2).ValueType = GetType(DateTime)
                .Columns(2).DefaultCellStyle.Format = "yyyy年MM月"
            End With

            ' データグリッドビューコンボボックスの要素設定
            clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(3), C_CATEGORY_SYOUMETSU_RIYUU, True)

        Catch ex As Exception
            ' Rethrown so that the constructor's handler reports it.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "読み取り専用項目の設定"

    ''' <summary>
    ''' 読み取り専用項目の設定
    ''' </summary>
    Private Sub setDgvReadOnlyColumn()
        ' Locks every column of all five grids, then reopens only the change-kind combo.
        ' setDgvReadOnlyColumnWithEvent builds on this blank state, so rerunning it after the kind
        ' changes cannot leave columns of the previous kind unlocked.
        Try

            For i As Integer = 0 To dgvEdit1.Columns.Count - 1
                clsCommon.dgvReadOnlyColumn(dgvEdit1, i, True)
            Next

            For i As Integer = 0 To dgvEdit2.Columns.Count - 1
                clsCommon.dgvReadOnlyColumn(dgvEdit2, i, True)
            Next

            For i As Integer = 0 To dgvEdit3.Columns.Count - 1
                clsCommon.dgvReadOnlyColumn(dgvEdit3, i, True)
            Next

            For i As Integer = 0 To dgvEdit4.Columns.Count - 1
                clsCommon.dgvReadOnlyColumn(dgvEdit4, i, True)
            Next

            For i As Integer = 0 To dgvEdit5.Columns.Count - 1
                clsCommon.dgvReadOnlyColumn(dgvEdit5, i, True)
            Next

            ' 申請区分のコンボボックスは毎回解除する
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, False)

        Catch ex As Exception
            Throw ex
        Finally
        End Try

    End Sub

#End Region

#Region "読み取り専用項目の設定（イベント発生あり）"

    ''' <summary>
    ''' 読み取り専用項目の設定
    ''' </summary>
    Private Sub setDgvReadOnlyColumnWithEvent()

        Dim strApplyKbn As String = ""

        Try
            '読み取り専用カラムの初期設定
            setDgvReadOnlyColumn()

            ' The combo holds display text, so it is turned into the code before the switch. An
            ' empty combo, or a code with no case below, leaves only the combo editable.
            If Not IsNothing(dgvEdit1.Rows(0).Cells(1).Value) Then

                strApplyKbn = clsCommon.ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(dgvEdit1.Rows(0).Cells(1).Value))

                Select Case strApplyKbn
                    ' Each kind reopens the cells that UpdateDataRow reads for it. "02" and "03"
                    ' open the start month and BIKOU. "05" opens name, kana, birthday, address,
                    ' ZANKIKAN and BIKOU. "06" opens the end month, DATE1, reason, BIKOU and both
                    ' remaining-period cells. "07" opens fees, reduction, start month and BIKOU,
                    ' and "11" opens only BIKOU. The "06" start month stays locked because
                    ' setDataGridViewStartYm fills it.
                    Case "02"
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "03"
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "05"
                        clsCommon.dgvReadOnlyColumn(dgvEdit1, 3, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit1, 4, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit1, 5, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit2, 0, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 6, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "06"
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 0, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                    Case "07"
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit3, 2, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 1, False)
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                    Case "11"
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 4, False)
                End Select
            End If


        Catch ex As Exception
            Throw ex
        Finally
        End Try

    End Sub

#End Region

#Region "変更届コンボボックスの項目を変更する"

    ''' <summary>
    ''' 変更届コンボボックスの項目を変更する
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書ID（任意）</param>
    Private Sub setApplyKbnCmbBox(Optional ByVal p_strCertificationId As String = "")

        ' Rebuilds the change-kind list for one certificate. The column's Items hold display texts
        ' and its Tag holds an ArrayList of codes, so each code is removed from both to keep them
        ' in step. Codes 01, 04, 08, 09 and 10 are always removed, and further removals depend on
        ' the certificate status in g_dstCopy. Remove does nothing in either collection when the
        ' entry is absent.
        Dim drKousin() As DataRow

        Dim strCerStts As String = ""

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setApplyKbnCmbBox：開始", Nothing)

            Dim dgccApplyKbn As DataGridViewComboBoxColumn = CType(dgvEdit1.Columns(1), DataGridViewComboBoxColumn)

            '---------------------------------------------------------------------------------------------------
            '   コンボボックスのアイテムを再設定する（消去 → クリエイト）
            '---------------------------------------------------------------------------------------------------
            ' コンボボックスのアイテムを全件キャンセルする
            dgccApplyKbn.Items.Clear()

            ' コードマスターに登録されているコンボデータをコンボボックスに設定
            clsCommon.MakeComboCodeMaster(dgvEdit1.Columns(1), C_CATEGORY_HENKOU_TODOKE, True)

            ' リストから削除
            dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "01")) '不支給開始
            dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "04")) '修正
            dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "08")) '返還免除
            dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "09")) '進級未判定
            dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "10")) 'その他

            ' タグ値を更新
            CType(dgccApplyKbn.Tag, ArrayList).Remove("01")   '不支給開始
            CType(dgccApplyKbn.Tag, ArrayList).Remove("04")   '修正
            CType(dgccApplyKbn.Tag, ArrayList).Remove("08")   '返還免除
            CType(dgccApplyKbn.Tag, ArrayList).Remove("09")   '進級未判定
            CType(dgccApplyKbn.Tag, ArrayList).Remove("10")   'その他

            '---------------------------------------------------------------------------------------------------
            '   証明書ＩＤが設定されている場合のコンボボックスのアイテムを再設定する（消去）
            '---------------------------------------------------------------------------------------------------
            If p_strCertificationId <> "" Then

                ' 修正前の証明書ステータスを取得
                drKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                ' With no matching row in the copy, the status stays empty and falls to Case Else.
                If drKousin.Count > 0 Then
                    strCerStts = drKousin(0)("CERTIFICATE_STATUS").ToString()
                End If

                Select Case strCerStts
                    ' Example: for status "22", with a master holding codes 02, 03, 05, 06, 07 and
                    ' 11, the list is left with 03 and 06.
                    Case "11", "22", "24", "98"
                        ' 不支給開始、支給停止、消滅の場合

                        'リストから削除
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "02")) '支給開始
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "05")) '変更
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "07")) '限度額見直し
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "11")) '消滅前情報

                        ' タグ値を更新
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("02")   '支給開始
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("05")   '変更
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("07")   '限度額見直し
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("11")   '消滅前情報

                    ' Status "81" leaves only 11 of those codes.
                    Case "81"
                        'リストから削除

                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "02")) '支給開始
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "03")) '支給停止
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "05")) '変更
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "06")) '消滅開始
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "07")) '限度額見直し

                        ' タグ値を更新
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("02")   '支給開始
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("03")   '支給停止
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("05")   '変更
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("06")   '消滅開始
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("07")   '限度額見直し

                    ' Any other status, including an empty one, leaves 02, 05, 06 and 07 of those
                    ' codes.
                    Case Else
                        ' その他のステータスの場合
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "03")) '支給停止
                        dgccApplyKbn.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "11")) '消滅前情報

                        ' タグ値を更新
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("03")   '支給停止
                        CType(dgccApplyKbn.Tag, ArrayList).Remove("11")   '消滅前情報

                End Select
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setApplyKbnCmbBox：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "データセットからデータグリッドビューの内容を設定する"
    ''' <summary>
    ''' データセットからデータグリッドビューの内容を設定する
    ''' </summary>
    Private Sub setDataGridView()

        '消滅開始を指示している場合の共通項目
        Dim strRiyu As String = ""
        Dim strZankikantaisyoukaisiym As String = ""
        Dim strKin1disp1 As String = ""
        Dim strKin1disp2 As String = ""

        '変数初期化
        Dim strCertificateId As String = ""
        Dim strNewApplyKbn As String = ""
        Dim strDispApplyKbn As String = ""
        Dim drShinsei() As DataRow
        Dim drKousin() As DataRow

        ' Redraws all five grids from g_dstData at g_intShinseiRowIndex. Each grid is cleared and
        ' gets exactly one row, so the rest of the form can address row 0 throughout. Ledger
        ' values come from the certificate's T_JKSDAITYO_BASE row in g_dstData, but the status
        ' shown in dgvEdit1 comes from g_dstCopy. Both Selects must find a row, otherwise indexing
        ' with (0) throws to the caller.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            'dgvの内容をクリア
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()

            ' The combo list is rebuilt for this certificate before the row is added, so the
            ' change-kind cell is filled against the list that fits this certificate's status.
            With g_dstData.Tables("T_SHINSEIINFO")
                '証明書ID
                strCertificateId = .Rows(g_intShinseiRowIndex)("CERTIFICATION_ID").ToString
                ' 証明書IDに紐づく変更内容を取得(更新用)
                drShinsei = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificateId & "'")
                ' 証明書IDに紐づく変更内容を取得(表示用)
                drKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificateId & "'")

                ' 変更届コンボボックスの項目の再設定(ステータスによって項目を減らす)
                setApplyKbnCmbBox(strCertificateId)

                ' 変更届コードが対象外の場合は表示しない
                strNewApplyKbn = .Rows(g_intShinseiRowIndex)("APPLY_KUBUN").ToString
                ' Codes outside these six show as an empty combo. UpdateDataRow then reads an
                ' empty kind, so ResetCertificationData asks MSG_015 because the stored code
                ' differs, the ledger row gets STATUS 2, and CalcData is skipped.
                Select Case strNewApplyKbn
                    Case "02", "03", "05", "06", "07", "11"

                        strDispApplyKbn = clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, strNewApplyKbn)
                    Case Else
                        strDispApplyKbn = ""
                End Select

                ' Only a "06" row carries extinction values in its SETVALUE columns: SETVALUE
                ' holds the reason code, SETVALUE5 the end month, and SETVALUE2 and SETVALUE3 the
                ' two remaining-period values. UpdateDataRow writes them back into the same
                ' columns.
                If strNewApplyKbn = "06" Then
                    strRiyu = clsCommon.ConvCodeMaster(C_CATEGORY_SYOUMETSU_RIYUU, .Rows(g_intShinseiRowIndex)("SETVALUE").ToString)
                    strZankikantaisyoukaisiym = clsCommon.cnvDateYearMonth(.Rows(g_intShinseiRowIndex)("SETVALUE5").ToString())
                    strKin1disp1 = clsCommon.convArbchar(.Rows(g_intShinseiRowIndex)("SETVALUE2").ToString())
                    strKin1disp2 = clsCommon.convArbchar(.Rows(g_intShinseiRowIndex)("SETVALUE3").ToString())
                End If

                'dgv内容の設定
                dgvEdit1.Rows.Add(New Object() {strCertificateId, _
                                                strDispApplyKbn, _
                                                clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, CStr(drKousin(0)("CERTIFICATE_STATUS").ToString())), _
                                                drShinsei(0)("NAME").ToString(), _
                                                drShinsei(0)("NAME_KANA").ToString(), _
                                                clsCommon.cnvDateTime(drShinsei(0)("BIRTHDAY").ToString())})
                ' dgvEdit2 holds the address and the course, with the course code shown as its
                ' text.
                dgvEdit2.Rows.Add(New Object() {drShinsei(0)("ADDRESS").ToString(), _
                                                clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drShinsei(0)("COURSE").ToString())})
                ' Amounts pass through clsCommon.convArbchar before display.
                dgvEdit3.Rows.Add(New Object() {clsCommon.cnvDateYearMonth(drShinsei(0)("START_DT").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("FEES").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("REDUCE_AMOUNT").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("PLAN_BASE_AMOUNT").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("PLAN_ADD_AMOUNT").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("PLAN_PAY_AMOUNT").ToString()), _
                                                clsCommon.convArbchar(drShinsei(0)("ZANKIKAN").ToString())})
                ' dgvEdit4 mixes sources. The start month and BIKOU come from the application row
                ' and DATE1 from the ledger row. The end month and reason are filled only for
                ' "06".
                dgvEdit4.Rows.Add(New Object() {strZankikantaisyoukaisiym, _
                                                clsCommon.cnvDateYearMonth(.Rows(g_intShinseiRowIndex)("START_YM").ToString()), _
                                                clsCommon.cnvDateYearMonth(drShinsei(0)("DATE1").ToString()), _
                                                strRiyu, _
                                                .Rows(g_intShinseiRowIndex)("BIKOU").ToString()})
                dgvEdit5.Rows.Add(New Object() {strKin1disp1, _
                                                strKin1disp2})
            End With

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "消滅開始時の処理"
    ''' <summary>
    ''' 消滅開始時の処理
    ''' </summary>
    Private Sub setDataGridViewStartYm()

        ' For change kind "06", derives the start month and remaining period from the end month in
        ' dgvEdit4 column 0. The remaining period comes from clsCalcCommon.funcGetZankikan over
        ' g_dstData's base and stop tables. It is 0 instead when the reason equals the second
        ' entry of the reason list. The result goes to dgvEdit5 column 0 and is committed with
        ' EndEdit. With any other kind, or an empty end month or kind, nothing changes.
        Dim dtmStart As DateTime
        Dim dtmMaxEnd As DateTime
        Dim strCerId As String = ""
        Dim intZankikankensan As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataGridViewStartYm：開始", Nothing)

            ' The combo holds display text, so it is compared with the text for code "06" rather
            ' than with the code.
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(0).Value) AndAlso _
                    clsCommon.CheckSetValue(dgvEdit1.Rows(0).Cells(1).Value) AndAlso _
                    dgvEdit1.Rows(0).Cells(1).Value = clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, "06") Then
                dtmStart = CDate(dgvEdit4.Rows(0).Cells(0).Value)
                ' One month after the end month; example: 2025年03月 gives 2025年04月 in column 1. For
                ' a day the next month lacks, DateAdd moves to that month's last day, so
                ' 2025/01/31 gives 2025/02/28.
                dtmMaxEnd = DateAdd(DateInterval.Month, 1, dtmStart)
                dgvEdit4.Rows(0).Cells(1).Value = clsCommon.cnvDateYearMonth(dtmMaxEnd.ToString)

                strCerId = CStr(dgvEdit1.Rows(0).Cells(0).Value)

                ' The reason list comes from the code master in subInit, and Items(1) is the
                ' second entry of that list.
                Dim KnsanCmbc As DataGridViewComboBoxCell = DirectCast(dgvEdit4.Rows(0).Cells(3), DataGridViewComboBoxCell)

                '開始の場合は残期間再計算を行う
                If dgvEdit4.Rows(0).Cells(3).Value <> KnsanCmbc.Items(1).ToString Then
                    intZankikankensan = CInt(clsCalcCommon.funcGetZankikan(strCerId, dtmMaxEnd, g_dstData.Tables("T_JKSDAITYO_BASE"), g_dstData.Tables("T_JKSDAITYO_TEISHI")))
                End If

                ' Written even when no recalculation ran, so choosing that second reason resets
                ' the remaining period to 0.
                dgvEdit5.Rows(0).Cells(0).Value = intZankikankensan
                dgvEdit5.EndEdit()
            Else
                'なにもしない
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataGridViewStartYm：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "データセットの更新"

    ''' <summary>
    ''' データセット更新
    ''' </summary>
    Private Function UpdateDataRow() As Boolean

        ' Writes the grids back into g_dstData for the row on screen. It returns False when the
        ' user cancels the kind switch or when the "11" reload fails. Steps: resolve the old and
        ' new kind, possibly reset the certificate's rows from g_dstCopy, write kind-specific
        ' values, and set the ledger row's STATUS to 1, 2 or 4. Finally it runs CalcData for every
        ' kind except an empty kind and "11".
        Dim strShinseiId As String = ""
        Dim strNewApplyKbn As String = ""
        Dim strCerStts As String = ""
        Dim strDispApplyKbn As String = ""
        Dim strShutokubi As String = ""
        Dim result As Boolean = True

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]updateDataRow：開始", Nothing)

            '対象データを変数に格納
            Dim tbl As DataTable
            tbl = g_dstData.Tables("T_SHINSEIINFO")
            strShinseiId = CStr(tbl.Rows(g_intShinseiRowIndex)("CERTIFICATION_ID"))
            ' The kind stored before this edit. It is compared with the newly chosen kind to
            ' decide whether the certificate's data must be reset.
            strNewApplyKbn = tbl.Rows(g_intShinseiRowIndex)("APPLY_KUBUN").ToString

            If clsCommon.CheckSetValue(dgvEdit1.Rows(0).Cells(1).Value) Then
                strDispApplyKbn = clsCommon.ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(dgvEdit1.Rows(0).Cells(1).Value))
            Else
                strDispApplyKbn = ""
            End If


            '変更届が変更された場合
            result = ResetCertificationData(g_dstData, g_dstCopy, strShinseiId, strDispApplyKbn, strNewApplyKbn)

            ' 変更届が変更できない場合は終了
            If result = False Then
                ' Exit Function returns the function's own return value, which nothing has set.
                ' The caller therefore receives False and stays on this record, with nothing
                ' further written.
                Exit Function
            End If

            '対象データを取得
            Dim drShinsei() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strShinseiId & "'")
            ' Looked up only after the possible reset, because DeleteCertificationData and
            ' CopyCertificationData replace the certificate's rows, and earlier DataRow references
            ' would no longer belong to the tables.
            Dim drShinseiHist As DataRow = g_dstCopy.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)
            Dim drKousin() As DataRow = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strShinseiId & "'")

            '証明書ステータスを変数に格納
            strCerStts = getUpdateCertificateStatus(strShinseiId, strDispApplyKbn)

            ' 開始年月の値を取得
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(1).Value) Then
                ' Start month text from dgvEdit4 column 1. Kinds "02", "03", "06" and "07" pass it
                ' through CDate, and CheckInputData has already required it for "02", "03" and
                ' "07".
                strShutokubi = dgvEdit4.Rows(0).Cells(1).Value.ToString
            Else
                strShutokubi = ""
            End If

            '変更届により、処理分岐
            With g_dstData.Tables("T_SHINSEIINFO")
                ' Kind and BIKOU are written before the switch for every kind, including "11" when
                ' its reload later returns False.
                .Rows(g_intShinseiRowIndex)("APPLY_KUBUN") = strDispApplyKbn
                .Rows(g_intShinseiRowIndex)("BIKOU") = dgvEdit4.Rows(0).Cells(4).Value
                Select Case strDispApplyKbn
                    ' The new certificate status comes from getUpdateCertificateStatus. Example:
                    ' kind "02" with status "21" in g_dstCopy stores "22".
                    Case "02"

                        'T_JKSDAITYO_BASE
                        drShinsei(0)("CERTIFICATE_STATUS") = strCerStts

                        'T_SHINSEIINFO
                        .Rows(g_intShinseiRowIndex)("START_YM") = FormatDateTime(CDate(strShutokubi), DateFormat.ShortDate)
                        .Rows(g_intShinseiRowIndex)("STATUS") = "3"
                    Case "03"

                        'T_JKSDAITYO_BASE
                        drShinsei(0)("CERTIFICATE_STATUS") = strCerStts

                        'T_SHINSEIINFO
                        .Rows(g_intShinseiRowIndex)("START_YM") = FormatDateTime(CDate(strShutokubi), DateFormat.ShortDate)
                        .Rows(g_intShinseiRowIndex)("STATUS") = "3"
                    ' For "05" the edited personal fields go into the ledger row and are also
                    ' copied to SETVALUE through SETVALUE5 of the application row. START_YM is
                    ' cleared, and CalcData uses START_DT as the change date for this kind.
                    Case "05"

                        'T_JKSDAITYO_BASE
                        drShinsei(0)("NAME") = dgvEdit1.Rows(0).Cells(3).Value
                        drShinsei(0)("NAME_KANA") = dgvEdit1.Rows(0).Cells(4).Value
                        drShinsei(0)("BIRTHDAY") = FormatDateTime(CDate(dgvEdit1.Rows(0).Cells(5).Value), DateFormat.ShortDate)
                        drShinsei(0)("ADDRESS") = dgvEdit2.Rows(0).Cells(0).Value
                        drShinsei(0)("ZANKIKAN") = dgvEdit3.Rows(0).Cells(6).Value

                        'T_SHINSEIINFO
                        .Rows(g_intShinseiRowIndex)("START_YM") = DBNull.Value

                        '変更時、ステータスを未確認に(ステータスについて諸確認)
                        .Rows(g_intShinseiRowIndex)("STATUS") = "3"

                        '直前の変更内容
                        .Rows(g_intShinseiRowIndex)("SETVALUE") = dgvEdit1.Rows(0).Cells(3).Value       '生徒氏名
                        .Rows(g_intShinseiRowIndex)("SETVALUE2") = dgvEdit1.Rows(0).Cells(4).Value      'ふりがな
                        .Rows(g_intShinseiRowIndex)("SETVALUE3") = FormatDateTime(CDate(dgvEdit1.Rows(0).Cells(5).Value), DateFormat.ShortDate)     '生年月日
                        .Rows(g_intShinseiRowIndex)("SETVALUE4") = dgvEdit2.Rows(0).Cells(0).Value     '住所
                        .Rows(g_intShinseiRowIndex)("SETVALUE5") = dgvEdit3.Rows(0).Cells(6).Value     '支給期間
                    ' This kind sets STATUS "1", where the other kinds set "3". SETVALUE4 and
                    ' DATE1 both receive the entry month from dgvEdit4 column 2.
                    Case "06"
                        'T_JKSDAITYO_BASE
                        drShinsei(0)("DATE1") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(2).Value), DateFormat.ShortDate)

                        '開始年月
                        .Rows(g_intShinseiRowIndex)("START_YM") = FormatDateTime(CDate(strShutokubi), DateFormat.ShortDate)
                        .Rows(g_intShinseiRowIndex)("STATUS") = "1"

                        ' The reason cell holds display text, so it is turned back into its code;
                        ' setDataGridView converts it to text again on the next display.
                        .Rows(g_intShinseiRowIndex)("SETVALUE") = clsCommon.ConvCodeMasterValue(C_CATEGORY_SYOUMETSU_RIYUU, CStr(dgvEdit4.Rows(0).Cells(3).Value))
                        '残月数期間変更
                        .Rows(g_intShinseiRowIndex)("SETVALUE2") = dgvEdit5.Rows(0).Cells(0).Value
                        '残月数単位
                        .Rows(g_intShinseiRowIndex)("SETVALUE3") = dgvEdit5.Rows(0).Cells(1).Value
                        .Rows(g_intShinseiRowIndex)("SETVALUE4") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(2).Value), DateFormat.ShortDate)
                        '在学終了年月
                        .Rows(g_intShinseiRowIndex)("SETVALUE5") = FormatDateTime(CDate(dgvEdit4.Rows(0).Cells(0).Value), DateFormat.ShortDate)
                    Case "07"

                        'T_JKSDAITYO_BASE
                        drShinsei(0)("FEES") = dgvEdit3.Rows(0).Cells(1).Value
                        drShinsei(0)("REDUCE_AMOUNT") = dgvEdit3.Rows(0).Cells(2).Value

                        'T_SHINSEIINFO
                        .Rows(g_intShinseiRowIndex)("START_YM") = FormatDateTime(CDate(strShutokubi), DateFormat.ShortDate)
                        .Rows(g_intShinseiRowIndex)("STATUS") = "3"
                        ' Old fees and reduction come from g_dstCopy and the new ones from the
                        ' grid. SETVALUE and SETVALUE2 therefore hold the fees before and after,
                        ' and SETVALUE3 and SETVALUE4 the reduction before and after.
                        .Rows(g_intShinseiRowIndex)("SETVALUE") = drKousin(0)("FEES")
                        .Rows(g_intShinseiRowIndex)("SETVALUE2") = dgvEdit3.Rows(0).Cells(1).Value
                        .Rows(g_intShinseiRowIndex)("SETVALUE3") = drKousin(0)("REDUCE_AMOUNT")
                        .Rows(g_intShinseiRowIndex)("SETVALUE4") = dgvEdit3.Rows(0).Cells(2).Value
                    Case "11"
                        ' setSyoumetsumaeInfo replaces this certificate's ledger rows from a CSV
                        ' file, so drShinsei is selected again before the snapshot values are read
                        ' from it. On failure the method leaves at once with False and skips the
                        ' STATUS settings below.
                        If setSyoumetsumaeInfo(strShinseiId) = True Then
                            drShinsei = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strShinseiId & "'")

                            With g_dstData.Tables("T_SHINSEIINFO")
                                ' START_YM becomes the first of the month of the latest "06"
                                ' application stored in the database for this certificate.
                                .Rows(g_intShinseiRowIndex)("START_YM") = getSyoumetsuStartYm(strShinseiId)
                                .Rows(g_intShinseiRowIndex)("STATUS") = "3"
                                .Rows(g_intShinseiRowIndex)("SETVALUE") = drShinsei(0)("CERTIFICATE_STATUS")
                                .Rows(g_intShinseiRowIndex)("SETVALUE2") = drShinsei(0)("FEES")
                                .Rows(g_intShinseiRowIndex)("SETVALUE3") = drShinsei(0)("REDUCE_AMOUNT")
                                .Rows(g_intShinseiRowIndex)("SETVALUE4") = drShinsei(0)("PLAN_BASE_AMOUNT")
                                .Rows(g_intShinseiRowIndex)("SETVALUE5") = drShinsei(0)("PLAN_ADD_AMOUNT")
                                .Rows(g_intShinseiRowIndex)("SETVALUE6") = drShinsei(0)("PLAN_PAY_AMOUNT")
                            End With
                        Else
                            Return False
                        End If
                End Select
                ' STATUS on the ledger row starts at 1. It becomes 2 when no kind is chosen, and 4
                ' when one of the checks below shows MSG_016 or MSG_017.
                drShinsei(0)("STATUS") = 1  ' 更新時ステータス設定
                '変更届が選択されていない場合
                If strDispApplyKbn = "" Then
                    drShinsei(0)("STATUS") = 2
                Else
                    ' When a kind is chosen and the row's SHINSEI_APPLY_KUBUN is set to anything
                    ' other than "06", MSG_016 is shown and STATUS becomes 4.
                    If clsCommon.CheckSetValue(.Rows(g_intShinseiRowIndex)("SHINSEI_APPLY_KUBUN")) Then
                        '消滅開始(06)でない場合、ステータスを４にする
                        If .Rows(g_intShinseiRowIndex)("SHINSEI_APPLY_KUBUN").ToString <> "06" Then
                            '変更届が選択されている場合、エラーのメッセージを表示
                            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", strShinseiId, "", ""), _
                                                                MessageBoxIcon.Information, _
                                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            'ステータスを４にする
                            drShinsei(0)("STATUS") = 4
                        End If
                    End If


                    ' The state is read from g_dstCopy's T_JKSDAITYO_STATE for the start month.
                    ' With STATUS still 1 and a state of "", "0" or "1", MSG_017 is shown and
                    ' STATUS becomes 4. A row already at 4 gets no second message.
                    If strDispApplyKbn = "02" OrElse strDispApplyKbn = "03" Then
                        '履歴ではなくマスタを参照してステータス計算する
                        Dim strStState As String = ""
                        strStState = clsCalcCommon.funcGetJukyuState(CDate(strShutokubi), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strShinseiId)
                        '支給対象 0:対象 1:一時停止
                        If drShinsei(0)("STATUS") = 1 AndAlso (strStState = "" OrElse strStState = "0" OrElse strStState = "1") Then
                            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", strShinseiId, "", ""), _
                                                                MessageBoxIcon.Information, _
                                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            'ステータスを４にする
                            drShinsei(0)("STATUS") = 4
                        End If
                    ElseIf strDispApplyKbn = "06" Then
                        '履歴ではなくマスタを参照してステータス計算する
                        Dim strStStateChange As String = ""
                        ' For "06", MSG_017 is shown only when both the end month and the start
                        ' month have a state of "", "0" or "1". If either one falls outside that
                        ' set, STATUS stays 1.
                        Dim strStStateStart As String = ""
                        strStStateStart = clsCalcCommon.funcGetJukyuState(CDate(dgvEdit4.Rows(0).Cells(0).Value), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strShinseiId)
                        strStStateChange = clsCalcCommon.funcGetJukyuState(CDate(strShutokubi), g_dstCopy.Tables("T_JKSDAITYO_STATE"), strShinseiId)
                        '支給対象 0:対象 1:一時停止
                        If drShinsei(0)("STATUS") = 1 AndAlso (strStStateChange = "" OrElse strStStateChange = "0" OrElse strStStateChange = "1") Then
                            If strStStateStart = "" OrElse strStStateStart = "0" OrElse strStStateStart = "1" Then
                                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", strShinseiId, "", ""), _
                                                                    MessageBoxIcon.Information, _
                                                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                                'ステータスを４にする
                                drShinsei(0)("STATUS") = 4
                            End If
                        End If
                    End If
                End If
            End With

            ' CalcData rebuilds the state, detail and stop rows from the values just written. Kind
            ' "11" is left out because its rows came from the CSV file.
            If strDispApplyKbn <> "" AndAlso strDispApplyKbn <> "11" Then
                '残月数などの再計算を行う
                CalcData(g_intShinseiRowIndex)
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]updateDataRow：終了", Nothing)
        End Try

        ' Returns result, which is True at this point, because a False from ResetCertificationData
        ' already left the function earlier.
        Return result
    End Function

    ''' <summary>
    ''' 変更時データセット再構築
    ''' </summary>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_strCertificationId">証明書ID</param>
    ''' <param name="p_strApplyKubun">変更区分</param>
    Private Function ResetCertificationData(ByRef p_dstData As DataSet, ByRef p_dstCopy As DataSet, ByVal p_strCertificationId As String, _
                                            ByVal p_strApplyKubun As String, ByVal p_strAppluKubunBefor As String) As Boolean

        ' Decides what a kind switch does. When a kind is already stored and the new one differs,
        ' MSG_015 asks for confirmation. OK deletes the certificate's rows from g_dstData and
        ' imports them again from g_dstCopy, while Cancel returns False. A first choice, or an
        ' unchanged kind, returns True with no question. Example: stored "05", chosen "07",
        ' answered OK: the ledger values saved for "05" are replaced by the copied ones.
        Dim ResetFlg As Boolean = True
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]ResetCertificationData：開始", Nothing)

            '変更届の初期値が設定されていて変更する場合、ダイアログで再計算の確認を行う
            If clsCommon.CheckSetValue(p_strAppluKubunBefor) AndAlso p_strAppluKubunBefor <> p_strApplyKubun Then
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                                                    MessageBoxIcon.Question, _
                                                    MessageBoxButtons.OKCancel, _
                                                    MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                    ' Deletion comes first, so the import does not add a second set of rows for
                    ' the same ID.
                    Call DeleteCertificationData(p_dstData, p_strCertificationId)
                    Call CopyCertificationData(p_dstCopy, p_dstData, p_strCertificationId)
                Else
                    ResetFlg = False
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]ResetCertificationData：終了", Nothing)
        End Try

        Return ResetFlg
    End Function

    ''' <summary>
    ''' 変更時データセット再構築（削除）
    ''' </summary>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Sub DeleteCertificationData(ByRef p_dstData As DataSet, ByVal p_strCertificationId As String)
        ' Deletes every row with this CERTIFICATION_ID from every non-empty table except
        ' T_STATE_MANAGE, so each such table needs a CERTIFICATION_ID column. AcceptChanges then
        ' removes the rows for good. AcceptChanges runs on the whole DataSet, so any other pending
        ' row states are committed as well.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]DeleteCertificationData：開始", Nothing)

            For Each tbl As DataTable In p_dstData.Tables
                If tbl.TableName <> "T_STATE_MANAGE" AndAlso tbl.Rows.Count > 0 Then
                    Dim drs() As DataRow = tbl.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                    For Each dr As DataRow In drs
                        dr.Delete()
                    Next
                End If
            Next
            p_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]DeleteCertificationData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 変更時データセット再構築（コピー）
    ''' </summary>
    ''' <param name="p_dstFrom">コピー元データセット</param>
    ''' <param name="p_dstTo">コピー先データセット</param>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Sub CopyCertificationData(ByRef p_dstFrom As DataSet, ByRef p_dstTo As DataSet, ByVal p_strCertificationId As String)
        ' Imports this certificate's rows from each non-empty source table except T_STATE_MANAGE
        ' into the same-named target table, which must exist. It then rebuilds that target table
        ' in CERTIFICATION_ID order: copy, sorted Select, Clear, then ImportRow for each row.
        ' Example: target IDs B and C plus imported A give A, B, C. Rows with equal IDs keep
        ' whatever order the sorted Select returns.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CopyCertificationData：開始", Nothing)
            For Each tbl As DataTable In p_dstFrom.Tables
                If tbl.TableName <> "T_STATE_MANAGE" AndAlso tbl.Rows.Count > 0 Then
                    Dim drs() As DataRow = tbl.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                    For Each dr As DataRow In drs
                        p_dstTo.Tables(tbl.TableName).ImportRow(dr)
                    Next

                    '--------------------------------------------------
                    '   証明書ID順に並べ替え
                    '--------------------------------------------------
                    Dim dtCopy As DataTable = p_dstTo.Tables(tbl.TableName).Copy()  ' ソート用にコピー
                    Dim drCopies() As DataRow = dtCopy.Select(Nothing, "CERTIFICATION_ID ASC")   ' ソート済みコピーから全データを抽出
                    p_dstTo.Tables(tbl.TableName).Clear()   ' クリア
                    For i As Integer = 0 To drCopies.Length - 1
                        p_dstTo.Tables(tbl.TableName).ImportRow(drCopies(i))    ' ソート済みコピーより、クリア後のデータセットに再格納
                    Next
                End If
            Next
            ' As in DeleteCertificationData, AcceptChanges applies to the whole target DataSet.
            p_dstTo.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CopyCertificationData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 変更後証明書ステータスを返す（修正画面と同じ処理）
    ''' </summary>
    ''' <param name="p_strApplyKubun">変更種類</param>
    Private Function getUpdateCertificateStatus(ByVal p_strCertificationId As String, ByVal p_strApplyKubun As String) As String

        ' Maps the status before the edit (from g_dstCopy) and the change kind to the status to
        ' store. Kind "02" maps 21→22, 23→24, 99→98 and anything else to 11. Kind "03" maps 22→21,
        ' 24→23, 98→99 and anything else to "2". Kinds "05", "06" and "07" keep the old status.
        ' Kind "11", an empty kind and any unlisted kind return an empty string. The certificate
        ' must have a row in the copy.
        Dim drKousin() As DataRow   ' 証明書IDに紐づく変更内容を取得(表示用)
        Dim strBeforCerStts As String = ""  ' 修正前証明書ステータス
        Dim strAftCerStts As String = ""    ' 修正後証明書ステータス


        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]getUpdateCertificateStatus：開始", Nothing)

            '------------------------------------------
            '   修正前証明書ステータス保持
            '   （修正前ステータス保存用を参照する）
            '------------------------------------------
            ' 証明書IDに紐づく変更内容を取得(表示用)
            drKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' 証明書ステータス
            strBeforCerStts = CStr(drKousin(0)("CERTIFICATE_STATUS"))

            '-----------------------------------------------
            '   証明書IDに紐づく証明書ステータスを更新
            '-----------------------------------------------
            Select Case p_strApplyKubun
                Case "02"

                    Select Case strBeforCerStts
                        Case Is = "21"
                            strAftCerStts = "22"
                        Case Is = "23"
                            strAftCerStts = "24"
                        Case Is = "99"
                            strAftCerStts = "98"
                        Case Else
                            strAftCerStts = "11"
                    End Select

                Case "03"

                    Select Case strBeforCerStts
                        Case Is = "22"
                            strAftCerStts = "21"
                        Case Is = "24"
                            strAftCerStts = "23"
                        Case Is = "98"
                            strAftCerStts = "99"
                        Case Else
                            strAftCerStts = "2"
                    End Select

                Case "05"

                    'ステータスは変わらない
                    strAftCerStts = strBeforCerStts

                Case "06"

                    'ステータスは変わらない
                    strAftCerStts = strBeforCerStts

                Case "07"

                    'ステータスは変わらない
                    strAftCerStts = strBeforCerStts

                Case Is = "11"

                    'ステータス変更は行わない

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]getUpdateCertificateStatus：終了", Nothing)
        End Try

        Return strAftCerStts

    End Function

#End Region

#Region "入力チェック"

    ''' <summary>
    ''' 入力データのチェックを行います。
    ''' </summary>
    ''' <returns>True:正常データ、False:異常データ</returns>
    Private Function CheckInputData() As Boolean

        ' Validates the grid cells for the chosen kind, showing the first failing message and
        ' returning False. Two Select blocks run in turn. The first checks the start month for
        ' "02", "03" and "07", and the second checks kind-specific fields for "05", "06" and "07",
        ' so "07" passes through both. An empty or unlisted kind, "11" included, passes with no
        ' checks.
        Dim strCerId As String = ""
        Dim strChange As String = ""
        Dim intGendominSikyu As Integer = 0
        Dim intGendominTaniSikyu As Integer = 0
        Dim drShinsei() As DataRow
        Dim drKousin() As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CheckInputData：開始", Nothing)

            '-----------------------------------------------------
            '   証明書IDに紐づく変更内容を取得
            '-----------------------------------------------------
            strCerId = CStr(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiRowIndex)("CERTIFICATION_ID"))
            drShinsei = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCerId & "'")
            drKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCerId & "'")

            '-----------------------------------------------------
            '   自校限度期間、単位を取得
            '-----------------------------------------------------
            intGendominSikyu = CInt(g_drGendoMaster(0)("GENDO_KIKAN"))
            intGendominTaniSikyu = CInt(g_drGendoMaster(0)("GENDO_UNITS"))

            '-----------------------------------------------------
            '   変更内容により、処理を分岐
            '-----------------------------------------------------
            With dgvEdit1.Rows(0).Cells(1)
                ' The combo text is turned into its code. An empty combo gives an empty code, and
                ' no checks apply.
                If clsCommon.CheckSetValue(.Value) Then
                    strChange = clsCommon.ConvCodeMasterValue(C_CATEGORY_HENKOU_TODOKE, CStr(.Value))
                Else
                    strChange = ""
                End If
            End With

            Select Case strChange
                Case "02", "03", "07" '支給開始,停止,限度額見直し
                    With dgvEdit4
                        If clsCommon.CheckSetValue(.Rows(0).Cells(1).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "開始年月", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                            Return False
                        End If
                        ' The start month must not precede the ledger's START_DT; the message
                        ' shows START_DT formatted as yyyy年MM月.
                        If Date.Parse(CStr(.Rows(0).Cells(1).Value)) < Date.Parse(CStr(drShinsei(0)("START_DT"))) Then
                            Dim strDisp As String = Format(Date.Parse(CStr(drShinsei(0)("START_DT"))), "yyyy年MM月")
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", strDisp, "開始年月", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        ' The start month must fall in the processing year, from 1 April of
                        ' _intShoriNendo to 31 March of the following year, with both ends inside.
                        ' Example: for 2024 the allowed range is 2024/04/01 to 2025/03/31.
                        If Date.Parse(CStr(.Rows(0).Cells(1).Value)) < Date.Parse(clsDefine._intShoriNendo.ToString() + "/04/01") Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        If Date.Parse((clsDefine._intShoriNendo + 1).ToString + "/03/31") < Date.Parse(CStr(.Rows(0).Cells(1).Value)) Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With
            End Select

            Select Case strChange
                Case "05" '変更
                    With dgvEdit1
                        If clsCommon.CheckSetValue(.Rows(0).Cells(3).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生徒氏名", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False

                        End If
                        ' After the name and kana are found to be set,
                        ' clsCommon.CheckNameWithFullSpase must also accept each of them.
                        If clsCommon.CheckNameWithFullSpase(CStr(.Rows(0).Cells(3).Value)) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "生徒氏名", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckSetValue(.Rows(0).Cells(4).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "ふりがな", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckNameWithFullSpase(CStr(.Rows(0).Cells(4).Value)) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "ふりがな", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckSetValue(.Rows(0).Cells(5).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "生年月日", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        ' A birthday for which clsCommon.GetAge against today returns a value
                        ' below 0 is rejected with MSG_009.
                        If clsCommon.GetAge(Date.Parse(CStr(.Rows(0).Cells(5).Value)), Today()) < 0 Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", CStr(0), "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With

                    With dgvEdit3
                        If clsCommon.CheckSetValue(.Rows(0).Cells(6).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "支給限度期間", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False

                        End If

                        ' The period must lie between 1 and GENDO_KIKAN months. Example: with
                        ' GENDO_KIKAN 36, both 0 and 37 are rejected and the message names 1月 and
                        ' 36月. A value that passes then goes to CheckGendoKikanChangeValue, which
                        ' asks for confirmation when it differs from g_dstCopy's ZANKIKAN.
                        If clsCommon.CheckNumRange(CStr(.Rows(0).Cells(6).Value), 1, intGendominSikyu) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "支給限度期間", "1月", intGendominSikyu & "月"), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With

                    '   支給限度期間を変更した場合、再計算を行う
                    If CheckGendoKikanChangeValue(strCerId) = False Then Return False

                ' For "06" the end month is required first. The start-month checks follow, using
                ' the same rules as above except at the end of the processing year.
                Case "06"
                    With dgvEdit4
                        If clsCommon.CheckSetValue(.Rows(0).Cells(0).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "在学終了年月", "", ""), _
                                    MessageBoxIcon.Exclamation, _
                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        '入力有りの場合
                        Dim dtstart As Date = Date.Parse(drShinsei(0)("START_DT").ToString)
                        ' dtend is the end of payment computed from g_dstCopy's DATE2, the ledger
                        ' START_DT and ZANKIKAN. Only an end month equal to dtend may carry the
                        ' start month past the processing year.
                        Dim dtend As Date = clsCalcCommon.funcGetJukyuEndDate(drKousin(0)("DATE2").ToString, dtstart, CInt(drShinsei(0)("ZANKIKAN")))
                        ' Column 1 is not checked for presence here; setDataGridViewStartYm
                        ' normally fills it. An empty value makes Date.Parse throw, and the
                        ' exception reaches the button's handler, which reports it.
                        If Date.Parse(CStr(.Rows(0).Cells(1).Value)) < Date.Parse(CStr(drShinsei(0)("START_DT"))) Then
                            Dim strDisp As String = Format(Date.Parse(CStr(drShinsei(0)("START_DT"))), "yyyy年MM月")
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", strDisp, "在学終了年月", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If Date.Parse(CStr(.Rows(0).Cells(1).Value)) < Date.Parse(clsDefine._intShoriNendo.ToString() + "/04/01") Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                                                        MessageBoxIcon.Exclamation, _
                                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        ' Example: in processing year 2024 with end month 2025/03, the derived
                        ' start month 2025/04 lies after 2025/03/31. It passes only when the end
                        ' month equals dtend.
                        If Date.Parse((clsDefine._intShoriNendo + 1).ToString + "/03/31") < Date.Parse(CStr(.Rows(0).Cells(1).Value)) AndAlso _
                            Date.Parse(CStr(dgvEdit4.Rows(0).Cells(0).Value)) <> dtend Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                                                        MessageBoxIcon.Exclamation, _
                                                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        ' Entry month (column 2) and reason (column 3) are both required; a
                        ' missing reason uses MSG_003 rather than MSG_004.
                        If clsCommon.CheckSetValue(.Rows(0).Cells(2).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "入学年月", "", ""), _
                                    MessageBoxIcon.Exclamation, _
                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                        If clsCommon.CheckSetValue(.Rows(0).Cells(3).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "理由", "", ""), _
                                    MessageBoxIcon.Exclamation, _
                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With

                    With dgvEdit5
                        If clsCommon.CheckSetValue(.Rows(0).Cells(0).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "残支給期間", "", ""), _
                                                                MessageBoxIcon.Exclamation, _
                                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        ' The remaining period must be 0 to GENDO_KIKAN months; 0 is allowed here,
                        ' unlike the 1-month minimum for kind "05".
                        If clsCommon.CheckNumRange(CStr(.Rows(0).Cells(0).Value), 0, intGendominSikyu) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "残支給期間", "0月", intGendominSikyu & "月"), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        ' The unit count may be empty; when set, it must lie between 0 and
                        ' GENDO_UNITS.
                        If clsCommon.CheckSetValue(.Rows(0).Cells(1).Value) AndAlso clsCommon.CheckNumRange(CStr(.Rows(0).Cells(1).Value), 0, intGendominTaniSikyu) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "残支給単位", "0", CStr(intGendominTaniSikyu)), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With

                Case Is = "07"
                    With dgvEdit3
                        '授業料（月額）
                        If clsCommon.CheckSetValue(.Rows(0).Cells(1).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "授業料（月額）", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        ElseIf clsCommon.CheckNumRange(CStr(.Rows(0).Cells(1).Value), 1, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "授業料（月額）", "1", "9999999"), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If

                        '減免額
                        If clsCommon.CheckSetValue(.Rows(0).Cells(2).Value) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "減免額（月額）", "", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        ElseIf clsCommon.CheckNumRange(CStr(.Rows(0).Cells(2).Value), 0, 9999999) = False Then
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "減免額（月額）", "0", "9999999"), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        ElseIf CDec(.Rows(0).Cells(1).Value) < CDec(.Rows(0).Cells(2).Value) Then
                            'エラー
                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "減免額（月額）", "授業料（月額）", ""), _
                                                            MessageBoxIcon.Exclamation, _
                                                            MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End With
            End Select

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CheckInputData：終了", Nothing)
        End Try

        ' Reached only when every check for the chosen kind has passed.
        Return True

    End Function

#Region "限度額の変更検出"
    ''' <summary>
    ''' 支給限度期間が修正されたかをチェックし、再計算の確認を行う
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Function CheckGendoKikanChangeValue(ByVal p_strCertificationId As String) As Boolean
        ' Compares the edited period (dgvEdit3 column 6) with ZANKIKAN in g_dstCopy as text. If
        ' they differ, MSG_014 asks about the change, showing old and new values with 月; Cancel
        ' returns False. OK, or no difference, returns True. Example: 24 stored and 36 entered
        ' shows 24月 and 36月.
        Dim Res As Boolean = True
        Dim drKousin() As DataRow
        Dim strNewKikan As String = ""
        Dim strOldKikan As String = ""

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CheckGendoKikanChangeValue：開始", Nothing)

            '-----------------------------------------------------
            '   証明書IDに紐づく変更内容を取得
            '-----------------------------------------------------
            drKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            strNewKikan = dgvEdit3.Rows(0).Cells(6).Value.ToString
            strOldKikan = drKousin(0)("ZANKIKAN").ToString
            If strNewKikan <> strOldKikan Then
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "支給限度期間", strOldKikan & "月", strNewKikan & "月"), _
                                                    MessageBoxIcon.Question, _
                                                    MessageBoxButtons.OKCancel, _
                                                    MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                    Res = False
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CheckGendoKikanChangeValue：終了", Nothing)
        End Try

        Return Res

    End Function
#End Region

#End Region

#Region "消滅日前情報のセット"


    ''' <summary>
    ''' 消滅前情報のCSV選択・データセット更新
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Function setSyoumetsumaeInfo(ByVal p_strCertificationId As String) As Boolean

        ' Finds the CSV file for kind "11", loads it into g_dstData and checks it against the
        ' database. One "<ID>_*.csv" in the input folder is used in place, and more than one gives
        ' MSG_018. With none, it copies the last match from the output folder's
        ' "00_生徒情報\99_消滅前情報", or gives MSG_019 when none is there. A missing folder returns False
        ' without a message from this method.
        Dim Res As Boolean = True

        Dim strShoumetsuFullFilePath As String = ""
        Dim strShoumetsuFileName As String = ""
        Dim strShoumetsumaeInfoInputName As String = ""
        Dim drShinsei() As DataRow
        Dim intShinseiCount As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setSyoumetsumaeInfo：開始", Nothing)

            '対象フォルダの確認
            If Not clsCommon.funcCheckFolder(g_strCsvInputPath) Then
                Res = False
                Exit Try
            End If
            If Not clsCommon.funcCheckFolder(Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) Then
                Res = False
                Exit Try
            End If

            ' Example: ID A123 matches A123_1.csv and A123_x.csv but not A1234_1.csv, because the
            ' underscore must directly follow the ID.
            strShoumetsumaeInfoInputName = p_strCertificationId & "_*.csv"

            If Directory.GetFileSystemEntries(g_strCsvInputPath, strShoumetsumaeInfoInputName).Count() = 1 Then
                'ワイルドカードで検索してデータが1件の場合はコピーしない
                strShoumetsuFullFilePath = Directory.GetFileSystemEntries(g_strCsvInputPath, strShoumetsumaeInfoInputName)(0)
            ElseIf Directory.GetFileSystemEntries(g_strCsvInputPath, strShoumetsumaeInfoInputName).Count() > 1 Then
                '複数ある場合エラー
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", p_strCertificationId, "", ""), _
                 MessageBoxIcon.Exclamation, _
                 MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Return False
            Else
                'データが1件未満の場合は99_消滅前情報のデータをコピー
                Dim strShoumetsumaeInfoFolderName As String = ""
                Dim strShoumetsuFullFilePath99 As String = ""
                Dim strShoumetsuFileName99 As String = ""

                '対象フォルダの確認
                strShoumetsumaeInfoFolderName = Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報")
                If Not clsCommon.funcCheckFolder(strShoumetsumaeInfoFolderName) Then
                    Res = False
                    Exit Try
                End If
                strShoumetsumaeInfoFolderName = Path.Combine(strShoumetsumaeInfoFolderName, "99_消滅前情報")
                If Not clsCommon.funcCheckFolder(strShoumetsumaeInfoFolderName) Then
                    Res = False
                    Exit Try
                End If

                'データがない場合はエラー
                If Directory.GetFileSystemEntries(strShoumetsumaeInfoFolderName, strShoumetsumaeInfoInputName).Count() = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", p_strCertificationId, "", ""), _
                MessageBoxIcon.Exclamation, _
                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    Return False
                End If

                '一覧の最後のファイルをコピー
                strShoumetsuFullFilePath99 = Directory.GetFileSystemEntries(strShoumetsumaeInfoFolderName, strShoumetsumaeInfoInputName)(Directory.GetFileSystemEntries(strShoumetsumaeInfoFolderName, strShoumetsumaeInfoInputName).Length - 1)
                ' The last entry, in the order GetFileSystemEntries returns, is used. The copy
                ' keeps its file name in the input folder, and that name matches the pattern that
                ' just found nothing there. File.Copy therefore meets no existing target unless
                ' one appears in between.
                strShoumetsuFileName99 = System.IO.Path.GetFileName(strShoumetsuFullFilePath99)
                strShoumetsuFullFilePath = Path.Combine(g_strCsvInputPath, strShoumetsuFileName99)

                File.Copy(strShoumetsuFullFilePath99, strShoumetsuFullFilePath)

            End If

            '消滅前情報の読込
            If setDataSetFromSyoumetsumaeInfo(p_strCertificationId, strShoumetsuFullFilePath, intShinseiCount) = True Then
                ' The file name goes to SETVALUE10 of the first T_SHINSEIINFO row that Select
                ' returns for this ID.
                strShoumetsuFileName = System.IO.Path.GetFileName(strShoumetsuFullFilePath)

                'ファイル名をセット
                Dim drsShinseiInfo() As DataRow = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                If drsShinseiInfo.Length > 0 Then
                    drsShinseiInfo(0)("SETVALUE10") = strShoumetsuFileName
                End If

            Else
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), _
                                                 MessageBoxIcon.Exclamation, _
                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '申請中連番にすでに申請されている場合エラー
            If intShinseiCount <> getBeforeSyoumetsuCount(p_strCertificationId) Then

                ' Reached after the tables have already been replaced from the file. The file's
                ' T_SHINSEIINFO data-row count must equal the database's count of applications
                ' before the latest "06" one. On a mismatch the ledger row gets STATUS 2 and the
                ' method returns False, which makes UpdateDataRow return False too.
                drShinsei = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                drShinsei(0)("STATUS") = 2

                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", p_strCertificationId, "", ""), _
                                                 MessageBoxIcon.Exclamation, _
                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Return False
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setSyoumetsumaeInfo：終了", Nothing)
        End Try

        ' True unless a folder check failed; every other failure returns False directly.
        Return Res

    End Function
    ''' <summary>
    ''' 消滅前情報からデータセットに入れる
    ''' （現状は後ろの情報を結果とする）
    ''' </summary>
    ''' <param name="p_strFullFilePath">CSVファイルパス</param>
    Private Function setDataSetFromSyoumetsumaeInfo(ByVal p_strCertificationId As String, ByVal p_strFullFilePath As String, ByRef p_intShinseiCount As Integer) As Boolean
        ' Reads a tab-separated file in code page 932 (Shift_JIS) line by line, then replaces this
        ' certificate's rows table by table. A line with no tab names a table, the next line holds
        ' its column names, and the lines after that are data rows. Example: "T_JKSDAITYO_DETAIL",
        ' "CERTIFICATION_ID<TAB>…", "A123<TAB>…" is one section holding one row. T_SHINSEIINFO
        ' data rows are only counted, and T_SHINSEIINFO_BEF_KINGAKU is ignored.
        Dim Res As Boolean = True
        Dim tfCsv As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataSetFromSyoumetsumaeInfo：開始", Nothing)

            'CSV読み込み
            tfCsv = New Microsoft.VisualBasic.FileIO.TextFieldParser(p_strFullFilePath, System.Text.Encoding.GetEncoding(932))
            ' Only ReadLine is used, so the parser's own field splitting and quote handling take
            ' no part; the split on tabs below does the work.
            Dim strInput As String = tfCsv.ReadLine
            Dim intRowCount As Integer = 0
            Dim strParentTable As String = ""
            Dim hsCsv As New Hashtable
            Dim strShoudakuTables() As String
            Dim alTmp As ArrayList
            Dim dr As DataRow
            Dim dtPP As DataTable
            Dim drPP As DataRow
            Dim dec As Decimal = Nothing
            Dim cellType As Type

            ' Stops at the first empty line. At end of file ReadLine returns Nothing, which VB
            ' string comparison treats as equal to "", so that also ends the loop. Lines after an
            ' empty line are never read.
            While Not strInput = "" '空行だったらやめる
                intRowCount = intRowCount + 1
                ' A line that clsCsvCommon.chkDoubleQuot1stChar rejects ends the read with False
                ' before any table is changed.
                If Not clsCsvCommon.chkDoubleQuot1stChar(strInput, intRowCount, p_strFullFilePath, True) Then
                    tfCsv.Close()
                    Return False
                End If

                '----------------------------------------------------------------
                '   CSVデータの分解　→　行列に追加
                '----------------------------------------------------------------
                strShoudakuTables = strInput.Split(vbTab)

                ' A line with no tab gives one field and starts a section. A data line before the
                ' first section has no list to join and throws, and a section name seen twice
                ' makes Hashtable.Add throw.
                If strShoudakuTables.Length = 1 Then
                    '項目名だったら(フィールド数1)
                    alTmp = New ArrayList
                    strParentTable = strShoudakuTables(0)
                    hsCsv.Add(strParentTable, alTmp)
                Else
                    '行列に追加
                    CType(hsCsv.Item(strParentTable), ArrayList).Add(strShoudakuTables)
                End If

                strInput = tfCsv.ReadLine
            End While

            ' ROW_ID of this certificate's current ledger row, read before any table is replaced.
            ' It is stamped on every new row before the file's columns are applied, so a ROW_ID
            ' column in the file overrides it, and an empty ROW_ID field there sets DBNull.
            Dim StrRowId As Decimal = CDec(g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")(0)("ROW_ID"))
            Dim strParentColumnData() As String

            ' Hashtable keys come in no defined order, so tables are replaced in any order.
            ' Sections naming a table that g_dstData does not have are skipped.
            For Each strCsvTableName As String In hsCsv.Keys
                If Not strCsvTableName = "T_SHINSEIINFO" AndAlso
                Not strCsvTableName = "T_SHINSEIINFO_BEF_KINGAKU" AndAlso
                g_dstData.Tables.Contains(strCsvTableName) Then '審査金額を取り込まない

                    Dim alNewRows As New ArrayList

                    'データセットに行追加
                    alTmp = CType(hsCsv.Item(strCsvTableName), ArrayList)

                    If alTmp.Count > 1 Then

                        ' Index 0 is the header line that supplies column names. Example: a
                        ' section with a header and three data lines adds three rows.
                        For intCnt As Integer = 1 To alTmp.Count - 1 ' 最初の一件（説明行）を飛ばす
                            dtPP = g_dstData.Tables(strCsvTableName)
                            drPP = dtPP.NewRow
                            drPP("ROW_ID") = StrRowId

                            strParentColumnData = CType(alTmp(intCnt), String())


                            For colNum As Integer = 0 To strParentColumnData.Length - 1
                                ' Each name in the header must be a column of the target table,
                                ' and a data line may not have more fields than the header.
                                Dim StrColName As String = alTmp(0)(colNum).ToString()

                                'データが空ならハズす。
                                If strParentColumnData(colNum) = "" Then
                                    ' An empty field becomes DBNull. Every other field is
                                    ' converted with Convert.ChangeType to the column's type under
                                    ' the current culture, and a field that does not convert
                                    ' throws.
                                    drPP(StrColName) = DBNull.Value
                                    Continue For
                                End If

                                'データ型を取得
                                cellType = g_dstData.Tables(strCsvTableName).Columns(StrColName).DataType

                                drPP(StrColName) = Convert.ChangeType(strParentColumnData(colNum), cellType)

                            Next

                            alNewRows.Add(drPP)
                            dtPP = Nothing
                            drPP = Nothing
                        Next
                    End If

                    '対象証明書IDのレコードをすべて削除
                    For Each dr In g_dstData.Tables(strCsvTableName).Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
                        ' All new rows are built before the old ones are deleted, so a conversion
                        ' error leaves this table untouched. Tables handled earlier in the loop
                        ' stay replaced.
                        dr.Delete()
                    Next
                    ' AcceptChanges removes the deleted rows at once. A section with only its
                    ' header line still deletes the existing rows and adds none.
                    g_dstData.Tables(strCsvTableName).AcceptChanges()

                    For Each drNew As DataRow In alNewRows
                        g_dstData.Tables(strCsvTableName).Rows.Add(drNew)
                    Next
                    g_dstData.Tables(strCsvTableName).AcceptChanges()
                End If

            Next


            tfCsv.Close()

            ' Counts the data lines under T_SHINSEIINFO, header excluded; example: a header and 3
            ' lines give 3. The file must contain that section, otherwise the lookup yields
            ' Nothing and this line throws.
            p_intShinseiCount = CType(hsCsv.Item("T_SHINSEIINFO"), ArrayList).Count - 1


        Catch ex As Exception
            Throw ex
        Finally
            ' Closes the parser on every path, including the early return and an exception.
            If tfCsv IsNot Nothing Then tfCsv.Close()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]setDataSetFromSyoumetsumaeInfo：終了", Nothing)
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' 消滅開始前申請のスタートYMを取得
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Function getSyoumetsuStartYm(ByVal p_strCertificationId As String) As Date
        ' Reads START_YM of this certificate's "06" application with the highest SERIAL_NUMBER
        ' from the database file. It returns the first day of that month via
        ' clsCommon.funcStMonthFirst. With no such application the result table is empty and
        ' Rows(0) throws.
        Dim Res As Date = Nothing
        Dim dtMaebunpu As DataTable

        ' Using disposes the database object, and Finally closes it whether or not the query
        ' succeeds.
        Using clsDB As New clsDBCommon
            Try
                dtMaebunpu = New DataTable

                clsDB.Open(g_strSchoolFile)
                clsDB.Fill(CreateSQL_SelectShinseiInfo_GetSyoumetsuStartYm(p_strCertificationId), dtMaebunpu)

                Res = clsCommon.funcStMonthFirst(CType(dtMaebunpu.Rows(0)("START_YM"), Date))

            Catch ex As Exception
                Throw ex
            Finally
                clsDB.Close()
            End Try
        End Using

        Return Res

    End Function

    ''' <summary>
    ''' 消滅開始前申請の回数を取得
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書ID</param>
    Private Function getBeforeSyoumetsuCount(ByVal p_strCertificationId As String) As Integer
        ' Counts this certificate's applications whose SERIAL_NUMBER is below that of its latest
        ' "06" application. Example: serial numbers 1 to 5 with "06" at 2 and 4 give 3. Without
        ' any "06" row the subquery yields NULL, no row compares below it, and the count is 0.
        Dim Res As Integer

        Dim dtMaebunpu As DataTable

        Using clsDB As New clsDBCommon
            Try
                dtMaebunpu = New DataTable

                clsDB.Open(g_strSchoolFile)
                clsDB.Fill(CreateSQL_SelectShinseiInfo_GetBeforeSyoumetsuCount(p_strCertificationId), dtMaebunpu)

                Res = CType(dtMaebunpu.Rows(0)("COUNT"), Integer)

            Catch ex As Exception
                Throw ex
            Finally
                clsDB.Close()
            End Try
        End Using

        Return Res

    End Function

#End Region

#Region "再計算を行う（変更時）"

    ''' <summary>
    ''' データセット更新（事前確認中）
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">行インデックス</param>
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)
        '---------------------------------------------------------------------------
        '   変数定義
        '---------------------------------------------------------------------------
        '----- シート項目変数 -----
        Dim strCertificationId As String = ""               ' 証明書ID
        Dim strNewApplyKbn As String = ""                   ' 変更区分(新)
        Dim intSkKikan As Integer = 0                       ' T_JKSDAITYO_BASE.ZANKIKAN(支給期間)
        Dim dtmJukyuTeisiStart As DateTime                  ' 支給停止開始年月
        Dim dtmJukyuTeisiEnd As DateTime                    ' 支給停止終了年月
        Dim dtmJukyuendFst As DateTime                      ' 在学終了年月(変動する前)
        Dim dtmChgbefor As DateTime                         ' 変更届発生直前の日付
        Dim dtmChgafter As DateTime                         ' 変更届発生直後の日付
        Dim decFeesDefault As Decimal = Nothing             ' T_JKSDAITYO_BASE.授業料（変更前）
        Dim decReduceDefault As Decimal = Nothing           ' T_JKSDAITYO_BASE.減免額（変更前）
        Dim decFeesNew As Decimal = Nothing                 ' T_JKSDAITYO_BASE.授業料（変更後）
        Dim decReduceNew As Decimal = Nothing               ' T_JKSDAITYO_BASE.減免額（変更後）
        Dim decGendominAmount As Decimal                    ' 限度額

        '-----------------------------------------------------------------------------------------
        '   月別請求状態、増加支給、支給停止情報 
        '-----------------------------------------------------------------------------------------
        Dim KeiHasStateTable As Hashtable                   ' 月別請求状態
        Dim CoAddTable As Hashtable                         ' 月別増加支給
        Dim CoStopTable As Hashtable                        ' 月別支給停止
        Dim KeiAllStateTable As Hashtable                   ' 月別請求状態 旧Ver参照用
        Dim CoStopAllTable As Hashtable                     ' 月別支給停止 旧Ver参照用
        Dim dtJyugyou As DataTable                          ' 授業料情報テーブル

        '-----------------------------------------------------------------------------------------
        '   データセット他用
        '-----------------------------------------------------------------------------------------
        Dim rowsShinsei() As DataRow                        ' 現在値 申請時シート
        Dim rowsKousin() As DataRow                         ' 前回値 変更内容
        Dim rwStState As DataRow                            ' 支給状態管理データ設定用
        Dim rwJKSDaityoDetail As DataRow                    ' 受給台帳(月別増減項目)データ設定用
        Dim rwJKSDaityoTeisi As DataRow                     ' 受給台帳(月別支給停止項目)データ設定用
        Dim intRowCount As Integer                          ' 件数カウント用
        Dim decRowId As String                              ' 年別ＩＤ

        '--------------------------------------------------------------------
        '   支給金額の再計算
        '--------------------------------------------------------------------
        Dim decPLAN_BASE_AMOUNT As Decimal
        Dim decPLAN_ADD_AMOUNT As Decimal
        Dim decPLAN_PAY_AMOUNT As Decimal

        ' Recomputes the certificate's payment data after a change. It reads the current ledger
        ' row from g_dstData and the pre-edit row from g_dstCopy, then works out the change date
        ' and the stop and end months. clsCalcCommon builds and adjusts per-year state, add and
        ' stop tables from the database file and computes the monthly detail table and plan
        ' amounts. Last, this certificate's rows in T_JKSDAITYO_STATE, T_JKSDAITYO_DETAIL and
        ' T_JKSDAITYO_TEISHI are replaced with the results.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CalcData：開始", Nothing)

            '行の再取得
            ' （変更届の追加属性により、データが消されることがあるため）
            Dim rowsShinseiYear As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)

            '-------------------------------------------------------------------
            '   データセットを変数に設定
            '-------------------------------------------------------------------
            ' 証明書ID
            strCertificationId = rowsShinseiYear("CERTIFICATION_ID").ToString
            ' 証明書IDに紐づく変更内容を取得(現在値)
            rowsShinsei = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' 証明書IDに紐づく変更内容を取得(前回値)
            rowsKousin = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' ID
            decRowId = rowsShinsei(0)("ROW_ID").ToString
            ' 変更区分
            strNewApplyKbn = CStr(rowsShinseiYear("APPLY_KUBUN"))
            ' シート日付
            dtmChgbefor = CDate(rowsShinsei(0)("START_DT"))
            ' 支給期間
            intSkKikan = CInt(rowsShinsei(0)("ZANKIKAN"))
            ' End of payment before the change, from g_dstCopy's DATE2 with the current START_DT
            ' and ZANKIKAN. Kind "06" passes it to the state update as its end month.
            dtmJukyuendFst = clsCalcCommon.funcGetJukyuEndDate(rowsKousin(0)("DATE2").ToString, dtmChgbefor, intSkKikan)

            ' 限度額見直しの場合
            Dim boolNonDisp As Boolean = False
            ' For "07" this flag is passed as True to funcCreateShinseiInfo_JugyoryoAndGenmengaku.
            If strNewApplyKbn = "07" Then
                boolNonDisp = True
            End If

            '   変更届発生日を取得
            If strNewApplyKbn = "05" Then
                '変更の場合始期
                dtmChgafter = dtmChgbefor
            Else
                ' The change date is START_DT for "05", whose START_YM UpdateDataRow has just
                ' cleared, and the START_YM written for the kind otherwise. The stop start is that
                ' date plus _intTeishiExtendMonth − 1 months, then passed through
                ' funcGetNendFinalDate. Example: a setting of 3 and a change date of 2024/05/01
                ' give 2024/07/01 before that adjustment.
                dtmChgafter = CDate(rowsShinseiYear("START_YM"))
            End If

            '   支給停止年月の設定
            dtmJukyuTeisiStart = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dtmChgafter) ' 支給金額算出時に使用
            '次年度対応
            dtmJukyuTeisiStart = clsCalcCommon.funcGetNendFinalDate(dtmJukyuTeisiStart)

            '   金額データの取得
            ' 前回値 T_JKSDAITYO_BASE 変更内容
            decFeesNew = CDec(rowsKousin(0)("FEES"))            ' 授業料
            ' The amounts named New come from g_dstCopy (pre-edit), and those named Default from
            ' g_dstData (just written). Both pairs go together to
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku.
            decReduceNew = CDec(rowsKousin(0)("REDUCE_AMOUNT")) ' 月額減免額
            ' 現在値 T_JKSDAITYO_BASE 申請時シート
            decFeesDefault = CDec(rowsShinsei(0)("FEES"))
            decReduceDefault = CDec(rowsShinsei(0)("REDUCE_AMOUNT"))

            '   限度額取得
            decGendominAmount = CDec(g_strGendogaku)

            '-------------------------------------------------------------------------
            '   月別請求状態、支給停止、増加支給データの取得
            '-------------------------------------------------------------------------
            ' 修正用請求状態
            KeiHasStateTable = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationId)
            ' 修正用月別増加支給
            CoAddTable = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationId)
            ' 修正用月別支給停止
            CoStopTable = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationId)

            '-------------------------------------------------------------------------
            '   支給停止終了年月を求める
            '-------------------------------------------------------------------------
            dtmJukyuTeisiEnd = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtmChgbefor, dtmJukyuendFst, dtmChgafter, _
                                                                          CStr(intSkKikan), strNewApplyKbn, CoStopTable)

            '   再計算済みの年終了年月を求める
            If strNewApplyKbn = "03" OrElse strNewApplyKbn = "05" Then
                ' 支給停止と変更、在学終了年月をEndDateで上書きする
                rowsShinsei(0)("DATE2") = dtmJukyuTeisiEnd
            End If

            '-------------------------------------------------------------------------
            '   修正用支給停止情報を変更する
            '-------------------------------------------------------------------------
            If strNewApplyKbn = "02" Then
                ' 支給開始の場合
                Call clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmChgbefor, dtmJukyuTeisiStart, dtmChgafter, strNewApplyKbn, CoStopTable)
            ElseIf strNewApplyKbn = "03" Then
                ' 支給停止の場合
                Call clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmChgbefor, dtmJukyuTeisiEnd, dtmChgafter, strNewApplyKbn, CoStopTable)
            End If

            '-------------------------------------------------------------------------
            '   支給状態の更新
            '-------------------------------------------------------------------------
            If strNewApplyKbn = "02" Then
                ' Before this point, the stop end month comes from funcGetJukyuEndDateForHenkou
                ' and is stored in DATE2 for "03" and "05", and the stop table is adjusted for
                ' "02" and "03". The state update then uses the stop start month for "02", the
                ' pre-change end for "06", and the stop end month for every other kind.
                Call clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmChgbefor, dtmJukyuTeisiStart, dtmChgafter, strNewApplyKbn, KeiHasStateTable, CoAddTable, CoStopTable)
            ElseIf strNewApplyKbn = "06" Then
                Call clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmChgbefor, dtmJukyuendFst, dtmChgafter, strNewApplyKbn, KeiHasStateTable, CoAddTable, CoStopTable)
            Else
                Call clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmChgbefor, dtmJukyuTeisiEnd, dtmChgafter, strNewApplyKbn, KeiHasStateTable, CoAddTable, CoStopTable)
            End If

            '-------------------------------------------------------------------------
            '   支給額の計算
            '-------------------------------------------------------------------------
            '   金額情報の生成
            CoStopAllTable = New Hashtable
            ' Both tables start empty and are filled by
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku. funcCalcJKSDaityoDetailForHenkou then
            ' combines them with g_dstCopy's detail rows and the limit amount into the monthly
            ' table dtJyugyou.
            KeiAllStateTable = New Hashtable

            ' 金額マスタ生成 → 金額変更の追加
            Call clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku( _
                                        g_strSchoolFile, strCertificationId, dtmChgbefor, dtmJukyuTeisiEnd, dtmChgafter, _
                                        decFeesNew, decReduceNew, decFeesDefault, decReduceDefault, boolNonDisp, _
                                        CoStopAllTable, KeiAllStateTable)
            '   月別金額の計算
            dtJyugyou = clsCalcCommon.funcCalcJKSDaityoDetailForHenkou( _
                                g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), dtmChgafter, dtmJukyuTeisiEnd, CoStopAllTable, KeiAllStateTable, _
                                decGendominAmount, KeiHasStateTable, CoStopTable, CoAddTable, strCertificationId)

            '-------------------------------------------------------------------------
            '   支給総額計算
            '-------------------------------------------------------------------------

            '   予定基本額を設定
            decPLAN_BASE_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtmChgafter, dtJyugyou, 3)
            ' funcGetSikyuGetsugaku reads from dtJyugyou for the change month. It is called with
            ' 3, 4 and 5 for the base, add and total plan amounts respectively.
            rowsShinsei(0)("PLAN_BASE_AMOUNT") = decPLAN_BASE_AMOUNT

            '   予定加算額を設定
            decPLAN_ADD_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtmChgafter, dtJyugyou, 4)
            rowsShinsei(0)("PLAN_ADD_AMOUNT") = decPLAN_ADD_AMOUNT

            '   予定額を設定
            decPLAN_PAY_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtmChgafter, dtJyugyou, 5)
            rowsShinsei(0)("PLAN_PAY_AMOUNT") = decPLAN_PAY_AMOUNT

            '-------------------------------------------------------------------------
            '   データセットの支給状態管理、受給台帳(月別増減項目)、受給台帳(支給停止項目)
            '   を削除し追加する
            '-------------------------------------------------------------------------
            '   支給状態管理(支給状態管理)の設定
            For Each rwStState In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                ' Select returns an array, so deleting inside the loop does not disturb the
                ' iteration. The deletions become final at the AcceptChanges at the end.
                rwStState.Delete()                                          ' 削除
            Next

            '   受給台帳(月別増減項目)の設定
            For Each rwJKSDaityoDetail In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                rwJKSDaityoDetail.Delete()                                  ' 削除
            Next

            '   受給台帳(支給停止項目)の設定(削除)
            For Each rwJKSDaityoTeisi In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                rwJKSDaityoTeisi.Delete()                                   ' 削除
            Next


            '   支給状態管理(支給状態管理)の設定(追加)
            For intRowCount = 0 To KeiHasStateTable.Keys.Count - 1
                ' One T_JKSDAITYO_STATE row per year key, with JUKYU_STATE_1 to JUKYU_STATE_12
                ' taken from that year's entries 1 to 12.
                Dim intYear As Integer = CInt(KeiHasStateTable.Keys(intRowCount))
                Dim rowSateTable As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow
                rowSateTable.Item("TARGET_YEAR") = intYear

                For intmonth As Integer = 1 To 12
                    rowSateTable.Item("JUKYU_STATE_" & intmonth.ToString) = KeiHasStateTable.Item(intYear)(intmonth)     ' 月別
                Next

                '実行用データ設定
                rowSateTable.Item("ROW_ID") = decRowId
                rowSateTable.Item("CERTIFICATION_ID") = strCertificationId

                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(rowSateTable)    ' 追加
            Next

            '   受給台帳(月別増減項目)の設定
            For intRowCount = 0 To dtJyugyou.Rows.Count - 1
                ' Each dtJyugyou row gets ROW_ID and CERTIFICATION_ID before ImportRow copies it
                ' into the detail table.
                dtJyugyou.Rows(intRowCount).Item("ROW_ID") = decRowId
                dtJyugyou.Rows(intRowCount).Item("CERTIFICATION_ID") = strCertificationId

                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtJyugyou.Rows(intRowCount))
            Next

            '   受給台帳(支給停止項目)の設定(追加)
            For intRowCount = 0 To CoStopTable.Keys.Count - 1
                ' The stop table uses the same layout: one row per year, with TEISHI_FLG_1 to
                ' TEISHI_FLG_12.
                Dim intYear As Integer = CInt(CoStopTable.Keys(intRowCount))
                Dim rowJKSDaityoTeisi As DataRow = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow
                rowJKSDaityoTeisi.Item("TARGET_YEAR") = intYear

                For intmonth As Integer = 1 To 12
                    rowJKSDaityoTeisi.Item("TEISHI_FLG_" & intmonth.ToString) = CoStopTable.Item(intYear)(intmonth)    ' 月別
                Next

                rowJKSDaityoTeisi.Item("ROW_ID") = decRowId
                rowJKSDaityoTeisi.Item("CERTIFICATION_ID") = strCertificationId

                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(rowJKSDaityoTeisi)    ' 追加
            Next

            ' Commits the deletions and additions together. AcceptChanges runs on the whole
            ' DataSet, so other pending changes are committed as well.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCMD010002][" & FRM_NAME & "]CalcData：終了", Nothing)
        End Try
    End Sub


#End Region

#Region "SQL生成"

    ''' <summary>
    ''' SQL生成【任意の証明書IDの消滅直前申請の年月を取得】
    ''' </summary>
    Private Function CreateSQL_SelectShinseiInfo_GetSyoumetsuStartYm(ByVal p_strCertificationId As String) As String

        Dim sql As StringBuilder = Nothing
        ' Single quotes in the ID are doubled so it stays one SQL string literal; example: A'1
        ' becomes A''1.
        Dim strId As String = Replace(p_strCertificationId, "'", "''")

        Try
            ' 文字列の初期化
            sql = New StringBuilder()

            '検索１
            sql.AppendLine(" SELECT  START_YM")
            sql.AppendLine(" FROM    T_SHINSEIINFO")
            sql.AppendLine(" WHERE   CERTIFICATION_ID = '" & strId & "'")
            ' The subquery picks the highest SERIAL_NUMBER among this certificate's "06"
            ' applications, so only that application's START_YM is returned.
            sql.AppendLine(" AND     SERIAL_NUMBER = ")
            sql.AppendLine(" (")
            sql.AppendLine("     SELECT  max( SERIAL_NUMBER )")
            sql.AppendLine("     FROM    T_SHINSEIINFO")
            sql.AppendLine("     WHERE   CERTIFICATION_ID = '" & strId & "'")
            sql.AppendLine("     AND     APPLY_KUBUN = '06'")
            sql.AppendLine(" )")
            Return sql.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' SQL生成【前の消滅開始申請の数を取得】
    ''' </summary>
    Private Function CreateSQL_SelectShinseiInfo_GetBeforeSyoumetsuCount(ByVal p_strCertificationId As String) As String

        Dim sql As StringBuilder = Nothing
        Dim strId As String = Replace(p_strCertificationId, "'", "''")

        Try
            ' 文字列の初期化
            sql = New StringBuilder()

            '検索１
            sql.AppendLine(" SELECT  COUNT(*) AS COUNT")
            sql.AppendLine(" FROM    T_SHINSEIINFO")
            sql.AppendLine(" WHERE   CERTIFICATION_ID = '" & strId & "'")
            ' Counts rows strictly below that serial number, so the latest "06" application itself
            ' is not counted.
            sql.AppendLine(" AND     SERIAL_NUMBER < ")
            sql.AppendLine(" (")
            sql.AppendLine("     SELECT  max( SERIAL_NUMBER )")
            sql.AppendLine("     FROM    T_SHINSEIINFO")
            sql.AppendLine("     WHERE   CERTIFICATION_ID = '" & strId & "'")
            sql.AppendLine("     AND     APPLY_KUBUN = '06'")
            sql.AppendLine(" )")

            Return sql.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#End Region

End Class
