' Maintains the installer master table M_SCL_SETTISYA in MASTER.db, which sits in the configured
' folder: it lists every row in a grid, shows the selected row in edit controls, and updates or
' deletes that row. On load the installer-kind code list is read first, then all master rows. Each
' grid row carries its three key columns in cells 0 to 2 and the three editable text columns in
' cells 3 to 5. One field holds the selected row index; the grid event sets it, and the update,
' delete and SQL-building methods all read it to find the key of the row to change. Each action
' opens its own clsDBCommon, and writes run inside a transaction. After an update the grid is
' patched in place; after a delete it is cleared and reloaded.
Imports System.Text

''' <summary>
''' Form state: lngRowIdx is the grid row whose key every write uses, with -1 meaning no row yet.
''' aryIDSetti holds the CODE_VALUE of each lstKubun item at the same index, so the two lists stay
''' parallel. strTableName only names the DataTable inside a DataSet; settiSearch switches it to
''' T_CODE_MASTER, and dataSearch then reuses that name.
''' </summary>
Public Class frmCMMM030001

#Region "クラス変数宣言"
    ''' <summary>
    ''' フォームのID
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FRM_ID As String = "frmCMMM030001"

    ''' <summary>
    ''' フォームの名称
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FRM_NAME As String = "設置者マスタ"

    ''' <summary>
    ''' 選択データ行インデックス
    ''' </summary>
    ''' <remarks></remarks>
    Private lngRowIdx As Long = -1

    ''' <summary>
    ''' データベースファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private strDBFile As String = clsDefine._strConfDbFolder & "\MASTER.db"

    ''' <summary>
    ''' テーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Private strTableName As String = "T_SCL_SETTISYA_MASTER"

    ''' <summary>
    ''' DataSet
    ''' </summary>
    ''' <remarks></remarks>
    Private dstSetti As DataSet

    ''' <summary>
    ''' 設置者id
    ''' </summary>
    ''' <remarks></remarks>
    Private aryIDSetti As New ArrayList
#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' 閉じるボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' Each method writes its start trace inside Try and its end trace in Finally, so the
            ' end entry appears even after an exception.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnClose_Click：開始", Nothing)

            Me.Close()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnClose_Click：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "画面イベント"
    ''' <summary>
    ''' 画面ロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmCMMM030001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The order matters: settiSearch must fill the list items and aryIDSetti before dataSearch
        ' calls setDatail for the first row, because setDatail does nothing while aryIDSetti is
        ' empty.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]frmCMMM030001_Load：開始", Nothing)

            ' 初期処理
            subInit()
            ' システム初期化
            clsCommon.sysInitialize(Me)
            '設置者検索
            settiSearch()
            '処理実行时全件查询
            dataSearch()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]frmCMMM030001_Load：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "グリットフイベント"
    ''' <summary>
    ''' グリットCellEnter項目
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gdvMain_CellEnter(ByVal sender As System.Object, _
                              ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMain.CellEnter
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]gdvMain_CellEnter：開始", Nothing)

            ' Only a change of row reloads the edit boxes. setDatail overwrites every text box, so
            ' moving between cells of the same row keeps text the user has typed but not yet
            ' saved.
            If lngRowIdx <> e.RowIndex Then
                ' 選択中の行データを設定
                lngRowIdx = e.RowIndex
                ' 明細を設定
                setDatail()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]gdvMain_CellEnter：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "グリット行変化"
    ''' <summary>
    ''' 更新ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        'データチェック
        If DataCheck() = False Then
            ' The update checks in a fixed order: field lengths, then the tab check, then an
            ' OK/Cancel confirmation whose default button is Cancel. If any of them fails or is
            ' declined, the click stops with nothing written.
            Exit Sub
        End If
        '改行チェック
        If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
            ' clsCommon.ContainsVbTabInTextControl inspects the form's text controls; a True
            ' result ends the click here.
            Exit Sub
        End If
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' A new clsDBCommon is made for each click and disposed by Using. Finally also closes it,
        ' so the file is released whether the update commits, fails or is skipped.
        Using local_dbcomm As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnUpdate_Click：開始", Nothing)
                ' With no selected row (-1), nothing is written and no message is shown.
                If lngRowIdx <> -1 Then
                    Dim StrSql As New StringBuilder
                    StrSql.AppendLine(" UPDATE  M_SCL_SETTISYA ")
                    ' Only the three text columns are set. The key comes from the grid, not from
                    ' the edit controls, so changing txtSettisyaId or lstKubun has no effect on
                    ' the table. Text values pass through local_dbcomm.RpKg and key values through
                    ' EscapeSqlText before being placed between single quotes.
                    StrSql.AppendLine(" SET     SETTISYA_NAME = '" & local_dbcomm.RpKg(txtSettisyaName.Text) & "'")
                    StrSql.AppendLine("  ,      DAIHYO_YAKU   = '" & local_dbcomm.RpKg(txtDaihyoYaku.Text) & "'")
                    StrSql.AppendLine("  ,      DAIHYO_NAME   = '" & local_dbcomm.RpKg(txtDaihyoName.Text) & "'")
                    ' Cells 0 to 2 hold TDFK_ID, SETTISYA_KBN and SETTISYA_ID in the order
                    ' dataSearch added them, so the WHERE clause targets the key of the selected
                    ' grid row.
                    StrSql.AppendLine(" WHERE   TDFK_ID       = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
                    StrSql.AppendLine(" AND     SETTISYA_KBN  = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(1).Value) & "'")
                    StrSql.AppendLine(" AND     SETTISYA_ID   = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(2).Value) & "'")
                    '設置者情報更新処理 
                    local_dbcomm.Open(strDBFile)
                    local_dbcomm.BeginTransaction()
                    local_dbcomm.Execute(StrSql.ToString)
                    ' Once Commit returns, the success message is shown and grid cells 3 to 5 are
                    ' set from the text boxes, so the grid matches the table without a new query.
                    ' An exception before this point leaves the grid unchanged, and the key cells
                    ' are never altered.
                    local_dbcomm.Commit()
                    '更新完了メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    '更新後グリットデータ取得
                    dgvMain.Rows(lngRowIdx).Cells(3).Value = txtSettisyaName.Text
                    dgvMain.Rows(lngRowIdx).Cells(4).Value = txtDaihyoYaku.Text
                    dgvMain.Rows(lngRowIdx).Cells(5).Value = txtDaihyoName.Text
                End If
            Catch ex As Exception
                ' Any exception from Open through Commit ends here. The update is rolled back
                ' and the error is shown.
                local_dbcomm.Rollback()
                clsCommon.subException(Me, ex)
            Finally
                local_dbcomm.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnUpdate_Click：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' 削除ボタン押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' aryCount receives the number of M_SCHOOL rows carrying the selected key. strCheck stays
        ' True unless the user declines the second warning.
        Dim aryCount As Integer = 0
        Dim strCheck As Boolean = True
        Dim local_dstJdj As DataSet
        Dim strTabName As String
        Using local_dbcomm As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnDelete_Click：開始", Nothing)

                '設置者情報削除処理 
                local_dbcomm.Open(strDBFile)

                ' strTabName only names the DataTable that receives the count query's result.
                strTabName = "M_SCHOOL"
                ' The connection is already open here. Cancelling leaves through Exit Sub, but
                ' Finally still closes the connection and writes the end trace.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
                local_dstJdj = New DataSet
                ' CreateSQL_SchoolSelect builds the count from the grid row at lngRowIdx, so a row
                ' must be selected. The result comes back as one row with a COUNT column.
                local_dbcomm.Fill(Me.CreateSQL_SchoolSelect(), local_dstJdj, strTabName)

                If local_dstJdj.Tables(strTabName).Rows.Count > 0 Then
                    ' The COUNT text is parsed to an integer. For example, a value of 3 sets
                    ' aryCount to 3 and leads to the second warning, while 0 goes straight to the
                    ' delete.
                    aryCount = Integer.Parse(local_dstJdj.Tables(strTabName).Rows(0)("COUNT").ToString())
                End If

                If aryCount > 0 Then
                    ' When schools carry this key, a second OK/Cancel prompt appears with Cancel
                    ' as the default. Choosing Cancel sets strCheck to False, so nothing is
                    ' deleted and no further message appears.
                    If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                        strCheck = False
                    End If
                End If

                If strCheck Then
                    local_dbcomm.BeginTransaction()
                    ' Only the M_SCL_SETTISYA row is deleted; the M_SCHOOL rows counted above are
                    ' not touched by this statement.
                    local_dbcomm.Execute(Me.CreateSQL_SclSettisyaDelete())
                    local_dbcomm.Commit()

                    ' dataSearch appends rows without clearing, so the grid is emptied first.
                    ' dataSearch then selects row 0 again, or disables the edit controls if no
                    ' rows remain.
                    dgvMain.Rows.Clear()
                    '処理実行时全件查询
                    dataSearch()
                    '削除完了メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                End If

            Catch ex As Exception
                ' Failures from the count query through the reload arrive here and are reported
                ' through subException after Rollback.
                local_dbcomm.Rollback()
                clsCommon.subException(Me, ex)
            Finally
                local_dbcomm.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]btnClose_Click：終了", Nothing)
            End Try
        End Using

    End Sub

#End Region

#Region "マスタ内容を画面に設定"
    ''' <summary>
    ''' マスタ内容を画面に設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDatail()
        '------------------------------------------------------------------------------
        ' 機能：マスタ内容を画面に設定
        ' 引数：なし
        ' 戻値：なし
        '------------------------------------------------------------------------------
        Try
            Dim i As Integer
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]setDatail：開始", Nothing)

            '摘出データが無い場合エラー対策
            If lngRowIdx <> -1 And aryIDSetti.Count > 0 Then
                'ListboxアイテムReset
                lstKubun.SelectedIndex = -1
                ' The list selection was just cleared; next, an item is picked by position,
                ' treating the kubun cell as a 1-based number. For example, "2" parses to 2 and,
                ' with three items, selects index 1. "20" with three items is out of range and
                ' leaves no selection.
                Dim intGuess As Integer
                If Integer.TryParse(Convert.ToString(dgvMain.Rows(lngRowIdx).Cells(1).Value), intGuess) AndAlso intGuess >= 1 AndAlso intGuess <= lstKubun.Items.Count Then
                    lstKubun.SelectedIndex = intGuess - 1
                End If

                ' The loop then compares the kubun cell with each stored CODE_VALUE and, on a
                ' match, overrides the positional pick. For example, with codes 10, 20 and 30 and
                ' a cell of 20, the step above selected nothing, and this loop selects index 1. It
                ' relies on aryIDSetti having at least as many entries as lstKubun.
                For i = 0 To lstKubun.Items.Count - 1
                    If (aryIDSetti.Item(i).ToString() = dgvMain.Rows(lngRowIdx).Cells(1).Value) Then
                        lstKubun.SelectedIndex = i
                        Exit For
                    End If
                Next
                ' 設置者コード 
                txtSettisyaId.Text = dgvMain.Rows(lngRowIdx).Cells(2).Value
                ' 設置者 
                txtSettisyaName.Text = dgvMain.Rows(lngRowIdx).Cells(3).Value
                ' 代表者（役職） 
                txtDaihyoYaku.Text = dgvMain.Rows(lngRowIdx).Cells(4).Value
                ' 代表者（氏名） 
                txtDaihyoName.Text = dgvMain.Rows(lngRowIdx).Cells(5).Value
            End If

        Catch ex As Exception
            ' Errors are reported here rather than thrown, so a failure while showing the first
            ' row does not stop dataSearch's loading loop.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]setDatail：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "プライベート処理"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' In the load sequence this runs before clsCommon.sysInitialize. It maximizes the form,
        ' hands the grid to clsCommon.dgvInitialize, and blocks row deletion in the grid so rows
        ' are removed only through btnDelete. It also shades columns 1 and 2, which hold
        ' SETTISYA_KBN and SETTISYA_ID, key parts the update never writes.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]subInit：開始", Nothing)

            ' 画面を最大化
            Me.WindowState = FormWindowState.Maximized
            ' グリッド
            clsCommon.dgvInitialize(dgvMain)
            ' 行の削除禁止
            dgvMain.AllowUserToDeleteRows = False
            ' コード準備
            dgvMain.Columns(1).DefaultCellStyle.BackColor = Color.LightGray
            dgvMain.Columns(2).DefaultCellStyle.BackColor = Color.LightGray
        Catch ex As Exception
            ' Errors are rethrown, so the load handler's Catch reports them and the remaining load
            ' steps are skipped.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]subInit：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' 全件検索処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub dataSearch()
        ' Loads every installer row that has a match in M_TDFK into the grid, in key order. Rows
        ' are appended to whatever the grid already holds, so any caller that reloads must clear
        ' the grid first, as btnDelete does.
        Using local_dbcomm As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]dataSearch：開始", Nothing)
                Dim local_dstSetti As DataSet
                Dim i As Integer
                local_dbcomm.Open(strDBFile)
                local_dstSetti = New DataSet
                ' Once settiSearch has run, strTableName is T_CODE_MASTER here; it only labels the
                ' DataTable inside this fresh DataSet.
                local_dbcomm.Fill(Me.CreateSQL_JksDataSelect(), local_dstSetti, strTableName)
                For i = 0 To local_dstSetti.Tables(strTableName).Rows.Count - 1
                    ' This call fixes the cell order: 0 TDFK_ID, 1 SETTISYA_KBN, 2 SETTISYA_ID, 3
                    ' SETTISYA_NAME, 4 DAIHYO_YAKU, 5 DAIHYO_NAME. Every cell index used elsewhere
                    ' in the form depends on it.
                    dgvMain.Rows.Add( _
                    local_dstSetti.Tables(strTableName).Rows(i)("TDFK_ID").ToString() _
                  , local_dstSetti.Tables(strTableName).Rows(i)("SETTISYA_KBN").ToString() _
                  , local_dstSetti.Tables(strTableName).Rows(i)("SETTISYA_ID").ToString() _
                  , local_dstSetti.Tables(strTableName).Rows(i)("SETTISYA_NAME").ToString() _
                  , local_dstSetti.Tables(strTableName).Rows(i)("DAIHYO_YAKU").ToString() _
                  , local_dstSetti.Tables(strTableName).Rows(i)("DAIHYO_NAME").ToString())
                    ' The first row becomes selected and is shown as soon as it is added, before
                    ' the remaining rows load. With an empty result, lngRowIdx keeps its previous
                    ' value while the controls are disabled below.
                    If i = 0 Then
                        ' 選択中の行データを設定
                        lngRowIdx = 0
                        '画面に設定
                        setDatail()
                    End If
                Next

                '表示データが無い場合、画面上のボタン、項目をロックする
                If dgvMain.Rows.Count = 0 Then
                    'ロック
                    FormControlEnabled(False)
                Else
                    '解除
                    FormControlEnabled(True)
                End If

            Catch ex As Exception
                clsCommon.subException(Me, ex)
            Finally
                local_dbcomm.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]dataSearch：終了", Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' 設置者区分情報取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub settiSearch()
        ' Setting strTableName here changes it for the whole form; later fills reuse the name only
        ' as a DataTable key.
        strTableName = "T_CODE_MASTER"

        Using local_dbcomm As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]courseSearch：開始", Nothing)

                local_dbcomm.Open(strDBFile)
                dstSetti = New DataSet
                local_dbcomm.Fill(Me.CreateSQL_SettiCodeSelect(), dstSetti, strTableName)
                ' The items are cleared, but aryIDSetti is only appended to. The two stay aligned
                ' because the load handler is the only caller.
                lstKubun.Items.Clear()
                Dim i As Integer
                For i = 0 To dstSetti.Tables(strTableName).Rows.Count - 1
                    ' Each item shows CODE_VALUE and CODE_NAME joined by a hyphen; for example,
                    ' value 1 with name X gives "1-X". The bare CODE_VALUE goes to aryIDSetti at
                    ' the same index for matching in setDatail.
                    lstKubun.Items.Add(dstSetti.Tables(strTableName).Rows(i)("CODE_VALUE").ToString() + "-" + dstSetti.Tables(strTableName).Rows(i)("CODE_NAME").ToString())
                    aryIDSetti.Add(dstSetti.Tables(strTableName).Rows(i)("CODE_VALUE").ToString())
                Next
                ' Close is reached only on success; on failure, the Using block still disposes the
                ' object.
                local_dbcomm.Close()
            Catch ex As Exception
                clsCommon.subException(Me, ex)
            Finally
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]courseSearch：終了", Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' フォームコントロールの使用可否を設定
    ''' </summary>
    ''' <param name="bolEnabled">使用可否(True：可 False:不可)</param>
    ''' <remarks></remarks>
    Private Sub FormControlEnabled(ByVal bolEnabled As Boolean)
        ' Switches the update and delete buttons and the three text boxes the update writes;
        ' lstKubun and txtSettisyaId are left as they are. dataSearch passes False when the grid
        ' is empty, so no write can start without a row.
        Try
            'LOG出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]FormControlEnabled：開始", Nothing)
            'ボタンコントロール
            btnUpdate.Enabled = bolEnabled
            'ボタンコントロール
            btnDelete.Enabled = bolEnabled
            'テキストボックスコントロール
            txtSettisyaName.Enabled = bolEnabled
            'テキストボックスコントロール
            txtDaihyoYaku.Enabled = bolEnabled
            'テキストボックスコントロール
            txtDaihyoName.Enabled = bolEnabled

        Catch ex As Exception
            Throw ex
        Finally
            'LOG出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]FormControlEnabled：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データチェック処理
    ''' </summary>
    ''' <returns>True：OK False：NG</returns>
    ''' <remarks></remarks>
    Private Function DataCheck() As Boolean

        ' Each editable field is limited to 60 through clsCommon.CheckByteCount, checked in screen
        ' order. The first failure shows MSG_006 with that field's label and limit, then returns
        ' False without checking the rest.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]DataCheck：開始", Nothing)

            '　設置者
            If clsCommon.CheckByteCount(txtSettisyaName.Text, 60) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "設置者名", "60バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            '' 代表者（役職、氏名） 
            If clsCommon.CheckByteCount(txtDaihyoYaku.Text, 60) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "代表者(役職)", "60バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If clsCommon.CheckByteCount(txtDaihyoName.Text, 60) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "代表者(氏名)", "60バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            ' An exception during checking counts as a failure and shows no message, so the update
            ' does not run.
            Return False
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]DataCheck：終了", Nothing)
        End Try

        ' Reached only when all three checks pass.
        Return True

    End Function

    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_JksDataSelect() As String
        ' The INNER JOIN drops installer rows whose TDFK_ID has no match in M_TDFK, so such rows
        ' are never shown or editable here. Ordering by the three key columns also sets the grid's
        ' row order.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_JksDataSelect：開始", Nothing)
            Dim strSql As New StringBuilder
            strSql.AppendLine("SELECT M.* ")
            strSql.AppendLine("FROM M_SCL_SETTISYA M")
            strSql.AppendLine("INNER JOIN M_TDFK T")
            strSql.AppendLine("      ON   M.TDFK_ID  = T.TDFK_ID")
            strSql.AppendLine("ORDER BY M.TDFK_ID , M.SETTISYA_KBN , M.SETTISYA_ID")
            Return strSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_JksDataSelect：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SettiCodeSelect() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SettiCodeSelect：開始", Nothing)
            Dim strSql As New StringBuilder
            strSql.AppendLine("SELECT * ")
            strSql.AppendLine("FROM  M_CODE ")
            ' Only code rows in this category are read. Ordering by CODE_VALUE fixes the list
            ' positions that setDatail's 1-based pick relies on.
            strSql.AppendLine("WHERE CATEGORY_NAME ='設置者区分'")
            strSql.AppendLine("ORDER BY CODE_VALUE")
            Return strSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SettiCodeSelect：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolSelect() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SchoolSelect：開始", Nothing)
            Dim strSql As New StringBuilder
            ' The count is aliased COUNT because btnDelete reads it by that column name.
            strSql.AppendLine(" SELECT COUNT(*) AS COUNT FROM M_SCHOOL")
            ' The key is read from cells 0 to 2 of the selected row. An out-of-range lngRowIdx
            ' throws, and the exception is rethrown to btnDelete's Catch.
            strSql.AppendLine(" WHERE   TDFK_ID       = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
            strSql.AppendLine(" AND     SETTISYA_KBN  = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(1).Value) & "'")
            strSql.AppendLine(" AND     SETTISYA_ID   = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(2).Value) & "'")
            Return strSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SchoolSelect：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' SQL文生成
    ''' </summary>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SclSettisyaDelete() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SclSettisyaDelete：開始", Nothing)
            Dim strSql As New StringBuilder
            ' This uses the same key cells and WHERE clause as the update and the school count, so
            ' all three statements address the same key.
            strSql.AppendLine(" DELETE FROM M_SCL_SETTISYA")
            strSql.AppendLine(" WHERE   TDFK_ID       = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(0).Value) & "'")
            strSql.AppendLine(" AND     SETTISYA_KBN  = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(1).Value) & "'")
            strSql.AppendLine(" AND     SETTISYA_ID   = '" & EscapeSqlText(dgvMain.Rows(lngRowIdx).Cells(2).Value) & "'")
            Return strSql.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMM030001][設置者マスタ]CreateSQL_SclSettisyaDelete：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' SQL文字列リテラル用にシングルクォートをエスケープ
    ''' </summary>
    ''' <param name="value">値</param>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Function EscapeSqlText(ByVal value As Object) As String
        ' Doubles each single quote so the value stays inside its quoted literal; for example,
        ' ab'c becomes ab''c. Convert.ToString turns Nothing into an empty string before the
        ' replace.
        Return Convert.ToString(value).Replace("'", "''")
    End Function
#End Region
End Class
