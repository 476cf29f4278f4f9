' Manages a grid of application rows backed by the in-memory DataSet dstData, whose five tables
' (T_JKSDAITYO_BASE, _SYUNYU, _STATE, _KASAN, _DETAIL) are linked only by a shared ROW_ID value.
' Search clears and reloads the tables. Insert, copy and delete edit them in memory, drawing new
' ROW_ID values from the form-level RowId counter. Decide runs the folder, state and parameter
' checks, writes to the database, reloads, locks editing and writes a CSV file. Copy and delete
' assume that grid row i shows BASE row i, so setDataGridView must be called after every change to
' the tables.
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDefine
Imports KSS3.clsLogCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsStringCommon
Imports KSS3.clsCsvCommon

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

#Region "定数"

#End Region

#Region "モジュール変数定義"

#End Region

#Region "コントロール"
#End Region


#Region "イベント"

    ''' <summary>
    ''' 検索ボタンクリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        ' All work is inside Try so any exception goes to subException, and Finally hides the
        ' progress bar and writes the end trace even when the user cancels.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDisp_Click：開始", Nothing)

            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel is the default button, so only an explicit OK reloads; on cancel the grid and
            ' tables stay untouched.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                'データグリッドクリア
                dgvRegister.Rows.Clear()
                ' Every table is emptied before the reload, so child rows from an earlier search
                ' cannot attach to new BASE rows that reuse the same ROW_ID values.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                ' Rows.Clear has already removed the rows, so AcceptChanges here just leaves the
                ' DataSet with no pending changes before DataSearch refills it.
                dstData.AcceptChanges()

                'データグリッドビュー表示
                DataSearch(dstData, False)

                'データグリッドビューにデータを設定する
                setDataGridView()
                '現在ページ表示モード設定（閲覧モードに設定）
                bDispFlg = False
                ' bDispFlg False puts the page in view mode, and dispParts(False) then hides the
                ' editing buttons and checkbox column; dispParts still shows btnClear and
                ' btnDecide at its end.
                setDisplayMode(bDispFlg)
                'ボタン制御
                dispParts(False)

                '月列の列固定
                dgvRegister.Columns(4).Frozen = True

                ' An empty BASE table after the search overrides dispParts: an information message
                ' is shown and decide and print are hidden, because there is nothing to save or
                ' print.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    btnDecide.Hide()
                    btnPrint.Hide()
                Else
                    ' Print is only made visible when the search returned at least one BASE row.
                    btnPrint.Show()
                End If
            Else
                '中止
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 確定ボタンクリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' ChkKoufuShinsei fills this ByRef when a conflicting record is found, and the text is
        ' then inserted into MSG_025.
        Dim strMsg As String = ""
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDecide_Click：開始", Nothing)

            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' As with search, nothing is checked or written unless the user answers OK to MSG_012.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                'CSVファイル出力用フォルダ存在チェック
                If funcCheckFolder(OutputPath) = False Then
                    ' Exit Sub inside Try still runs Finally, so the progress bar is hidden and
                    ' the end trace is written on every early exit below.
                    Exit Sub
                End If

                '整備更新処理開始チェック
                If ChkKoufuShinsei(strMsg) = False Then
                    ' The saving stops before chkParam or any database write when the state query
                    ' returns rows, and the user sees the returned text.
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_025", strMsg, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' When chkParam fails, the grid is rebuilt from dstData before exiting, so no
                ' insert and no CSV output happen.
                If Not chkParam() = True Then
                    'データグリッドビュー表示
                    setDataGridView()
                    'ステータスバー消去
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                ' btnClear is shown once validation passes, before the file name is built and the
                ' insert runs.
                btnClear.Show()

                'CSVファイル名取得(YYMMDD_HHNNSS_FFF)
                funcMakeCSVFileName(strCSVFileName)

                'フルパス
                strCSVFullFileName = strCSVFileName & "_A-1.csv"


                'データーベースに整備する
                If dataInsert() Then
                    'データセット
                    Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Slot 4 of arReportsParam receives iSinseiNo, and this is only reached after
                    ' dataInsert has returned True.
                    arReportsParam(4) = iSinseiNo

                    '整備処理後、再度画面を表示し直す
                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    ' After a successful save the tables are cleared and reloaded with
                    ' DataSearch(dstData, True), so the grid shows what the database now holds and
                    ' not the edited in-memory rows.
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                    dstData.AcceptChanges()
                    'データグリッドビュー表示
                    DataSearch(dstData, True)

                    'データグリッドビューにデータを設定する
                    setDataGridView()
                Else
                    ' When dataInsert fails, an error is shown and the method leaves before
                    ' buttons are hidden, intDicideFlg is set or the CSV is written, so the user
                    ' can correct the data and retry.
                    Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    'ステータスバー消去
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                ' After a save, every editing control is hidden, including the checkbox column (0)
                ' and column 1, so the saved rows cannot be selected for copy or delete.
                btnStore.Hide()
                btnDecide.Hide()
                btnDelete.Hide()
                btnCopy.Hide()
                btnIns.Hide()
                chkAll.Hide()
                dgvRegister.Columns(0).Visible = False
                dgvRegister.Columns(1).Visible = False

                ' intDicideFlg is set to 1 before csvFileOut runs.
                intDicideFlg = 1    '決定処理フラグを1に設定

                'CSVファイル出力処理開始
                csvFileOut()

                ' Print visibility follows the reloaded BASE table: shown when it has rows, hidden
                ' when the reload came back empty.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                    btnPrint.Show()
                Else
                    btnPrint.Hide()
                End If
            Else
                '中止
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDecide_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 新規ボタンクリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIns.Click
        ' Adds one blank application as a linked BASE and SYUNYU row pair; no rows are created in
        ' the other three tables.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnIns_Click：開始", Nothing)
            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim dtrData1 As DataRow
            Dim dtrData2 As DataRow


            ' NewRow gives rows with each table's schema, but they are not part of the tables
            ' until Rows.Add below.
            dtrData1 = dstData.Tables(T_JKSDAITYO_BASE).NewRow
            dtrData2 = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

            ' A new BASE row takes the form's course value together with fixed STATUS and
            ' CERTIFICATION_ID_FLG values; btnCopy sets STATUS to the same 2 on copied rows.
            dtrData1("COURSE") = _strSchoolCource
            ' 2012/12/04 修正 -------------------------------------------------------->>>>
            dtrData1("STATUS") = 2
            dtrData1("CERTIFICATION_ID_FLG") = 1
            ' 2012/12/04 修正 --------------------------------------------------------<<<<

            '2013/02/21 データの紐付けを再改修-- 開始 --------------->>>>
            RowId = RowId + 1
            ' RowId is incremented before use, so both new rows get a value not used before in
            ' this session; for example RowId 5 becomes 6 and both BASE and SYUNYU get ROW_ID 6.
            ' Copy and delete depend on this link.
            dtrData1("ROW_ID") = RowId
            dtrData2("ROW_ID") = RowId
            '2013/02/21 データの紐付けを再改修-- 終了 ---------------<<<<

            dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(dtrData1)
            ' BASE and SYUNYU get one row each in the same order, and grid row positions are taken
            ' from BASE order.
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(dtrData2)

            'ボタン
            btnClear.Show()
            ' Decide, copy and delete become usable now that at least one row exists.
            btnDecide.Show()
            btnCopy.Show()
            btnDelete.Show()

            ' After AcceptChanges the new rows have RowState Unchanged, not Added, so later code
            ' cannot tell them apart from loaded rows by row state.
            dstData.Tables(T_JKSDAITYO_BASE).AcceptChanges()
            dstData.Tables(T_JKSDAITYO_SYUNYU).AcceptChanges()

            'データグリッドビューにデータを設定する
            setDataGridView()

            '月列の列固定
            dgvRegister.Columns(4).Frozen = True
        Catch ex As Exception
            subException(Me, ex)
        Finally
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnIns_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 複写ボタンクリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click

        ' For each checked grid row, duplicates the BASE row and every child row that shares its
        ' ROW_ID under a fresh ROW_ID.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnCopy_Click：開始", Nothing)
            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim l As Integer
            Dim m As Integer
            Dim n As Integer
            Dim RowId_Key As Object
            Dim ds_tmp As DataSet
            Dim dr As DataRow()

            'チェックボックスの数分ループ
            For i = 0 To dgvRegister.Rows.Count - 1

                'チェックボックスにチェックが入っている場合
                If dgvRegister.Rows(i).Cells(0).Value = True Then

                    '2013/02/20 ローカルRowIdでデータセットを捜査する方式に改修-- 開始 --------------->>>>
                    RowId_Key = dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("ROW_ID")
                    ' Each checked row gets its own new ROW_ID; for example copying rows with
                    ' ROW_ID 3 and 4 while RowId is 6 produces copies with 7 and 8.
                    RowId = RowId + 1

                    ' The edits below are made on a full copy of the DataSet, so the source rows
                    ' keep their IDs and ROW_ID, and ImportRow then adds the changed copies to
                    ' dstData.
                    ds_tmp = dstData.Copy

                    ' BASE row i is read by grid index i, so grid and BASE order must match. The
                    ' grid is not refreshed inside the loop, so rows imported here are not visited
                    ' again.
                    dr = ds_tmp.Tables(T_JKSDAITYO_BASE).Select("ROW_ID=" & RowId_Key)
                    'データセットの行数分...通常は1だけど
                    For j = 0 To dr.Length - 1
                        '新規追加扱いにする
                        dr(j).Item("REGISTER_ID") = ""
                        ' The copy becomes a new application: REGISTER_ID and CERTIFICATION_ID are
                        ' blanked, it takes the new ROW_ID and STATUS becomes 2, as in btnIns.
                        dr(j).Item("CERTIFICATION_ID") = ""

                        dr(j).Item("ROW_ID") = RowId
                        dr(j).Item("STATUS") = 2
                        'データセットに追加
                        dstData.Tables(T_JKSDAITYO_BASE).ImportRow(dr(j))
                    Next

                    ' The SYUNYU rows for the source ROW_ID are copied the same way, with
                    ' CERTIFICATION_ID blanked and ROW_ID moved to the new value so they link to
                    ' the new BASE row.
                    dr = ds_tmp.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID=" & RowId_Key)
                    For k = 0 To dr.Length - 1
                        '新規追加扱いにする
                        dr(k).Item("CERTIFICATION_ID") = ""

                        dr(k).Item("ROW_ID") = RowId
                        'データセットに追加
                        dstData.Tables(T_JKSDAITYO_SYUNYU).ImportRow(dr(k))
                    Next

                    ' The DETAIL rows are copied in the same way; a table with no matching rows
                    ' adds nothing.
                    dr = ds_tmp.Tables(T_JKSDAITYO_DETAIL).Select("ROW_ID=" & RowId_Key)
                    For l = 0 To dr.Length - 1
                        '新規追加扱いにする
                        dr(l).Item("CERTIFICATION_ID") = ""

                        dr(l).Item("ROW_ID") = RowId
                        'データセットに追加
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dr(l))
                    Next

                    ' The STATE rows are copied in the same way.
                    dr = ds_tmp.Tables(T_JKSDAITYO_STATE).Select("ROW_ID=" & RowId_Key)
                    For m = 0 To dr.Length - 1
                        '新規追加扱いにする
                        dr(m).Item("CERTIFICATION_ID") = ""

                        dr(m).Item("ROW_ID") = RowId
                        'データセットに追加
                        dstData.Tables(T_JKSDAITYO_STATE).ImportRow(dr(m))

                    Next

                    ' The KASAN rows are copied last, in the same way. Setting chkAll.Checked to
                    ' False afterwards raises its CheckedChanged handler, which unchecks every
                    ' grid row if it was checked.
                    dr = ds_tmp.Tables(T_JKSDAITYO_KASAN).Select("ROW_ID=" & RowId_Key)
                    For n = 0 To dr.Length - 1
                        '新規追加扱いにする
                        dr(n).Item("CERTIFICATION_ID") = ""

                        dr(n).Item("ROW_ID") = RowId
                        'データセットに追加
                        dstData.Tables(T_JKSDAITYO_KASAN).ImportRow(dr(n))

                    Next
                    '2013/02/20 ローカルRowIdでデータセットを捜査する方式に改修-- 終了 ---------------<<<<
                End If
            Next

            '変更した場合はAcceptChanges必須ですよ!
            dstData.AcceptChanges()

            'すべてチェックボタンの解除
            chkAll.Checked = False

            'データグリッドビューにデータを設定する
            setDataGridView()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnCopy_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 削除ボタンクリック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDelete_Click：開始", Nothing)
            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim l As Integer
            Dim m As Integer
            Dim RowId_Key As Integer
            Dim intRowCnt As Integer

            ' All deletion is skipped on cancel, but the grid is still rebuilt and the button
            ' check below still runs.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'グリッドの最終行
                intRowCnt = dgvRegister.Rows.Count - 1

                'カウント数のシリアルNo
                RowId_Key = 0

                'データセットがある場合
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count > 0 Then

                    'データセットの行数分ループ
                    For i = dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 To 0 Step -1

                        'チェックボックスがチェックされていたら
                        If dgvRegister.Rows(i).Cells(0).Value = True Then

                            'データセットの行のROW_IDを求める
                            RowId_Key = dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("ROW_ID")

                            'データセットの明細数分ループ
                            If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Count > 0 Then
                                ' The child loops run backward and match on the ROW_ID just read
                                ' from BASE row i, marking every linked row as Deleted.
                                For j = dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(j)
                                        ' No row met here is in Deleted state, because
                                        ' AcceptChanges at the end of each outer pass removes the
                                        ' previous pass's deletions before the next reads Item.
                                        If .Item("ROW_ID") = RowId_Key Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            '受入れ児童数の場合、RowId_Keyと一致するデータだけ削除
                            If dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Item("ROW_ID") = RowId_Key Then
                                ' The outer loop also runs from the last BASE row to the first.
                                ' AcceptChanges after each pass removes row i, which does not
                                ' shift rows 0 to i-1, so they still line up with grid rows 0 to
                                ' i-1.
                                dstData.Tables(T_JKSDAITYO_BASE).Rows(i).Delete()
                            End If

                            'データセットの明細数分ループ
                            If dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Count > 0 Then
                                ' The linked DETAIL rows are removed in the same way.
                                For k = dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_DETAIL).Rows(k)
                                        If .Item("ROW_ID") = RowId_Key Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            'データセットの明細数分ループ
                            If dstData.Tables(T_JKSDAITYO_STATE).Rows.Count > 0 Then
                                ' The linked STATE rows are removed in the same way.
                                For l = dstData.Tables(T_JKSDAITYO_STATE).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_STATE).Rows(l)
                                        If .Item("ROW_ID") = RowId_Key Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            'データセットの明細数分ループ
                            If dstData.Tables(T_JKSDAITYO_KASAN).Rows.Count > 0 Then
                                ' The linked KASAN rows are removed in the same way.
                                For m = dstData.Tables(T_JKSDAITYO_KASAN).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_KASAN).Rows(m)
                                        If .Item("ROW_ID") = RowId_Key Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If
                            '2013/02/21 データの紐付けを再改修-- 終了 --<<<<

                        End If

                        '変更した場合はAcceptChanges必須ですよ!
                        dstData.AcceptChanges()
                    Next
                End If
            End If

            'データグリッドビューにデータを設定する
            setDataGridView()

            ' When no BASE rows remain, copy, delete and decide have nothing to act on and are
            ' hidden, and chkAll is cleared.
            If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                btnCopy.Hide()
                btnDelete.Hide()
                btnDecide.Hide()
                'すべてチェックボタンの解除
                chkAll.Checked = False
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnDelete_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' すべてチェックに変更
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]chkAll_CheckedChanged：開始", Nothing)
            'ステータスバー表示
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Checking or unchecking chkAll sets column 0 of every grid row to match. Copy and
            ' delete also trigger this handler by setting Checked to False.
            Dim idx As Long

            ' Only rows already in the grid are changed; rows added later start unchecked until
            ' the box is toggled again.
            If Me.chkAll.Checked = True Then
                For idx = 0 To Me.dgvRegister.Rows.Count() - 1
                    Me.dgvRegister.Rows(idx).Cells(0).Value = True
                Next
            Else
                For idx = 0 To Me.dgvRegister.Rows.Count() - 1
                    Me.dgvRegister.Rows(idx).Cells(0).Value = False
                Next
            End If

        Catch ex As Exception
            subException(Me, ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]chkAll_CheckedChanged：終了", Nothing)
            'ステータスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
        End Try
    End Sub

#End Region

#Region "イベント以外の関数・プロシージャ"

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]subInit：開始", Nothing)

            ' Sets up the form before first use: maximizes it, shows year and school labels,
            ' prepares the grid and sets the starting buttons and legend.
            Me.WindowState = FormWindowState.Maximized

            '処理対象年度
            lblTargetYear.Text = "処理対象年度：" & _strShoriNendo
            lblSchool.Text = "学校名称：" & _strSchoolName

            'データグリッドボックス初期化
            dgvInitialize(dgvRegister)


            'ボタン制御
            btnIns.Show()
            ' In the starting state only insert, restore and store are usable; decide, print, copy
            ' and delete wait for data.
            btnDecide.Hide()
            btnPrint.Hide()
            btnCopy.Hide()
            btnDelete.Hide()
            btnRestore.Show()
            btnStore.Show()

            '凡例の色と文字を設定
            row1.ForeColor = DEF_DGV_DCS_BACK_COLOR_LIST
            ' Each legend label gets the same fore and back colour, so it shows as a solid swatch
            ' matching a grid row colour.
            row1.BackColor = DEF_DGV_DCS_BACK_COLOR_LIST
            row1.BorderStyle = BorderStyle.FixedSingle
            row2.ForeColor = DGV_BACK_COLOR_WARNING
            row2.BackColor = DGV_BACK_COLOR_WARNING
            row2.BorderStyle = BorderStyle.FixedSingle
            row3.ForeColor = DGV_BACK_COLOR_TEMPORARY
            row3.BackColor = DGV_BACK_COLOR_TEMPORARY
            row3.BorderStyle = BorderStyle.FixedSingle
            row4.ForeColor = DGV_BACK_COLOR_ERROR
            row4.BackColor = DGV_BACK_COLOR_ERROR
            row4.BorderStyle = BorderStyle.FixedSingle

        Catch ex As Exception
            ' Errors go to the caller instead of being shown here.
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]subInit：終了", Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' ボタンの表示制御を行いします。
    ''' </summary>
    ''' <param name="bDispFlg">現在ページが編集モードの場合True</param>
    ''' <remarks></remarks>
    Private Sub dispParts(ByVal bDispFlg As Boolean)

        ' The parameter bDispFlg hides the form field of the same name, so only the passed value
        ' decides the layout.
        Try

            '閲覧モード
            If bDispFlg = False Then
                ' View mode hides store, clear, insert, copy, delete and chkAll, shows print, and
                ' shows only columns 1 and 3.
                btnStore.Hide()
                btnClear.Hide()

                btnIns.Hide()
                btnCopy.Hide()
                btnDelete.Hide()
                chkAll.Hide()
                btnPrint.Show()

                'データグリッドビュー列
                dgvRegister.Columns(0).Visible = False
                dgvRegister.Columns(1).Visible = True

                dgvRegister.Columns(2).Visible = False
                dgvRegister.Columns(3).Visible = True
            Else
                ' Edit mode is the reverse: the editing buttons and chkAll are shown, print is
                ' hidden, and columns 0, 1 and 2 are shown while column 3 is hidden.
                btnStore.Show()
                btnClear.Show()

                btnIns.Show()
                btnCopy.Show()
                btnDelete.Show()
                chkAll.Show()
                btnPrint.Hide()

                'データグリッドビュー列
                dgvRegister.Columns(0).Visible = True
                dgvRegister.Columns(1).Visible = True

                dgvRegister.Columns(2).Visible = True
                dgvRegister.Columns(3).Visible = False
            End If

            'ボタン制御
            btnRecoverCsvOut.Hide()
            ' These lines run after either branch, so btnClear and btnDecide always end up
            ' visible, even though view mode hid btnClear; callers hide them again when needed.
            btnClear.Show()
            btnDecide.Show()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the state query on the school database returns no rows; otherwise
    ''' puts text built from those rows into p_strMsg and returns False.
    ''' </summary>
    Private Function ChkKoufuShinsei(ByRef p_strMsg As String) As Boolean
        Dim bolRet As Boolean

        bolRet = False
        Using cmDB As New clsDBCommon
            Try

                ' The connection target comes from strSchoolFile.
                cmDB.Open(CStr(strSchoolFile))
                'データセットの取得
                Dim dsData As New DataTable

                Dim strSQL As String

                strSQL = CreateSQL_Search_StateManage_InKoufuShinsei()

                ' Fill loads the query result into a new DataTable.
                cmDB.Fill(strSQL, dsData)

                ' No matching rows means processing may continue. Exit Try jumps to Finally, so
                ' the connection is still closed.
                If dsData.Rows.Count = 0 Then
                    bolRet = True
                    Exit Try
                End If

                ' getOtherApplyMessage is called with False and builds the text from the rows
                ' found.
                p_strMsg = getOtherApplyMessage(dsData, False)
                bolRet = False

            Catch oExcept As Exception
                Throw oExcept
            Finally
                ' Close runs on success, early exit and exception, before Using disposes cmDB.
                cmDB.Close()
            End Try
        End Using
        Return bolRet
    End Function
#End Region

End Class
