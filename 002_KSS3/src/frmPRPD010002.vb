' Edits one row of the caller's application data at a time. The row is shown in six single-row
' grids and a checkbox, and the edits are written back when the user confirms. The constructor and
' both navigation buttons run the same sequence: subInit sets up columns, combo lists and
' read-only state; setDataGridView fills the grids from T_SHINSEIINFO, T_JKSDAITYO_BASE and
' T_JKSDAITYO_SYUNYU; setCellValidated(True) then applies the lock rules without recalculating.
' While g_initFlg is True the value-changed handlers return at once, so filling the grids never
' starts a recalculation. User edits flow through the CellValueChanged handlers into
' setCellValidated and g_certificate_status, and on confirmation chkDgvAllVal gates updateDataRow,
' which stores the values, runs the shared calculation and derives DGV_STATUS through setStatus.
#Region ".NET Base Class Namespace Imports"
Option Explicit On 

Imports System.Text
Imports System.Collections
#End Region

#Region "Developer Written Namespace Imports"
Imports KSS3.clsCommon
Imports KSS3.clsLogCommon
Imports KSS3.clsDefine
Imports KSS3.clsDBCommon
Imports KSS3.clsCalcCommon
Imports KSS3.clsMsgCommon
#End Region

''' <summary>
''' 収入状況審査(詳細情報)
''' </summary>
''' <remarks>
''' </remarks>
Public Class frmPRPD010002

#Region "定数定義"

    ' 画面ＩＤ
    Private Const FRM_ID As String = "frmPRPD010002"

    ' 画面名称
    Private Const FRM_NAME As String = "収入状況審査(詳細情報)"

    ' 課程
    Private Const C_CATEGORY_COURSE As String = "課程"

    ' 所得確認
    Private Const C_CATEGORY_INCOME As String = "所得確認"

    ' 認定可否
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"

    '単位制フラグ
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

    'ステータス
    Private Const C_CATEGORY_STATUS As String = "ステータス"

    '申請しない人（希望しない人）
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ' 新規生活保護開始年月選択
    Private Const C_COMBOBOX_NOSELECT As String = "選択してください"

#End Region

#Region "変数定義"

    ' 申請データ格納変数
    Private g_dstData As New DataSet

    ' 申請データコピー用格納変数
    Private g_dstCopy As DataSet

    ' 明細行インデックス(現在画面に表示している行インデックス)
    Private g_intShinseiIndex As Integer

    ' 減免マスターデータ格納変数
    Private g_drGendoMaster() As DataRow

    ' 支給パラメータマスター用DBファイル名
    Private g_strSchoolFile As String = clsDefine._strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

    ' 初期設定中フラグ
    Private g_initFlg As Boolean = True

    ' setCellValidated 実行中（セル値の設定による再実行をしない）
    Private g_blnCellValidating As Boolean = False

    ' 証明書ステータス
    Private g_certificate_status As String = String.Empty

#End Region

#Region "フォームロード"

    ''' <summary>
    ''' Keeps references to the caller's data set and copy, so every write made later by
    ''' updateDataRow lands in the caller's own DataSet objects. iRowIndex picks the T_SHINSEIINFO
    ''' row shown first. setDataGridView must follow subInit, and setCellValidated must follow both,
    ''' because the lock rules read cell values that exist only after the grids are filled.
    ''' </summary>
    Public Sub New(ByRef dstUser As DataSet, ByVal dstCopy As DataSet, ByVal iRowIndex As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]New：開始", Nothing)

            ' デザイナーのプロシージャーコール
            InitializeComponent()

            ' 変数へ設定
            g_dstData = dstUser

            ' データコピー保持
            g_dstCopy = dstCopy

            ' インデックスコピー保持
            g_intShinseiIndex = iRowIndex

            ' 減免マスターデータを変数へ設定
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            ' 初期設定中フラグをセット
            g_initFlg = True

            ' 確定ステータスを空にする
            g_certificate_status = String.Empty

            ' 初期設定中
            subInit()

            ' データグリッドビュー設定
            setDataGridView()

            ' バリデートイベント(true:発生しない false:発生する)
            ' 初期設定後は、フォーカスを離した時に、イベントを発生させる
            setCellValidated(True)

        Catch ex As Exception
            ' A setup failure is handed to subException instead of leaving the constructor as an
            ' exception; the Finally block still clears g_initFlg, so the handlers respond to user
            ' edits afterwards.
            clsCommon.subException(Me, ex)
        Finally
            ' 初期設定中フラグを解除
            g_initFlg = False

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]New：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "イベント(フォーム)"

#Region "反映して次へボタンクリック"

    ''' <summary>
    ''' Validates and saves the shown row, then loads the next row of T_SHINSEIINFO. A failed check
    ''' leaves the row unsaved and the index unchanged. Each Exit Sub still runs the Finally block,
    ''' so on every path the progress display is restored and g_initFlg cleared.
    ''' </summary>
    Private Sub btnDecideBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecideBack.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideBack_Click：開始", Nothing)

            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 1)

            ' 常にDataGridView上の未確定の情報(カーソルがあるもの)を確定した後処理する
            ' チェック処理（DataGridView上のすべてのControl）
            If chkDgvAllVal() = False Then
                ' chkDgvAllVal has already shown its own warning, so the handler leaves without a
                ' further message.
                Exit Sub
            End If

            ' 全てのコントロールにVbTabが無いかチェックする
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                ' A tab character in any text control also stops the save, before anything is
                ' written to the data set.
                Exit Sub
            End If

            ' 変更内容を反映
            updateDataRow()

            ' 初期設定中フラグをセット
            g_initFlg = True

            ' 確定ステータスを空にする
            g_certificate_status = String.Empty

            ' 一覧に表示されている次の行を表示する
            g_intShinseiIndex = g_intShinseiIndex + 1

            ' 一覧の最大の数を超えていた場合、呼び戻す
            If g_intShinseiIndex > g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1 Then
                ' On the last row the edits have already been saved by updateDataRow, but the
                ' display is kept: with 5 rows and the index at 4, the index becomes 5, fails the
                ' bound test and is set back to 4.
                g_intShinseiIndex = g_intShinseiIndex - 1
                Exit Sub
            End If

            ' 初期設定
            subInit()

            ' データグリッドビュー設定
            setDataGridView()

            ' バリデートイベント(true:発生しない false:発生する)
            ' 初期設定後は、フォーカスを離した時に、イベントを発生させる
            setCellValidated(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' 初期設定中フラグを解除
            g_initFlg = False

            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideBack_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "反映して戻るボタンクリック"

    ''' <summary>
    ''' Mirror of the next-row button that steps backwards; the same checks, save and reload
    ''' sequence apply, and the Finally block restores progress and g_initFlg in the same way.
    ''' </summary>
    Private Sub btnDecideFront_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecideFront.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideFront_Click：開始", Nothing)

            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 1)

            ' 常にDataGridView上の未確定の情報(カーソルがあるもの)を確定した後処理する
            ' チェック処理（DataGridView上のすべてのControl）
            If chkDgvAllVal() = False Then
                Exit Sub
            End If

            ' 全てのコントロールにVbTabが無いかチェックする
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            ' 変更内容を反映
            updateDataRow()

            ' 初期設定中フラグをセット
            g_initFlg = True

            ' 確定ステータスを空にする
            g_certificate_status = String.Empty

            ' 一覧に表示されている前の行を表示する
            g_intShinseiIndex = g_intShinseiIndex - 1

            ' 一覧の最初の数を下回っていた場合、呼び戻す
            If g_intShinseiIndex < 0 Then
                ' On the first row the edits are saved but the display stays: index 0 becomes -1
                ' and is reset to 0 before leaving.
                g_intShinseiIndex = 0
                Exit Sub
            End If

            ' 初期設定
            subInit()

            ' データグリッドビュー設定
            setDataGridView()

            ' バリデートイベント(true:発生しない false:発生する)
            ' 初期設定後は、フォーカスを離した時に、イベントを発生させる
            setCellValidated(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' 初期設定中フラグを解除
            g_initFlg = False

            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideFront_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "反映ボタンクリック"

    ''' <summary>
    ''' Validates and saves the shown row, then closes the form. Unlike the navigation buttons it
    ''' neither touches g_initFlg nor reloads the grids, since nothing is displayed afterwards.
    ''' </summary>
    Private Sub btnDecideEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecideEnd.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideEnd_Click：開始", Nothing)

            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 1)

            ' 常にDataGridView上の未確定の情報(カーソルがあるもの)を確定した後処理する
            ' チェック処理（DataGridView上のすべてのControl）
            If chkDgvAllVal() = False Then
                Exit Sub
            End If

            ' 全てのコントロールにVbTabが無いかチェックする
            If clsCommon.ContainsVbTabInTextControl(Me, True) Then
                Exit Sub
            End If

            ' 変更内容を反映
            updateDataRow()

            clsCommon.subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            ' Close runs only after updateDataRow succeeded; the Finally block calls
            ' subScreenProgress(Me, 2) once more after it, on this path as on the failure paths.
            Me.Close()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '進捗状況を表示
            clsCommon.subScreenProgress(Me, 2)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnDecideEnd_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "閉じるボタンクリック"

    ''' <summary>
    ''' Closes without saving, and only when the user answers OK. Button2 of an OK/Cancel box is
    ''' Cancel, so pressing Enter on the dialog keeps the form open.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnClose_Click：開始", Nothing)

            '閉じてよいかの確認
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                                                MessageBoxIcon.Question, _
                                                MessageBoxButtons.OKCancel, _
                                                MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '閉じる
                Me.Close()

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]btnClose_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "DataError(初期表示データ取得失敗時)"

    ''' <summary>
    ''' データグリッドビューでデータエラーが発生した場合に発生します。
    ''' </summary>
    ''' <param name="sender">イベントが発生させたオブジェクト</param>
    ''' <param name="e">イベントデータ</param>
    ''' <remarks>発生させた型が誤っている場合、データがダイアログに表示されます。</remarks>
    Private Sub dgvEdit_DataError(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
        Handles dgvEdit5.DataError, _
                dgvEdit3.DataError, _
                dgvEdit4.DataError

        ' Hint text inserted into MSG_002; it stays empty for columns whose type is neither
        ' Integer nor Date.
        Dim MSG_ID_001 As String

        Try

            ' One handler serves three grids, so the failing grid is taken from sender.
            Dim dGridView As DataGridView = CType(sender, DataGridView)
            'エラーが発生している列のValueTypeを取得し、メッセージを決定する
            Dim dtErrorType As Type = dGridView.Columns(e.ColumnIndex).ValueType

            MSG_ID_001 = ""

            ' Only errors carrying an exception produce the warning; others pass without any
            ' action.
            If Not e.Exception Is Nothing Then
                ' Matches on the column's ValueType. The DateTime columns typed in subInit match
                ' GetType(Date), because Date and DateTime are the same type in Visual Basic.
                Select Case dtErrorType

                    Case GetType(Integer)
                        MSG_ID_001 = "整数値で入力してください。"

                    Case GetType(Date)
                        MSG_ID_001 = "日付形式で入力してください。"

                End Select

                '警告メッセージを出して、元に戻す
                clsMsgCommon.funcShowMsgWarning( _
                    clsMsgCommon.GetMessage(FRM_ID, "MSG_002", MSG_ID_001, "", "") _
                    , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ' CancelEdit puts back the cell's previous value, and e.Cancel stops the failed
                ' operation from completing.
                dGridView.CancelEdit()
                e.Cancel = True

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

#End Region

#Region "保護者１と２の市町村民税所得割額 変更時"

    ''' <summary>
    ''' グリッド値変更後処理
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub dgvEdit3_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit3.CellValueChanged

        ' Recomputes g_certificate_status whenever a cell of the approval grid changes. It uses
        ' three inputs: the CERTIFICATE_STATUS held in the copy data set, the code behind the
        ' dgvEdit5 category name, and the code behind the dgvEdit3 approval name. Because the copy
        ' is read each time, the result always derives from the status as loaded, never from a
        ' value an earlier save wrote back.
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            ' 初期設定中フラグで判定
            If g_initFlg = True Then
                ' Returns while a row is being loaded; setDataGridView also detaches this handler
                ' during filling, so both guards cover the initial display.
                Exit Sub
            End If

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' Element 0 requires the copy to hold a row with this CERTIFICATION_ID; with none, the
            ' index throws and subException reports it. The result stays in g_certificate_status
            ' until updateDataRow writes it.
            g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                    clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                    clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit3.Rows(0).Cells(0).Value))

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try

    End Sub

#End Region

#Region "収入状況審査(基本情報:1)　変更時の確認"

    ''' <summary>
    ''' Rejects a typed amount in columns 2, 3, 5 or 6 unless it is blank or a number from 0 to
    ''' 9999999: '' and '2500' pass, while 'abc' and '10000000' show the integer warning and revert.
    ''' The test runs only while the column has no display format. dgvEdit4_CellBeginEdit clears the
    ''' format for editing, so an already formatted C0 currency text is not tested.
    ''' </summary>
    Private Sub dgvEdit4_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvEdit4.CellValidating
        ' 行のインデックスが0以上（タイトル行ではない）
        If e.RowIndex > -1 Then
            ' 保護者1と2の市町村民税所得割額 時
            If e.ColumnIndex = 2 Or e.ColumnIndex = 3 Or e.ColumnIndex = 5 Or e.ColumnIndex = 6 Then
                ' フォーマット無 時のみ
                If dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "" Then
                    Dim GridView As DataGridView = CType(sender, DataGridView)
                    ' The inner condition reads "blank, or set and in range"; the Not turns it
                    ' into the rejection case.
                    If Not (clsCommon.CheckSetValue(e.FormattedValue) = False Or (clsCommon.CheckSetValue(e.FormattedValue) AndAlso clsCommon.CheckNumRange(CType(e.FormattedValue, String), 0, 9999999))) Then
                        clsMsgCommon.funcShowMsgWarning( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "整数値で入力してください。", "", "") _
                            , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' CancelEdit restores the prior value, and e.Cancel keeps focus in the
                        ' cell.
                        GridView.CancelEdit()
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "収入状況審査(基本情報:1)　変更時"

    ''' <summary>
    ''' グリッド値変更後処理
    ''' </summary>
    ''' <remarks>
    ''' 「保護者1の所得確認（2列目）」「保護者2の所得確認（4列目）」
    ''' 「保護者1の所得確認別表2）（3列目）」「保護者2の所得確認別表2）（5列目）」
    ''' </remarks>
    Private Sub dgvEdit4_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit4.CellValueChanged

        ' Reacts to committed edits in the income grid. An amount edit reruns setCellValidated
        ' only when the new value is blank or within 0 to 9999999, so an out-of-range amount
        ' leaves locks and totals as they were. For CURRENT_APPLY_KUBUN '01' it then forces the
        ' approval to '不可' when either guardian's confirmation reads '未提出（書類不備）', and in every
        ' case it refreshes g_certificate_status.
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            ' 初期設定中フラグで判定
            If g_initFlg = True Then
                Exit Sub
            End If

            ' 行のインデックスが0以上（タイトル行ではない）
            If e.RowIndex > -1 Then
                ' 別表2 時
                If e.ColumnIndex = 2 Or e.ColumnIndex = 3 Or e.ColumnIndex = 5 Or e.ColumnIndex = 6 Then
                    ' Applies the same acceptance rule as the validating handler, this time to the
                    ' committed value; setCellValidated(False) recalculates the category and the
                    ' total.
                    If clsCommon.CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = False Or (clsCommon.CheckSetValue(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) AndAlso clsCommon.CheckNumRange(CType(dgvEdit4.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, String), 0, 9999999)) Then
                        setCellValidated(False)
                    End If
                Else
                    ' Columns 0, 1 and 4 reach this branch. A new confirmation choice changes
                    ' which amount columns are open, so the lock rules and recalculation always
                    ' run for them.
                    setCellValidated(False)
                End If
            End If

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' Only '01' rows get a row in the approval grid (see setDataGridView), so the
            ' automatic '不可' rule and the approval code are limited to them.
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                If chkShinseiShinaiHito.Checked = False Then
                    If dgvEdit4(1, 0).Value <> "" Then
                        If dgvEdit4(1, 0).Value = "未提出（書類不備）" Then
                            ' Writing this cell raises dgvEdit3_CellValueChanged, which recomputes
                            ' g_certificate_status on its own; the recomputation further down
                            ' gives the final value.
                            dgvEdit3(0, 0).Value = "不可"
                            ' The standard reason is filled only when the reason cell is empty, so
                            ' a reason the user typed is kept.
                            If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = False Then
                                dgvEdit3(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi
                            End If
                        End If
                    End If
                    ' Guardian 2 is tested independently of guardian 1; either one alone is enough
                    ' to force '不可'.
                    If dgvEdit4(4, 0).Value <> "" Then
                        If dgvEdit4(4, 0).Value = "未提出（書類不備）" Then
                            dgvEdit3(0, 0).Value = "不可"
                            If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = False Then
                                dgvEdit3(1, 0).Value = clsDefine._strFuninteiRiyuSyoruiFubi
                            End If
                        End If
                    End If
                End If

                ' Computed after the forced '不可', so the approval code passed in is the updated
                ' one.
                g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                        clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                        clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit3.Rows(0).Cells(0).Value))

                ' 再判定時、認定可否グリッド値再表示
                dgvEdit3.EndEdit()
            Else
                ' Outside '01' there is no approval row to read, so the fixed approval code '2' is
                ' passed in place of a cell value.
                g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                        clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                        "2")
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try

    End Sub

#End Region

#Region "収入状況審査(基本情報:2) 変更時"

    ''' <summary>
    ''' グリッド値変更後処理
    ''' </summary>
    ''' <remarks>
    ''' 「所得制限・加算の区分（2列目）」
    ''' </remarks>
    Private Sub dgvEdit5_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit5.CellValueChanged

        ' Runs when the category (column 1) or the total changes. For '01' rows, a category of
        ' '所得制限' or the '選択してください' placeholder forces '不可'; a blank category value skips the rule.
        ' setCellValidated writes '' here while the not-applying box is checked, and that value
        ' passes through without touching the approval.
        Try
            If e.RowIndex < 0 Then
                Exit Sub
            End If

            ' 初期設定中フラグで判定
            If g_initFlg = True Then
                Exit Sub
            End If

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                If dgvEdit5(1, 0).Value <> "" Then
                    If dgvEdit5(1, 0).Value = "所得制限" OrElse dgvEdit5(1, 0).Value = C_COMBOBOX_NOSELECT Then
                        dgvEdit3(0, 0).Value = "不可"
                        If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = False Then
                            ' Only '所得制限' supplies a standard reason, and only into an empty cell.
                            ' The placeholder leaves the reason blank, and chkDgvAllVal then
                            ' refuses to save '不可' without a reason (MSG_007).
                            If dgvEdit5(1, 0).Value = "所得制限" Then
                                dgvEdit3(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                            End If
                        End If
                    End If
                End If

                g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                        clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                        clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit3.Rows(0).Cells(0).Value))

                '再判定時、認定可否グリッド値再表示
                dgvEdit3.EndEdit()
            Else
                ' Rows other than '01' again pass the fixed approval code '2', because they have
                ' no approval cell.
                g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                        clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                        "2")
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try

    End Sub

#End Region

#Region "収入状況審査(基本情報:1)　編集前"

    ''' <summary>
    ''' Removes the C0 currency format from an amount column when its cell enters edit mode, so the
    ''' editor shows the plain number. The empty format is also the signal dgvEdit4_CellValidating
    ''' uses to decide whether to test the input.
    ''' </summary>
    Private Sub dgvEdit4_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvEdit4.CellBeginEdit
        Try
            ' 保護者1と2の市町村民税所得割額 時
            If e.ColumnIndex = 2 Or e.ColumnIndex = 3 Or e.ColumnIndex = 5 Or e.ColumnIndex = 6 Then
                ' フォーマット無しに書き換え
                dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = ""
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

#End Region

#Region "収入状況審査(基本情報:1)　編集後"

    ''' <summary>
    ''' Restores the C0 format after editing, but only for blank or in-range values. An invalid
    ''' value leaves the column unformatted, so validation stays active for it. Row 0 is read
    ''' directly because the grid holds a single data row.
    ''' </summary>
    Private Sub dgvEdit4_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit4.CellEndEdit
        Try
            ' 保護者1と2の市町村民税所得割額 時
            If e.ColumnIndex = 2 Or e.ColumnIndex = 3 Or e.ColumnIndex = 5 Or e.ColumnIndex = 6 Then
                ' 整数判定
                If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) = False Or (clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value) AndAlso clsCommon.CheckNumRange(CType(dgvEdit4.Rows(0).Cells(e.ColumnIndex).Value, String), 0, 9999999)) Then
                    ' 未入力または範囲内の整数は、フォーマットをセット
                    dgvEdit4.Columns(e.ColumnIndex).DefaultCellStyle.Format = "C0"
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

#End Region

#Region "エンターキーでセルの編集状態を開始"

    ''' <summary>
    ''' Opens every entered cell for editing with its text selected, so typing replaces the value at
    ''' once. setDataGridView detaches this handler while it adds rows.
    ''' </summary>
    Private Sub dgvEdit_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvEdit1.CellEnter, dgvEdit2.CellEnter, dgvEdit3.CellEnter, dgvEdit4.CellEnter, dgvEdit5.CellEnter, dgvEdit6.CellEnter

        Dim dgv As DataGridView = CType(sender, DataGridView)

        Try
            '　収入状況審査(基本情報:2)の合計列は編集状態を開始しない
            If dgv.Name = "dgvEdit5" AndAlso e.ColumnIndex = 0 Then
                ' Column 0 of dgvEdit5 holds the computed total and is not opened for editing.
                Exit Sub
            End If

            ' The True argument selects the cell's whole content when editing starts.
            dgv.BeginEdit(True)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try

    End Sub

#End Region

#Region "Enter,Enter+Shift,Tabキーの動作"

    ''' <summary>
    ''' Moves focus between grids in a fixed order when a grid is left by keyboard. Forward, the
    ''' chain is dgvEdit1 col 5, dgvEdit2 col 0, dgvEdit2 col 7, the checkbox, dgvEdit3, dgvEdit4
    ''' col 0, dgvEdit4 col 6, dgvEdit5, then dgvEdit6; with Shift it runs backwards. A jump happens
    ''' only when the current cell is the grid's last cell (or its first with Shift). A mouse button
    ''' held at that moment cancels the jump, so clicks are not redirected.
    ''' </summary>
    Private Sub dgvEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles dgvEdit1.Validated, dgvEdit2.Validated, dgvEdit3.Validated, dgvEdit4.Validated, dgvEdit5.Validated, dgvEdit6.Validated

        Dim dgv As DataGridView = CType(sender, DataGridView)

        Try

            ' カレントセルがある場合
            If IsNothing(dgv.CurrentCell) = False Then
                ' マウスボタンが押されていないことをチェック
                If sender.MouseButtons = MouseButtons.None Then
                    ' Shiftが押されている場合
                    If sender.ModifierKeys = Keys.Shift Then
                        ' Shift from the first column of dgvEdit2 returns to the last column of
                        ' dgvEdit1.
                        If dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit1.Focus()
                            dgvEdit1.Rows(0).Cells(5).Selected = True

                        ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            chkShinseiShinaiHito.Focus()

                        ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            ' dgvEdit3 has rows only for '01' rows, so moving backwards from
                            ' dgvEdit4 otherwise lands on the checkbox.
                            If dgvEdit3.Rows.Count > 0 Then
                                dgvEdit3.Focus()
                                dgvEdit3.Rows(0).Cells(1).Selected = True
                            Else
                                chkShinseiShinaiHito.Focus()
                            End If

                        ElseIf dgv.Name = "dgvEdit5" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit4.Focus()
                            dgvEdit4.Rows(0).Cells(6).Selected = True

                        ElseIf dgv.Name = "dgvEdit6" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                            dgvEdit5.Focus()
                            dgvEdit5.Rows(0).Cells(1).Selected = True

                        ElseIf dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 0 Then
                        End If

                    Else

                        ' Leaving dgvEdit1 from its last column continues at the first cell of
                        ' dgvEdit2.
                        If dgv.Name = "dgvEdit1" AndAlso dgv.CurrentCell.ColumnIndex = 5 Then
                            dgvEdit2.Focus()
                            dgvEdit2.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit2" AndAlso dgv.CurrentCell.ColumnIndex = 7 Then
                            ' The checkbox sits between dgvEdit2 and the approval grid in the
                            ' chain.
                            chkShinseiShinaiHito.Focus()

                        ElseIf dgv.Name = "dgvEdit3" AndAlso dgv.CurrentCell.ColumnIndex = 1 Then
                            dgvEdit4.Focus()
                            dgvEdit4.Rows(0).Cells(0).Selected = True

                        ElseIf dgv.Name = "dgvEdit4" AndAlso dgv.CurrentCell.ColumnIndex = 6 Then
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
            clsCommon.subException(Me, ex)
        Finally

        End Try
    End Sub

#End Region

#Region "Enter,Enter+Shift,Tabキーの動作"

    ''' <summary>
    ''' Continues the same keyboard chain from the checkbox: Shift returns to dgvEdit2 column 7,
    ''' otherwise focus goes to the approval grid. If that grid has no rows, focus goes to dgvEdit4
    ''' instead.
    ''' </summary>
    Private Sub chkBoxEdit_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkShinseiShinaiHito.Validated

        Try

            ' マウスボタンが押されていないことをチェック
            If sender.MouseButtons = MouseButtons.None Then
                ' Shiftが押されている場合
                If sender.ModifierKeys = Keys.Shift Then
                    dgvEdit2.Focus()
                    dgvEdit2.Rows(0).Cells(7).Selected = True
                Else
                    ' The row test keeps focus from being sent to an empty approval grid on rows
                    ' other than '01'.
                    If dgvEdit3.Rows.Count > 0 Then
                        dgvEdit3.Focus()
                        dgvEdit3.Rows(0).Cells(0).Selected = True
                    Else
                        dgvEdit4.Focus()
                        dgvEdit4.Rows(0).Cells(0).Selected = True
                    End If
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally

        End Try

    End Sub

#End Region

#Region "申請しない人（希望しない人）変更時"

    ''' <summary>
    ''' Ignored while a row is loading, when setDataGridView sets Checked from SHINSEI_SHINAI_FLG.
    ''' Unchecking the box on a '01' row re-derives the approval from the category: a blank
    ''' category, '所得制限' or the placeholder give '不可', any other category gives '可'. The certificate
    ''' status is then recomputed.
    ''' </summary>
    Private Sub chkShinseiShinaiHito_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShinseiShinaiHito.CheckedChanged

        Try
            ' 初期設定中フラグで判定
            If g_initFlg = True Then
                Exit Sub
            End If

            ' Runs before the approval logic. When unchecking, it reopens dgvEdit3 column 0 and
            ' recalculates the category from the income amounts, so the category read below is
            ' already current. When checking, it forces '不可' on '01' rows itself.
            setCellValidated(False)

            '申請しない人（希望しない人）のチェックを外した場合
            If chkShinseiShinaiHito.Checked = False Then

                ' Only '01' rows re-derive the approval here; for other rows unchecking just
                ' reapplies the locks.
                If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then

                    ' 収入状況審査から、検索して申請データを取得
                    Dim aryrowCopyJD As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

                    If dgvEdit5(1, 0).Value <> "" Then
                        If dgvEdit5(1, 0).Value = "所得制限" OrElse dgvEdit5(1, 0).Value = C_COMBOBOX_NOSELECT Then
                            dgvEdit3(0, 0).Value = "不可"
                            If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = False Then
                                If dgvEdit5(1, 0).Value = "所得制限" Then
                                    dgvEdit3(1, 0).Value = clsDefine._strFuninteiRiyuSyotokuSeigen
                                End If
                            End If
                        Else
                            ' '可' is assigned only here; every other automatic rule in this form
                            ' assigns '不可'.
                            dgvEdit3(0, 0).Value = "可"
                        End If
                    Else
                        ' A blank category gives '不可' without a reason, so the user has to enter
                        ' one before saving.
                        dgvEdit3(0, 0).Value = "不可"
                    End If

                    g_certificate_status = clsCalcCommon.funcCnvKasanKbnToCertificateStatus(aryrowCopyJD(0)("CERTIFICATE_STATUS").ToString(), _
                                                                                            clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource), _
                                                                                            clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit3.Rows(0).Cells(0).Value))

                    ' 再判定時、認定可否グリッド値再表示
                    dgvEdit3.EndEdit()
                End If
            End If

        Catch ex As Exception
            ' There is no Finally here, since the handler changes no flag that would need
            ' resetting.
            clsCommon.subException(Me, ex)
        End Try
    End Sub

#End Region

#End Region

#Region "メソッド(画面)"

#Region "初期設定"

    ''' <summary>
    ''' Prepares the form for the row at g_intShinseiIndex. It runs again on every navigation,
    ''' because read-only state, combo lists and checkbox availability depend on that row's
    ''' CURRENT_APPLY_KUBUN. Errors are rethrown to the calling constructor or button handler.
    ''' </summary>
    Private Sub subInit()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]subInit：開始", Nothing)

            ' マスター取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            'システム情報初期化
            clsCommon.sysInitialize(Me)

            Me.Text = FRM_NAME

            clsCommon.getSystemIcon(Me)

            ' Disabling maximize and using a fixed single border keep the window from being
            ' resized.
            Me.MaximizeBox = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle


            With dgvEdit2
                ' 変更毎にデータタイプを設定
                .Columns(0).ValueType = GetType(DateTime)
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(1).ValueType = GetType(Integer)
                .Columns(2).ValueType = GetType(Integer)
                .Columns(3).ValueType = GetType(Integer)
                .Columns(4).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
                .Columns(6).ValueType = GetType(Integer)
                ' The custom format prints the integer followed by 月, so 24 is shown as 24月.
                .Columns(6).DefaultCellStyle.Format = "0月"

            End With

            With dgvEdit4
                ' 変更毎にデータタイプを設定
                .Columns(0).ValueType = GetType(DateTime)
                ' The start month is shown as a four-digit year and two-digit month with the
                ' Japanese unit characters.
                .Columns(0).DefaultCellStyle.Format = "yyyy年MM月"
                ' Only the four amount columns get the Integer type; columns 1 and 4 are the
                ' confirmation combo columns and keep their existing settings.
                .Columns(2).ValueType = GetType(Integer)
                .Columns(3).ValueType = GetType(Integer)
                .Columns(5).ValueType = GetType(Integer)
                .Columns(6).ValueType = GetType(Integer)
            End With

            ' 変更毎にデータタイプを設定
            dgvEdit5.Columns(0).ValueType = GetType(Integer)

            ' データグリッドビュー１行化
            clsCommon.dgvInitialize(dgvEdit1, 1)
            clsCommon.dgvInitialize(dgvEdit2, 1)

            ' 申請しない人（希望しない人）によって認定可否グリッドの行数を変える
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' The second argument is 2 for '01' rows and 1 for the others; only '01' rows get
                ' an approval row in setDataGridView.
                clsCommon.dgvInitialize(dgvEdit3, 2)
            Else
                clsCommon.dgvInitialize(dgvEdit3, 1)
            End If
            ' dgvEdit4, dgvEdit5 and dgvEdit6 receive 2 regardless of the row kind.
            clsCommon.dgvInitialize(dgvEdit4, 2)
            clsCommon.dgvInitialize(dgvEdit5, 2)
            clsCommon.dgvInitialize(dgvEdit6, 2)

            ' 開始年月、不支給要件
            dgvEdit4.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            ' 登録番号、生徒氏名、ふりがな、課程
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 0, True)
            ' dgvEdit1 is wholly display-only; updateDataRow reads none of its cells.
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 1, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 2, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 3, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 4, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit1, 5, True)

            ' 登録開始年月、授業料(月額)、減免額(月額)、基準額(月額)、支給額(月額)、支給限度期間 、支給限度単位／全体
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 0, True)
            ' All eight dgvEdit2 columns are display-only as well. Their values come from
            ' T_JKSDAITYO_BASE, and updateDataRow never writes them back.
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 1, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 2, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 3, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 4, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 5, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 6, True)
            clsCommon.dgvReadOnlyColumn(dgvEdit2, 7, True)

            ' 開始年月、不支給要件
            clsCommon.dgvReadOnlyColumn(dgvEdit4, 0, True)

            ' The approval and reason cells are editable only for '01' rows. For other rows the
            ' grid stays empty and setDataGridView shows lblNinkaMsg instead.
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' 認定可否、理由
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, False)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, False)
            Else
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, True)
                clsCommon.dgvReadOnlyColumn(dgvEdit3, 1, True)
            End If

            ' 所得制限・加算の区分
            clsCommon.dgvReadOnlyColumn(dgvEdit5, 0, True)

            'DataGridViewComboBoxColumnクリア
            CObj(dgvEdit3.Columns(0)).Items.Clear()
            ' The combo columns are reached late-bound through CObj. Items and Tag are emptied on
            ' every call before the lists are rebuilt below. Tag is then used as an ArrayList of
            ' codes that runs parallel to the items, as the removal of code '70' from both shows.
            CObj(dgvEdit3.Columns(0)).Tag = Nothing

            'DataGridViewComboBoxColumnクリア
            CObj(dgvEdit4.Columns(1)).Items.Clear()
            CObj(dgvEdit4.Columns(1)).Tag = Nothing

            'DataGridViewComboBoxColumnクリア
            CObj(dgvEdit4.Columns(4)).Items.Clear()
            CObj(dgvEdit4.Columns(4)).Tag = Nothing

            'DataGridViewComboBoxColumnクリア
            CObj(dgvEdit5.Columns(1)).Items.Clear()
            CObj(dgvEdit5.Columns(1)).Tag = Nothing

            ' コンボボックス設定
            'All運用・一部運用でコンボボックス内容が異なるため、
            'All運用・一部運用のフラグをコンボ作成関数に渡す
            'CERTIFICATION_ID_FLG(0:一部運用 1:All運用)
            ' 認定可否
            clsCommon.MakeComboCodeMaster(dgvEdit3.Columns(0), C_CATEGORY_NIS_ST, False)

            '2013/1/17
            '第38回　システムリリース該当分
            'No43
            '『認定可否』のコンボボックスから「申請せず」を外す
            CObj(dgvEdit3.Columns(0)).Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, "70"))
            '外した認定ステータスのコードをTagから削除
            CType(CObj(dgvEdit3.Columns(0)).Tag, ArrayList).Remove("70")

            ' 保護者1の所得確認、保護者1の所得確認2
            clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(1), C_CATEGORY_INCOME, True) 'ブランク行を追加する

            ' 保護者2の所得確認、保護者2の所得確認2
            clsCommon.MakeComboCodeMaster(dgvEdit4.Columns(4), C_CATEGORY_INCOME, True) 'ブランク行を追加する

            ' 所得制限・加算の区分
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' Builds the category list from the gendo master for this school kind and course.
                ' '01' rows pass False as the last argument and other rows pass True, so the list
                ' can differ between the two kinds.
                clsCommon.MakeComboSyotokuGendoMaster(dgvEdit5.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, False)
            Else
                clsCommon.MakeComboSyotokuGendoMaster(dgvEdit5.Columns(1), clsDefine._strSchoolShu, clsDefine._strSchoolCource, True, True)
            End If

            ' 新規の場合のみ、申請しない人（希望しない人）チェックボックス制御 
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' For '01' rows the checkbox is always usable.
                chkShinseiShinaiHito.Enabled = True
            Else
                ' 収入状況審査から、検索して申請データを取得
                Dim aryrowJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

                ' その他の場合（更新申請、再申請）
                If aryrowJD(0)("SHINSEI_SHINAI_FLG").ToString() = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString() Then
                    ' For other rows the checkbox stays usable only when the stored
                    ' SHINSEI_SHINAI_FLG already equals this category's flag code; otherwise it is
                    ' cleared and disabled. Setting Checked here does not reach the recalculation,
                    ' because g_initFlg is True during loading.
                    chkShinseiShinaiHito.Enabled = True
                Else
                    chkShinseiShinaiHito.Checked = False
                    chkShinseiShinaiHito.Enabled = False
                End If

            End If

        Catch ex As Exception
            ' Rethrown to the constructor or navigation handler, which reports it through
            ' subException.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]subInit：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "データグリッドビュー設定"

    ''' <summary>
    ''' Fills the six grids from the current row. dgvEdit1 and dgvEdit2 come from the working
    ''' T_JKSDAITYO_BASE, except for the status text, which comes from the copy. The approval grid
    ''' comes from T_SHINSEIINFO, dgvEdit4 and dgvEdit5 from T_JKSDAITYO_SYUNYU, and the note grid
    ''' from BIKOU. Each lookup takes element 0 of a CERTIFICATION_ID filter, so every table needs a
    ''' matching row. Codes become display names through the code masters; updateDataRow performs
    ''' the reverse conversion.
    ''' </summary>
    Private Sub setDataGridView()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]setDataGridView：開始", Nothing)
            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' グリッドをクリア
            dgvEdit1.Rows.Clear()
            ' Clearing first guarantees exactly one row per grid after each navigation.
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            dgvEdit4.Rows.Clear()
            dgvEdit5.Rows.Clear()
            dgvEdit6.Rows.Clear()
            ' Mono は Rows.Add で値を入れる前に CellEnter（編集開始）を、値を入れると CellValueChanged を
            ' 発生させる（空の編集値が確定されて消える）ので、明細を設定する間は外す
            RemoveHandler dgvEdit3.CellValueChanged, AddressOf dgvEdit3_CellValueChanged
            RemoveHandler dgvEdit4.CellValueChanged, AddressOf dgvEdit4_CellValueChanged
            RemoveHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6}
                RemoveHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next

            ' 基本情報（非パラ支給情報含む）
            dgvEdit1.Rows.Add(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID"),
                              clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")(0)("CERTIFICATE_STATUS").ToString()),
                              aryrowCopyJD(0)("NAME").ToString(),
                              aryrowCopyJD(0)("NAME_KANA").ToString(),
                              clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, aryrowCopyJD(0)("COURSE").ToString()),
                              GetCreditFlagName(aryrowCopyJD(0)("CREDIT_FLAG").ToString()))

            ' 収入状況審査（パラ支給情報）
            dgvEdit2.Rows.Add(clsCommon.cnvDateYearMonth(aryrowCopyJD(0)("APPLY_DAY").ToString()),
                              clsCommon.convArbchar(aryrowCopyJD(0)("FEES").ToString()),
                              clsCommon.convArbchar(aryrowCopyJD(0)("REDUCE_AMOUNT").ToString()),
                              clsCommon.convArbchar(aryrowCopyJD(0)("PLAN_BASE_AMOUNT").ToString()),
                              clsCommon.convArbchar(aryrowCopyJD(0)("PLAN_ADD_AMOUNT").ToString()),
                              clsCommon.convArbchar(aryrowCopyJD(0)("PLAN_PAY_AMOUNT").ToString()),
                              aryrowCopyJD(0)("ZANKIKAN").ToString(),
                              aryrowCopyJD(0)("ALL_UNITS").ToString())


            ' 申請しない人（希望しない人）によってデータコントロール制御
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' 認定可否情報（更新申請、再申請は表示しない）
                lblNinkaMsg.Visible = False

                ' Shows the name for the stored SETVALUE code and the stored REASON text;
                ' updateDataRow converts the name back to a code when saving.
                dgvEdit3.Rows.Add(clsCommon.ConvCodeMaster(C_CATEGORY_NIS_ST, g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("SETVALUE").ToString),
                                  g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("REASON").ToString)

            Else
                ' 認定可否情報（更新申請、再申請は表示しない）
                lblNinkaMsg.Visible = True

            End If

            ' 収入状況審査（基本情報）
            dgvEdit4.Rows.Add(clsCommon.cnvDateYearMonth(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("START_YM").ToString()),
                              clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, aryrowJD(0)("GUARDIAN_1_KAKUNIN").ToString()),
                              clsCommon.convArbchar(aryrowJD(0)("GUARDIAN_1_INCOME").ToString()),
                              clsCommon.convArbchar(aryrowJD(0)("GUARDIAN_1_INCOME_2").ToString()),
                              clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, aryrowJD(0)("GUARDIAN_2_KAKUNIN").ToString()),
                              clsCommon.convArbchar(aryrowJD(0)("GUARDIAN_2_INCOME").ToString()),
                              clsCommon.convArbchar(aryrowJD(0)("GUARDIAN_2_INCOME_2").ToString()))

            ' 収入状況審査（基本情報：2）
            dgvEdit5.Rows.Add(clsCommon.cnvMoneyArbcharTotal(aryrowJD(0)("GUARDIAN_1_INCOME").ToString(),
                              aryrowJD(0)("GUARDIAN_1_INCOME_2").ToString(),
                              aryrowJD(0)("GUARDIAN_2_INCOME").ToString(),
                              aryrowJD(0)("GUARDIAN_2_INCOME_2").ToString()),
                              IIf(aryrowJD(0)("KASAN_KBN").ToString().Equals(""), C_COMBOBOX_NOSELECT,
                              clsCommon.ConvSyotokuGendoName(aryrowJD(0)("KASAN_KBN").ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource)))

            ' 収入状況審査（備考）
            dgvEdit6.Rows.Add(g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("BIKOU").ToString())
            ' Reattached only after every Add, so none of the values written above reach the
            ' recalculation handlers.
            AddHandler dgvEdit3.CellValueChanged, AddressOf dgvEdit3_CellValueChanged
            AddHandler dgvEdit4.CellValueChanged, AddressOf dgvEdit4_CellValueChanged
            AddHandler dgvEdit5.CellValueChanged, AddressOf dgvEdit5_CellValueChanged
            For Each dgv As DataGridView In {dgvEdit1, dgvEdit2, dgvEdit3, dgvEdit4, dgvEdit5, dgvEdit6}
                AddHandler dgv.CellEnter, AddressOf dgvEdit_CellEnter
            Next


            ' 申請しない人（希望しない人）チェックボックス
            ' 新規の場合のみ、申請しない人（希望しない人）チェックボックス制御 
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' Callers set g_initFlg before this method runs, so
                ' chkShinseiShinaiHito_CheckedChanged returns at once when Checked is set here.
                chkShinseiShinaiHito.Enabled = True
                ' 申請せず(申請しない人（希望者しない人）)の場合
                If aryrowJD(0)("SHINSEI_SHINAI_FLG").ToString() = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString() Then
                    chkShinseiShinaiHito.Checked = True
                Else
                    chkShinseiShinaiHito.Checked = False
                End If

            Else
                ' その他の場合（更新申請、再申請）
                If aryrowJD(0)("SHINSEI_SHINAI_FLG").ToString() = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO).ToString() Then
                    ' For rows other than '01' the box is enabled only when it is already checked,
                    ' so such a row can be unchecked but never checked anew.
                    chkShinseiShinaiHito.Checked = True
                    chkShinseiShinaiHito.Enabled = True
                Else
                    chkShinseiShinaiHito.Checked = False
                    chkShinseiShinaiHito.Enabled = False
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]setDataGridView：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "申請データ更新"

    ''' <summary>
    ''' Writes the visible values back into the working data set, converting display names to codes.
    ''' Approval and reason go to T_SHINSEIINFO for '01' rows. Confirmations, amounts, category and
    ''' the not-applying flag go to T_JKSDAITYO_SYUNYU, and the note and start month go to
    ''' T_SHINSEIINFO. It then runs the shared calculation for the row, derives DGV_STATUS through
    ''' setStatus, and applies one final override; that order of the last three steps decides the
    ''' stored status.
    ''' </summary>
    Private Sub updateDataRow()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]updateDataRow：開始", Nothing)

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            Dim aryrowJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' 確定時に認定ステータスが変更されている場合
            If String.IsNullOrEmpty(g_certificate_status) = False Then
                ' g_certificate_status is set only by the value-changed handlers and is cleared
                ' when a row is loaded, so a row whose approval inputs were never touched keeps
                ' its stored CERTIFICATE_STATUS.
                aryrowCopyJD(0)("CERTIFICATE_STATUS") = g_certificate_status
            End If


            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' SETVALUE receives the code behind the chosen approval name; for other rows
                ' SETVALUE and REASON are left as they were.
                g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("SETVALUE") = clsCommon.ConvCodeMasterValue(C_CATEGORY_NIS_ST, dgvEdit3.Rows(0).Cells(0).Value)
                g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("REASON") = dgvEdit3.Rows(0).Cells(1).Value
            End If

            ' A blank confirmation is stored as an empty string rather than passed through the
            ' code conversion; guardian 2 below follows the same rule.
            If clsCommon.CheckSetValue(dgvEdit4(1, 0).Value) Then
                aryrowJD(0)("GUARDIAN_1_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(1, 0).Value)
            Else
                aryrowJD(0)("GUARDIAN_1_KAKUNIN") = String.Empty
            End If

            ' Amount cells are copied as they stand, without conversion; a cell cleared by
            ' setCellValidated holds ''.
            aryrowJD(0)("GUARDIAN_1_INCOME") = dgvEdit4.Rows(0).Cells(2).Value
            aryrowJD(0)("GUARDIAN_1_INCOME_2") = dgvEdit4.Rows(0).Cells(3).Value

            If clsCommon.CheckSetValue(dgvEdit4(4, 0).Value) Then
                aryrowJD(0)("GUARDIAN_2_KAKUNIN") = clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(4, 0).Value)
            Else
                aryrowJD(0)("GUARDIAN_2_KAKUNIN") = String.Empty
            End If

            aryrowJD(0)("GUARDIAN_2_INCOME") = dgvEdit4.Rows(0).Cells(5).Value
            aryrowJD(0)("GUARDIAN_2_INCOME_2") = dgvEdit4.Rows(0).Cells(6).Value

            ' The category name shown in the combo is turned back into its code from the gendo
            ' master for this school kind and course.
            aryrowJD(0)("KASAN_KBN") = clsCommon.ConvSyotokuGendoCode(dgvEdit5.Rows(0).Cells(1).Value, clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("BIKOU") = dgvEdit6.Rows(0).Cells(0).Value

            ' 申請しない人（希望しない人）にチェックを入れた場合
            Dim strSyurui As String = String.Empty
            If chkShinseiShinaiHito.Checked Then
                ' When checked, the flag is this category's code-master value; when unchecked, it
                ' is an empty string. setDataGridView and subInit compare against the same value
                ' when reading the flag back.
                strSyurui = clsCommon.ConvCodeMasterValue(C_CATEGORY_SHINSEI_SHINAI_HITO, C_CATEGORY_SHINSEI_SHINAI_HITO)
            End If
            aryrowJD(0)("SHINSEI_SHINAI_FLG") = strSyurui

            ' ShortDate formatting stores the start month as a full date string in the current
            ' culture's short date form, not as the yyyy年MM月 display text.
            g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("START_YM") = FormatDateTime(dgvEdit4.Rows(0).Cells(0).Value, DateFormat.ShortDate)

            ' 単位制か否かを判定し計算処理
            If aryrowCopyJD(0)("CREDIT_FLAG").ToString().Equals("0") Then
                ' CREDIT_FLAG '0' selects subCalcDataForSyunyu, and any other value, including
                ' blank, selects the unit-based yearly variant. Both receive the working data, the
                ' copy, the master rows, the school database path and the current row index.
                clsCalcCommon.subCalcDataForSyunyu(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, g_intShinseiIndex, True)
            Else
                '単位制年額計算
                clsCalcCommon.subCalcDataForSyunyu_Unit(g_dstData, g_dstCopy, g_drGendoMaster, g_strSchoolFile, FRM_ID, g_intShinseiIndex, True)
            End If

            ' Runs after the calculation, so it sees the KASAN_KBN and SETVALUE written above.
            setStatus()


            'チェックボックスのチェックを外した時にステータスが１になるケースを、画面での更新時に行うための対処
            '　申請しない人（希望しない人）のチェックが外れている場合
            If chkShinseiShinaiHito.Checked = False AndAlso ((aryrowJD(0)("GUARDIAN_1_KAKUNIN") = "3" Or aryrowJD(0)("GUARDIAN_2_KAKUNIN") = "3") And aryrowCopyJD(0)("CERTIFICATE_STATUS") = "2") Then
                ' Applied after setStatus and overriding it: with the box unchecked, either
                ' guardian's KAKUNIN equal to '3', and CERTIFICATE_STATUS equal to '2', DGV_STATUS
                ' becomes 3. setStatus keeps an existing 3 in its '2' to '5' branches, so the
                ' value survives later saves that land there.
                g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("DGV_STATUS") = 3
            End If


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]updateDataRow：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "申請データステータス再設定"

    ''' <summary>
    ''' Derives DGV_STATUS for the current row from a single code. For '01' rows it uses SETVALUE:
    ''' '2' gives 1, except that an existing 3 is kept, and every other value gives 4. For other
    ''' rows it uses KASAN_KBN of the matching income row. For example, a non-'01' row with
    ''' KASAN_KBN '3' and DGV_STATUS 3 stays at 3, while the same row at 1 or 4 becomes 1.
    ''' </summary>
    Private Sub setStatus()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]setStatus：開始", Nothing)

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            With g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)
                If .Item("CURRENT_APPLY_KUBUN") = "01" Then
                    '新規の時は認定可否を判定

                    'DGVのステータスは収入状況審査と連動しない
                    '制作仕様書6Eに記載
                    Select Case .Item("SETVALUE")
                        Case "2"
                            '非対象者ステータスは更新しない
                            If .Item("DGV_STATUS") <> 3 Then
                                .Item("DGV_STATUS") = 1
                            End If
                        ' '99' is listed on its own but ends with the same 4 as the Else branch.
                        Case "99"
                            .Item("DGV_STATUS") = 4
                        Case Else
                            .Item("DGV_STATUS") = 4
                    End Select

                    '新規以外の時は保護者の所得確認を判定
                Else

                    '保護者の所得確認をもとにステータスを判定
                    Dim aryrowJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & .Item("CERTIFICATION_ID").ToString() & "' AND SERIAL_NUMBER = " & .Item("SERIAL_NUMBER").ToString())
                    ' Unlike the other lookups, this filter also matches SERIAL_NUMBER, appended
                    ' without quotes and so compared as a number. '1' gives 4, '2' to '5' give 1
                    ' (keeping an existing 3), '99' gives 2, and anything else gives 4.
                    Select Case aryrowJD(0)("KASAN_KBN")
                        Case "1"
                            .Item("DGV_STATUS") = 4
                        Case "2", "3", "4", "5"
                            If .Item("DGV_STATUS") <> 3 Then
                                .Item("DGV_STATUS") = 1
                            End If
                        Case "99"
                            ' '99' is the only KASAN_KBN that yields 2 in this branch.
                            .Item("DGV_STATUS") = 2
                        Case Else
                            .Item("DGV_STATUS") = 4
                    End Select
                End If
            End With

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]setStatus：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "バリデート実行制御設定"

    ''' <summary>
    ''' バリデート実行制御設定
    ''' </summary>
    ''' <param name="flg">バリデート(True:イベントを発生させない　False:イベントを発生させる)を設定する</param>
    Private Sub setCellValidated(Optional ByVal flg As Boolean = False)

        ' Applies the lock and recalculation rules for the income section. The cell writes below
        ' raise CellValueChanged handlers that call back into this method; g_blnCellValidating
        ' turns those nested calls into no-ops until the Finally block clears it. With the box
        ' checked the same steps run whatever flg is. With the box unchecked, flg True only sets
        ' locks, while False also recalculates the category and total once the required inputs are
        ' complete.
        If g_blnCellValidating Then Exit Sub
        g_blnCellValidating = True
        Try
            ' True when IsDofukenminzeiUse accepts the start month text; it decides whether the
            ' prefectural amount columns 3 and 6 are open. ToString on the cell value requires the
            ' start month cell to hold a value.
            Dim kasan_kbn As Boolean = clsCommon.IsDofukenminzeiUse(dgvEdit4(0, 0).Value.ToString())

            If chkShinseiShinaiHito.Checked Then
                ' 申請しない人（希望しない人）にチェックを入れた場合
                '３．併徴加算対象IDが有り（申請しない人（希望しない人）にチェック有り）の場合
                If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                    ' With the box checked on a '01' row, the approval is forced to '不可' and
                    ' locked, and the standard reason fills an empty reason cell.
                    dgvEdit3(0, 0).Value = "不可"
                    If clsCommon.CheckSetValue(dgvEdit3(1, 0).Value) = False Then
                        dgvEdit3(1, 0).Value = clsDefine._strFuninteiRiyuShinseiNashi
                    End If
                    clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, True)
                    ' EndEdit commits any open edit, so the forced value shows in the grid.
                    dgvEdit3.EndEdit()
                End If
                ' 道府県民税所得割額の入力可否
                If kasan_kbn Then
                    ' While checked, the municipal columns 2 and 5 are always open, and the
                    ' prefectural columns 3 and 6 only when kasan_kbn is True.
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 6, False)
                Else
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, True)
                    ' Clearing a locked prefectural cell drops it from the total computed below
                    ' and from what updateDataRow stores.
                    dgvEdit4(3, 0).Value = ""
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, False)
                    clsCommon.dgvReadOnlyColumn(dgvEdit4, 6, True)
                    dgvEdit4(6, 0).Value = ""
                End If
                dgvEdit4.EndEdit()

                ' 保護者１と保護者２の市町村民税所得割額 変更時
                ' 所得制限・加算の区分のコンボボックスを空白にする
                dgvEdit5(1, 0).Value = ""
                ' The category stays blank and locked while the box is checked;
                ' dgvEdit5_CellValueChanged skips its rules for the blank value written just
                ' above.
                clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, True)

                ' 保護者１と保護者２の市町村民税所得割額と道府県民税所得割額の合計を計算
                dgvEdit5(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit4(2, 0).Value, dgvEdit4(3, 0).Value, dgvEdit4(5, 0).Value, dgvEdit4(6, 0).Value)
                dgvEdit5.EndEdit()

                ' Leaves before the unchecked-state logic; the Finally block still clears
                ' g_blnCellValidating.
                Exit Sub

            Else
                ' 新規のみDataGridViewの認定可否を編集可能にする
                If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                    ' With the box unchecked, the approval column reopens for '01' rows and the
                    ' category column reopens for all rows.
                    clsCommon.dgvReadOnlyColumn(dgvEdit3, 0, False)
                    dgvEdit3.EndEdit()
                End If

                clsCommon.dgvReadOnlyColumn(dgvEdit5, 1, False)
                dgvEdit5.EndEdit()

                ' 保護者1の所得確認の選択時
                If dgvEdit4(1, 0).Value <> "" Then
                    ' Confirmation code 2 locks and clears both of guardian 1's amounts. Any other
                    ' code opens the municipal amount, and opens the prefectural amount only when
                    ' kasan_kbn is True. The comparison with the number 2 is late-bound, so a code
                    ' string '2' matches.
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(1, 0).Value) = 2 Then
                        ' 保護者1の所得確認別表2）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, True)
                        dgvEdit4(2, 0).Value = ""
                        ' 保護者1の所得確認別表3）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, True)
                        dgvEdit4(3, 0).Value = ""
                    Else
                        ' 保護者1の所得確認別表2）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 2, False)
                        ' 保護者1の所得確認別表3）
                        If kasan_kbn Then
                            clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, False)
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit4, 3, True)
                            dgvEdit4(3, 0).Value = ""
                        End If
                    End If
                    dgvEdit4.EndEdit()
                End If

                ' 保護者2の所得確認の選択時
                If dgvEdit4(4, 0).Value <> "" Then
                    ' Guardian 2 follows the same rules using columns 4, 5 and 6.
                    If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(4, 0).Value) = 2 Then
                        ' 保護者2の所得確認別表2）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, True)
                        dgvEdit4(5, 0).Value = ""
                        ' 保護者2の所得確認別表3）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 6, True)
                        dgvEdit4(6, 0).Value = ""
                    Else
                        ' 保護者2の所得確認別表2）
                        clsCommon.dgvReadOnlyColumn(dgvEdit4, 5, False)
                        ' 保護者2の所得確認別表3）
                        If kasan_kbn Then
                            clsCommon.dgvReadOnlyColumn(dgvEdit4, 6, False)
                        Else
                            clsCommon.dgvReadOnlyColumn(dgvEdit4, 6, True)
                            dgvEdit4(6, 0).Value = ""
                        End If
                    End If
                    dgvEdit4.EndEdit()
                End If

                ' The recalculation runs only with flg False, which is how the value-changed and
                ' checkbox handlers call this method. After a row is loaded, the displayed
                ' category and total stay as stored.
                If flg = False Then
                    '2009.11.06 追加修正_003
                    Dim CheckFlg As Boolean = True
                    '収入状況審査(基本情報：1)の必須チェック
                    'ドロップダウンリストが初期値かどうか　
                    If dgvEdit4(1, 0).Value = "" Then
                        ' A blank confirmation for guardian 1 on its own makes the inputs
                        ' incomplete.
                        CheckFlg = False
                    Else
                        '保護者1の所得確認の選択状況：別表2 　必須チェック
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(1, 0).Value) = "1" Then
                            ' Confirmation code '1' requires the municipal amount, and the
                            ' prefectural amount too when kasan_kbn is True; other codes need no
                            ' amounts. Guardian 2 is tested the same way below.
                            If clsCommon.CheckSetValue(dgvEdit4(2, 0).Value) = False Then
                                CheckFlg = False
                            End If
                        End If
                        '保護者1の所得確認の選択状況：別表3 　道府県民税使用時、必須チェック
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(1, 0).Value) = "1" Then
                            If kasan_kbn Then
                                If clsCommon.CheckSetValue(dgvEdit4(3, 0).Value) = False Then
                                    CheckFlg = False
                                End If
                            End If
                        End If
                    End If
                    If dgvEdit4(4, 0).Value = "" Then
                        CheckFlg = False
                    Else
                        '保護者2の所得確認の選択状況：別表2 　必須チェック
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(4, 0).Value) = "1" Then
                            If clsCommon.CheckSetValue(dgvEdit4(5, 0).Value) = False Then
                                CheckFlg = False
                            End If
                        End If
                        '保護者2の所得確認の選択状況：別表3 　道府県民税使用時、必須チェック
                        If clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(4, 0).Value) = "1" Then
                            If kasan_kbn Then
                                If clsCommon.CheckSetValue(dgvEdit4(6, 0).Value) = False Then
                                    CheckFlg = False
                                End If
                            End If
                        End If
                    End If

                    ' Only complete inputs reach funcRsltSyotokuGendo. Incomplete inputs reset the
                    ' category to the placeholder and blank the total.
                    If CheckFlg = True Then
                        '収入状況審査(基本情報：1)の必須チェック成功の場合は、所得計算し計算結果を表示
                        'バックグラウンド計算時の基準マスターデータパラメータ年度月を設定 年度 +　４月

                        ' 収入状況審査から、検索して申請データを取得
                        Dim aryrowCopyJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

                        Dim strYearMonth As String = String.Empty

                        ' The master period is given as yyyyMM taken from the start month. When
                        ' the cell is blank or not a date, the processing year with '04' appended
                        ' is used instead.
                        If Not String.IsNullOrEmpty(dgvEdit4(0, 0).Value.ToString) AndAlso IsDate(dgvEdit4(0, 0).Value.ToString) Then
                            strYearMonth = CDate(dgvEdit4(0, 0).Value.ToString).ToString("yyyyMM")
                        Else
                            strYearMonth = clsDefine._intShoriNendo.ToString() & "04"
                        End If

                        ' Passes both guardians' confirmation codes and raw amount cells, plus
                        ' CERTIFICATION_ID_FLG from the working BASE row.
                        Dim rltary As ArrayList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strYearMonth, _
                                                                       clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(1, 0).Value), dgvEdit4(2, 0).Value, dgvEdit4(3, 0).Value, _
                                                                       clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4(4, 0).Value), dgvEdit4(5, 0).Value, dgvEdit4(6, 0).Value, _
                                                                       aryrowCopyJD(0)("CERTIFICATION_ID_FLG").ToString())
                        ' Only a five-element result is used, and only its element 4, a category
                        ' code: blank gives the placeholder, anything else gives its master name.
                        ' With any other count the category keeps its current value, while the
                        ' total below is still refreshed.
                        If rltary.Count = 5 Then
                            dgvEdit5(1, 0).Value = IIf(rltary(4).ToString().Equals(""), C_COMBOBOX_NOSELECT, _
                                                       clsCommon.ConvSyotokuGendoName(rltary(4).ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource))
                        End If

                        ' The total comes from the same helper setDataGridView applies to the
                        ' stored amounts, so the displayed and loaded totals agree for equal
                        ' inputs.
                        dgvEdit5(0, 0).Value = clsCommon.cnvMoneyArbcharTotal(dgvEdit4(2, 0).Value, dgvEdit4(3, 0).Value, dgvEdit4(5, 0).Value, dgvEdit4(6, 0).Value)
                        dgvEdit5.EndEdit()
                    Else
                        dgvEdit5(1, 0).Value = C_COMBOBOX_NOSELECT
                        dgvEdit5(0, 0).Value = ""
                        dgvEdit5.EndEdit()
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Cleared in the Finally block, so neither an exception nor the early Exit Sub leaves
            ' later calls blocked.
            g_blnCellValidating = False
        End Try

    End Sub

#End Region

#Region "開始年月連続チェック"

    ''' <summary>
    ''' 開始年月連続チェック
    ''' </summary>
    ''' <param name="pStrCertificationId">整理番号</param>
    ''' <param name="pDtStartYm">開始年月</param>
    ''' <returns>True：データが取得された False：データが取得されない</returns>
    Private Function CheckStartYmSeries(ByVal pStrCertificationId As String,
                                        ByVal pDtStartYm As DateTime) As Boolean

        ' Decides whether the start month continues an earlier income record for the same
        ' CERTIFICATION_ID, by querying T_JKSDAITYO_SYUNYU in the school database file. A record
        ' for the same year and period code means True. Otherwise, a record in the previous year's
        ' period '02' or this year's period '01' gives True only when the start month is 7 or
        ' earlier, and anything else gives False. For example, with only a previous-year '02'
        ' record and no exact match, a start in month 5 returns True and one in month 9 returns
        ' False.
        Using clsDB As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]CheckStartYmSeries：開始", Nothing)
                'DB接続
                clsDB.Open(g_strSchoolFile)

                'パラメータをそろえる
                Dim intTargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
                ' Year and period come from the shared helpers and feed both the query and the
                ' filters below, so they must use the same encoding as TARGET_YEAR and KIKAN_KBN
                ' in the table.
                Dim strKikanKbn As String = clsCommon.funcGetKikanKbn(pDtStartYm)

                Dim dtbResult As New DataTable

                'データの取得
                clsDB.Fill(CreateSQL_SearchNearJksSyunyu(pStrCertificationId, intTargetYear, strKikanKbn), dtbResult)

                'テーブルを取得最近の期間区分の期間を取得
                If dtbResult.Rows.Count > 0 Then
                    '対象年度・期間区分のデータが存在する場合は連続
                    Dim dtrResult() As DataRow = dtbResult.Select("TARGET_YEAR = " & intTargetYear & " AND KIKAN_KBN = '" & strKikanKbn & "'")
                    ' An exact year and period match counts as continuous, whatever the month.
                    If dtrResult.Count > 0 Then
                        Return True
                    End If

                    '取得した年度より1年遡った年度の下期のデータを
                    'その年度の上期のデータを探す
                    Dim drJksSyunyu02 As DataRow() = dtbResult.Select("TARGET_YEAR = " & (intTargetYear - 1) & " AND KIKAN_KBN = '02'")
                    ' Both lookups run on the grouped rows already fetched; either one being
                    ' present is enough to reach the month test.
                    Dim drJksSyunyu01 As DataRow() = dtbResult.Select("TARGET_YEAR = " & intTargetYear & " AND KIKAN_KBN = '01'")

                    If drJksSyunyu02.Count > 0 OrElse drJksSyunyu01.Count > 0 Then
                        '開始月が7月以前であれば連続とみなす
                        If pDtStartYm.Month <= 7 Then
                            ' The month test applies only after the exact match failed, so months
                            ' 1 to 7 count as continuous and months 8 to 12 do not.
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
                ' No rows, or only rows that fit neither rule, mean not continuous.
                Return False

            Catch ex As Exception
                Throw ex
            Finally
                ' Close runs in the Finally block before the Using block ends, so it happens on
                ' each Return as well as on errors.
                clsDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]CheckStartYmSeries：終了", Nothing)
            End Try
        End Using

    End Function

#End Region

#Region "単位制判定"

    ''' <summary>
    ''' 単位制判定
    ''' </summary>
    ''' <param name="pStrCodeValue">単位制CODE</param>
    ''' <returns>単位制名称</returns>
    ''' <remarks></remarks>
    Private Function GetCreditFlagName(ByVal pStrCodeValue As String) As String

        ' Code '0' maps to an empty string, so the column stays blank; any other code, including
        ' blank, is looked up in the credit-flag code master.
        Dim strValue As String = String.Empty

        Try
            ' 単位制フラグ
            '単位のコードが通常の時はブランク
            If pStrCodeValue = "0" Then
                strValue = String.Empty
            Else
                '単位のコードが通常以外の時は単位制と表示
                strValue = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, pStrCodeValue)
            End If

            GetCreditFlagName = strValue

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "上期・下期連続チェック抽出SQL作成"

    ''' <summary>
    ''' 上期・下期連続チェック抽出SQL作成
    ''' </summary>
    ''' <param name="pStrCertificationId">整理番号</param>
    ''' <param name="pIntTargetYear">対象年度</param>
    ''' <param name="pStrKikanKbn">期間区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchNearJksSyunyu(ByVal pStrCertificationId As String,
                                                   ByVal pIntTargetYear As Integer,
                                                   ByVal pStrKikanKbn As String) As String

        ' Builds a grouped count query over T_JKSDAITYO_SYUNYU for one CERTIFICATION_ID. It covers
        ' this year's periods up to the given code plus the previous year's period '02'. With year
        ' Y and code '02' it returns groups for Y/'01', Y/'02' and Y-1/'02'; with code '01', only
        ' Y/'01' and Y-1/'02'. The KIKAN_KBN comparison is textual, so it relies on the
        ' two-character codes sorting as text.
        Try
            Dim sbSql As New System.Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSql.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sbSql.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            sbSql.AppendLine("  , COUNT(T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) AS CNT ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("    T_JKSDAITYO_SYUNYU ")
            sbSql.AppendLine("WHERE ")
            ' Single quotes in the text arguments are doubled before being placed inside the
            ' quoted literals; the year is an Integer and goes in unquoted.
            sbSql.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & Replace(pStrCertificationId, "'", "''") & "'")
            sbSql.AppendLine("AND ( ")
            sbSql.AppendLine("      ( ")
            sbSql.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear & " ")
            sbSql.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN <= '" & Replace(pStrKikanKbn, "'", "''") & "' ")
            sbSql.AppendLine("      ) OR( ")
            ' Subtraction binds tighter than &, so the previous year is inserted as a number.
            sbSql.AppendLine("         T_JKSDAITYO_SYUNYU.TARGET_YEAR = " & pIntTargetYear - 1 & " ")
            sbSql.AppendLine("     AND T_JKSDAITYO_SYUNYU.KIKAN_KBN = '02' ")
            sbSql.AppendLine("      ) ")
            sbSql.AppendLine("    ) ")
            sbSql.AppendLine("GROUP BY ")
            sbSql.AppendLine("    T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSql.AppendLine("  , T_JKSDAITYO_SYUNYU.TARGET_YEAR ")
            sbSql.AppendLine("  , T_JKSDAITYO_SYUNYU.KIKAN_KBN ")

            CreateSQL_SearchNearJksSyunyu = sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

#Region "グリッドチェック"

    ''' <summary>
    ''' グリットのチェック処理
    ''' </summary>
    ''' <returns>True:正常　False:異常</returns>
    Private Function chkDgvAllVal() As Boolean

        ' Checks the grids in a fixed order and stops at the first problem, showing its message
        ' and returning False; True lets updateDataRow run. '01' rows first check the approval:
        ' '不可' needs a reason, '可' needs a real category, and the reason must pass a 1200 limit in
        ' CheckByteCount. Each guardian's confirmation and amounts are then checked, and rows
        ' other than '01' finally need a category other than the placeholder.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]chkDgvAllVal：開始", Nothing)

            ' 収入状況審査から、検索して申請データを取得
            Dim aryrowCopyJD As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CERTIFICATION_ID") & "' ")

            ' 認定可否が可でデータが設定されていない場合
            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
                ' Both cells are evaluated because And does not short-circuit; a '不可' with an
                ' empty reason is refused with MSG_007.
                If dgvEdit3.Rows(0).Cells(0).Value = "不可" And dgvEdit3.Rows(0).Cells(1).Value = "" Then
                    clsMsgCommon.funcShowMsgWarning( _
                        clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", "") _
                        , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                ' '可' needs a category that is both set and not the '選択してください' placeholder.
                If dgvEdit3.Rows(0).Cells(0).Value = "可" And _
                    (clsCommon.CheckSetValue(dgvEdit5.Rows(0).Cells(1).Value) = False OrElse dgvEdit5.Rows(0).Cells(1).Value = C_COMBOBOX_NOSELECT) Then
                    clsMsgCommon.funcShowMsgWarning( _
                        clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "所得期限・加算の区分", "", "") _
                        , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If

                ' The message text comes from the clsCsvCommon entries, with the field label and
                ' the limit 1200 inserted.
                If dgvEdit3.Rows(0).Cells(1).Value <> "" AndAlso clsCommon.CheckByteCount(dgvEdit3.Rows(0).Cells(1).Value, 1200) = False Then
                    clsMsgCommon.funcShowMsgWarning( _
                         clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定可否の理由", "1200", "") _
                         , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If

            End If

            ' 申請しない人（希望しない人）にチェックを入れた場合
            '３．併徴加算対象IDが有り（申請しない人（希望しない人）にチェック有り）の場合

            If g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") = "01" Then
            ElseIf chkShinseiShinaiHito.Checked Then
                'IDが有る場合は画面操作不可能なのでこの必須エラーに到着することはない
                clsMsgCommon.funcShowMsgWarning(
                    clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", "") _
                    , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' For rows other than '01', a checked box stops the save here with MSG_012; '01'
                ' rows pass this point whatever the box shows.
                Return False
            End If

            ' 保護者1の所得確認
            Dim dgc As DataGridViewCell
            dgc = dgvEdit4.Rows(0).Cells(1)
            ' Guardian 1's confirmation is required only while the box is unchecked.
            If chkShinseiShinaiHito.Checked = False AndAlso clsCommon.CheckSetValue(dgc.Value) = False Then
                clsMsgCommon.funcShowMsgWarning( _
                     clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者1の所得確認", "", "") _
                     , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            dgc = Nothing

            ' 保護者1の所得確認「1.所得税額のある同居家族」の場合に保護者1の市町村民税所得割額を必須で入力
            Dim dgcGuadian1Syotoku As DataGridViewCell
            dgcGuadian1Syotoku = dgvEdit4.Rows(0).Cells(2)
            ' With confirmation code 1 and the box unchecked, the municipal amount must be
            ' present, must not lie between 1 and 99, and must not exceed 9999999: 0 and 150 pass,
            ' 50 gives MSG_005 and 10000000 gives MSG_006. With the box checked, a present amount
            ' is only range-checked from 0 to 9999999.
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(1).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4.Rows(0).Cells(1).Value) = 1 Then
                If chkShinseiShinaiHito.Checked = False Then
                    If clsCommon.CheckSetValue(dgcGuadian1Syotoku.Value) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の市町村民税所得割額", "", "") _
                            , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckNumRange(CType(dgcGuadian1Syotoku.Value, String), 1, 99) Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckNumRange(CType(dgcGuadian1Syotoku.Value, String), 0, 9999999) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    'チェックボックスON時
                    If clsCommon.CheckSetValue(dgcGuadian1Syotoku.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Syotoku.Value, String), 0, 9999999) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                          clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999") _
                          , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                ' Without confirmation code 1, a present amount is still range-checked, so an
                ' out-of-range value cannot be saved even when it is not required.
                If clsCommon.CheckSetValue(dgcGuadian1Syotoku.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Syotoku.Value, String), 0, 9999999) = False Then
                    clsMsgCommon.funcShowMsgWarning( _
                         clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の市町村民税所得割額", "0", "9999999") _
                         , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            dgcGuadian1Syotoku = Nothing


            ' 保護者1の所得確認「1.所得税額のある同居家族」の場合に保護者1の道府県民税所得割額を必須で入力
            Dim dgcGuadian1Douhu As DataGridViewCell
            dgcGuadian1Douhu = dgvEdit4.Rows(0).Cells(3)
            '2009.11.10 追加修正_006
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(1).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4.Rows(0).Cells(1).Value) = 1 Then
                If chkShinseiShinaiHito.Checked = False Then
                    ' The prefectural amount is required only when IsDofukenminzeiUse accepts the
                    ' start month. The 1 to 99 refusal and the upper limit apply only to a value
                    ' that is present.
                    If clsCommon.CheckSetValue(dgcGuadian1Douhu.Value) = False AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit4.Rows(0).Cells(0).Value.ToString()) Then
                        clsMsgCommon.funcShowMsgWarning( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者1の道府県民税所得割額", "", "") _
                            , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(dgcGuadian1Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Douhu.Value, String), 1, 99) Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(dgcGuadian1Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Douhu.Value, String), 0, 9999999) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(dgcGuadian1Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Douhu.Value, String), 0, 9999999) = False Then
                        'チェックボックスON時
                        clsMsgCommon.funcShowMsgWarning( _
                          clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999") _
                          , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(dgcGuadian1Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian1Douhu.Value, String), 0, 9999999) = False Then
                    clsMsgCommon.funcShowMsgWarning( _
                         clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者1の道府県民税所得割額", "0", "9999999") _
                         , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            dgcGuadian1Douhu = Nothing

            ' 保護者2の所得確認
            Dim dgcGuadian2 As DataGridViewCell
            dgcGuadian2 = dgvEdit4.Rows(0).Cells(4)
            ' Guardian 2's confirmation is likewise required only while the box is unchecked.
            If chkShinseiShinaiHito.Checked = False AndAlso clsCommon.CheckSetValue(dgcGuadian2.Value) = False Then
                clsMsgCommon.funcShowMsgWarning( _
                     clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "保護者2の所得確認", "", "") _
                     , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            dgcGuadian2 = Nothing

            ' 保護者2の所得確認「1.所得税額のある同居家族」の場合に保護者2の市町村民税所得割額を必須で入力
            Dim dgcGuadian2Syotoku As DataGridViewCell
            dgcGuadian2Syotoku = dgvEdit4.Rows(0).Cells(5)
            '2009.11.10 追加修正_006
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(4).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4.Rows(0).Cells(4).Value) = 1 Then
                If chkShinseiShinaiHito.Checked = False Then
                    If clsCommon.CheckSetValue(dgcGuadian2Syotoku.Value) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                             clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の市町村民税所得割額", "", "") _
                             , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckNumRange(CType(dgcGuadian2Syotoku.Value, String), 1, 99) Then
                        clsMsgCommon.funcShowMsgWarning( _
                          clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") _
                          , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckNumRange(CType(dgcGuadian2Syotoku.Value, String), 0, 9999999) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(dgcGuadian2Syotoku.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Syotoku.Value, String), 0, 9999999) = False Then
                        'チェックボックスON時
                        clsMsgCommon.funcShowMsgWarning( _
                         clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999") _
                         , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(dgcGuadian2Syotoku.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Syotoku.Value, String), 0, 9999999) = False Then
                    clsMsgCommon.funcShowMsgWarning( _
                      clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の市町村民税所得割額", "0", "9999999") _
                      , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            dgcGuadian2Syotoku = Nothing

            Dim dgcGuadian2Douhu As DataGridViewCell
            dgcGuadian2Douhu = dgvEdit4.Rows(0).Cells(6)
            '2009.11.10 追加修正_006
            If clsCommon.CheckSetValue(dgvEdit4.Rows(0).Cells(4).Value) AndAlso clsCommon.ConvCodeMasterValue(C_CATEGORY_INCOME, dgvEdit4.Rows(0).Cells(4).Value) = 1 Then
                If chkShinseiShinaiHito.Checked = False Then
                    If clsCommon.CheckSetValue(dgcGuadian2Douhu.Value) = False AndAlso clsCommon.IsDofukenminzeiUse(dgvEdit4.Rows(0).Cells(0).Value.ToString()) Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "保護者2の道府県民税所得割額", "", "") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(dgcGuadian2Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Douhu.Value, String), 1, 99) Then
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") _
                           , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    ElseIf clsCommon.CheckSetValue(dgcGuadian2Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Douhu.Value, String), 0, 9999999) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999") _
                            , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                Else
                    If clsCommon.CheckSetValue(dgcGuadian2Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Douhu.Value, String), 0, 9999999) = False Then
                        'チェックボックスON時
                        clsMsgCommon.funcShowMsgWarning( _
                          clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999") _
                          , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(dgcGuadian2Douhu.Value) AndAlso clsCommon.CheckNumRange(CType(dgcGuadian2Douhu.Value, String), 0, 9999999) = False Then
                    clsMsgCommon.funcShowMsgWarning( _
                            clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "保護者2の道府県民税所得割額", "0", "9999999") _
                            , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If
            dgcGuadian2Douhu = Nothing

            ' The placeholder category blocks saving here only for rows other than '01'. For '01'
            ' rows it was handled earlier, where '可' together with the placeholder is refused.
            If dgvEdit5.Rows(0).Cells(1).Value = C_COMBOBOX_NOSELECT AndAlso g_dstData.Tables("T_SHINSEIINFO").Rows(g_intShinseiIndex)("CURRENT_APPLY_KUBUN") <> "01" Then
                clsMsgCommon.funcShowMsgWarning( _
                        clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "所得制限・加算の区分", "", "") _
                        , MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' Reached only when every check above has passed.
            Return True

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010002][収入状況審査(詳細情報)]chkDgvAllVal：終了", Nothing)
        End Try

    End Function

#End Region

#End Region

End Class
