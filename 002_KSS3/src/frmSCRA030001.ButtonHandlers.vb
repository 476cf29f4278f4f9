' Button and grid-click handlers for the unit-based eligibility application screen. They load,
' edit, copy, temporarily save and restore, confirm and preview the rows held in the shared
' DataSet dstData, whose seven tables are linked by ROW_ID. Disp loads saved data read-only with
' bDispFlg False. Restore loads temporarily stored work data for editing with bDispFlg True.
' Confirm runs a folder check, a duplicate-application check and chkParam before dataInsert, then
' reloads and writes the CSV. Each handler logs start and end, shows a progress bar that its
' Finally block hides, and passes exceptions to subException.
Imports KSS3.clsDefine
Imports KSS3.clsLogCommon
Imports KSS3.clsCommon
Imports KSS3.clsMsgCommon

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "定数/変数"
    'フォームID

    'テーブル名

    '自フォームで使用するデータテーブル

    '表示区分フラグ

    '対象児童ファイル格納パス

    '出力先パス

    'CSVファイル出力名称

    'CSVファイル出力名称

    '確定フラグ

    '設定のため

    'Reportオブジェクト
#End Region

#Region "【ボタン】プレビュー"
    ''' <summary>
    ''' Opens the report preview dialog with the report IDs, the report parameters and the current
    ''' display flag. After a successful confirm, arReportsParam(4) holds the application number set
    ''' in btnDecide_Click.
    ''' </summary>
    Private Sub btnPrint_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnPrint_Click：開始", Nothing)

            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The dialog is modal, so execution continues only after it closes, and it is disposed
            ' straight away.
            Dim frm As New frmCMFP010001(arReportID, arReportsParam, bDispFlg)
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            '終了処理
            '待機カーソル
            Cursor.Current = System.Windows.Forms.Cursors.Default
            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' Runs even when the preview throws, so the cursor and progress bar are always reset.
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnPrint_Click：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "【データグリッド】クリック"
    ''' <summary>
    ''' Acts on one cell click by column: column 0 toggles the selection checkbox, column 1 opens
    ''' the edit dialog, and column 2 opens a second dialog that is allowed only for some statuses.
    ''' </summary>
    Private Sub dgvRegister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnClose_Click：開始", Nothing)

            ' RowIndex is -1 for the header row, so each branch requires RowIndex >= 0 to ignore
            ' header clicks.
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
                '削除チェック
                If dgvRegister.Rows(e.RowIndex).Cells(0).Value = True Then
                    ' The checkbox value is flipped by hand, so one click changes True to False or
                    ' anything else to True; btnCopy_Click later reads this value.
                    dgvRegister.Rows(e.RowIndex).Cells(0).Value = False
                Else
                    dgvRegister.Rows(e.RowIndex).Cells(0).Value = True
                End If
            End If

            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                ' Grid row e.RowIndex is passed as a row index into dstData, so grid order must
                ' match the order of the base table.
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                Dim frm As New frmSCRA030002(dstData, e.RowIndex, bDispFlg, intDicideFlg)
                frm.ShowDialog()
                frm.Dispose()
                ' The dialog may change dstData, so the grid is rebuilt after it closes.
                setDataGridView()
                subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If

            If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
                ' Only STATUS 1 or 3 may open this dialog; for example, a row added by
                ' btnIns_Click has STATUS 2 and gets warning MSG_021 instead.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows(e.RowIndex)("STATUS") = 1 Or dstData.Tables(T_JKSDAITYO_BASE).Rows(e.RowIndex)("STATUS") = 3 Then
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                    Dim frm As New frmSCRA030003(dstData, e.RowIndex, bDispFlg)
                    frm.ShowDialog()
                    frm.Dispose()
                    ' Rebuilds the grid so changes made in the dialog show up.
                    setDataGridView()
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                Else
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_021"), MessageBoxIcon.Exclamation)
                End If

            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            '待機カーソル
            Cursor.Current = System.Windows.Forms.Cursors.Default
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnClose_Click：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "【ボタン】一時保存"
    ''' <summary>
    ''' Temporarily saves the edited rows after the user confirms MSG_022 and they pass chkWorkData.
    ''' </summary>
    Private Sub btnStore_Click(sender As System.Object, e As System.EventArgs) Handles btnStore.Click

        Try

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnStore_Click：開始", Nothing)

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_022"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel) = DialogResult.OK Then
                ' Hides the recovery CSV button as soon as the save is confirmed, before
                ' validation runs.
                btnRecoverCsvOut.Hide()
                ' Exit Sub inside Try still runs the Finally block, so the progress bar is hidden
                ' on this path too.
                If chkWorkData() = False Then Exit Sub
                If workDataInsert() = True Then
                    ' MSG_006 is shown only when workDataInsert reports success; a False result
                    ' gives no message here.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_006"), MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnStore_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "【ボタン】一時復元"
    ''' <summary>
    ''' Restores temporarily saved work data into dstData and switches the screen to editing.
    ''' </summary>
    Private Sub btnRestore_Click(sender As System.Object, e As System.EventArgs) Handles btnRestore.Click

        Try

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnRestore_Click：開始", Nothing)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            'メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_007"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel) = DialogResult.OK Then
                ' The grid is emptied first so no old rows remain if the restore finds nothing.
                dgvRegister.Rows.Clear()
                WorkDataSearch(dstData)
                dispParts(False)
                ' With no restored rows, the user is warned with MSG_008, and Confirm and Preview
                ' are hidden so they cannot act on an empty set.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008"), MessageBoxIcon.Exclamation)
                    btnDecide.Hide()
                    btnPrint.Hide()
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If
                'データグリッドに値を設定
                setDataGridView()

                ' Restored data is editable, so the editing buttons are shown and bDispFlg is set
                ' to True before setDisplayMode applies it.
                btnStore.Show()
                btnIns.Show()
                btnDelete.Show()
                btnCopy.Show()
                btnDecide.Show()
                bDispFlg = True
                setDisplayMode(bDispFlg)
                dispParts(True)
                btnRecoverCsvOut.Show()
                ' Freezing column 6 also freezes every column to its left, so these columns stay
                ' in view during horizontal scrolling.
                dgvRegister.Columns(6).Frozen = True
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnRestore_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "【ボタン】クリア"
    ''' <summary>
    ''' Discards everything on screen after the user confirms MSG_009.
    ''' </summary>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click

        Try

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnClear_Click：開始", Nothing)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            'メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_009"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel) = DialogResult.OK Then
                ' Empties every table that btnCopy_Click copies by ROW_ID, so no child rows are
                ' left without a base row.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                ' Commits the dataset so it carries no pending row changes after the clear.
                dstData.AcceptChanges()
                dgvRegister.Rows.Clear()
                chkAll.Checked = False
                btnCopy.Hide()
                btnDelete.Hide()
                btnPrint.Hide()
                btnDecide.Hide()
                btnRecoverCsvOut.Hide()
                ' Sets the same True value that Restore uses when it enables editing.
                bDispFlg = True
                setDisplayMode(bDispFlg)
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnClear_Click：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "【ボタン】表示"
    ''' <summary>
    ''' Reloads data for display after the user confirms MSG_010, always starting from empty tables
    ''' so rows are never appended twice.
    ''' </summary>
    Private Sub btnDisp_Click(sender As System.Object, e As System.EventArgs) Handles btnDisp.Click

        Try

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnDisp_Click：開始", Nothing)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            'メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_010"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel) = DialogResult.OK Then
                dgvRegister.Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                ' Commits the cleared state before DataSearch refills the tables.
                dstData.AcceptChanges()
                'データセット作成
                DataSearch(dstData, False)

                'データグリッドに値を設定
                setDataGridView()

                ' Displayed data is read-only, so bDispFlg is False and the editing parts are
                ' switched off.
                bDispFlg = False
                setDisplayMode(bDispFlg)
                dispParts(False)
                dgvRegister.Columns(6).Frozen = True
                ' Preview is offered only when at least one base row was loaded; otherwise MSG_011
                ' is shown and Confirm and Preview are hidden.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_011"), MessageBoxIcon.Information)
                    btnDecide.Hide()
                    btnPrint.Hide()
                Else
                    btnPrint.Show()
                End If
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnDisp_Click：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "【ボタン】確定"
    ''' <summary>
    ''' Confirms the application. The checks run in order (output folder, duplicate guardian
    ''' application, parameter check), and any failure stops before anything is written.
    ''' </summary>
    Private Sub btnDecide_Click(sender As System.Object, e As System.EventArgs) Handles btnDecide.Click

        ' Filled by ChkKoufuShinsei with details of conflicting applications and inserted into
        ' MSG_026.
        Dim p_strMsg As String = ""

        Try

            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnDecide_Click：開始", Nothing)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            'メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_012"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel) = DialogResult.OK Then
                ' funcCheckFolder must accept OutputPath, because csvFileOut later writes there.
                If Not funcCheckFolder(OutputPath) Then
                    Exit Sub
                End If

                '国府保護者が2重申請されていないかチェック
                If ChkKoufuShinsei(p_strMsg) = False Then
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_026", p_strMsg), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                'パラメータデータのチェック
                If Not chkParam() Then
                    ' When chkParam fails, the grid is redrawn from dstData before leaving.
                    setDataGridView()
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                ' ファイルパス名取得
                clsCsvCommon.funcMakeCSVFileName(strCSVFileName)
                ' The full file name is the generated base name plus a fixed suffix; a base name
                ' of "X" becomes "X_A-1-2.csv".
                strCSVFullFileName = strCSVFileName & "_A-1-2.csv"

                '登録処理
                If dataInsert() = True Then

                    ' After a successful insert the tables are cleared and reloaded with
                    ' DataSearch(dstData, True), so the grid shows the data as stored.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_013"), MessageBoxIcon.Information)

                    ' Stores the application number as a report parameter, so Preview reports on
                    ' this confirmed application.
                    arReportsParam(4) = iSinseiNo

                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                    dstData.Tables(T_GROUP_INFO).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                    dstData.AcceptChanges()
                    'データセット作成
                    DataSearch(dstData, True)

                    'データグリッドに値を設定
                    setDataGridView()
                Else
                    ' On insert failure, MSG_014 is shown and the screen stays editable, because
                    ' the hiding below is skipped.
                    funcShowMsgErr(GetMessage(FRM_ID, "MSG_014"), MessageBoxIcon.Error)
                    subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                    Exit Sub
                End If

                ' Once confirmed, all editing controls are hidden, along with the checkbox column
                ' and the two dialog columns 0 to 2, so no further edits or dialogs can start from
                ' the grid.
                btnStore.Hide()
                btnDecide.Hide()
                btnDelete.Hide()
                btnCopy.Hide()
                btnIns.Hide()
                chkAll.Hide()
                btnRecoverCsvOut.Hide()
                dgvRegister.Columns(0).Visible = False
                dgvRegister.Columns(1).Visible = False
                dgvRegister.Columns(2).Visible = False
                ' Records the confirmed state; this flag is what the column 1 click passes to
                ' frmSCRA030002.
                intDicideFlg = 1

                '確定済みデータをCSVに出力する
                csvFileOut()

                ' Preview is shown only when the reload returned rows.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                    btnPrint.Show()
                Else
                    btnPrint.Hide()
                End If
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnDecide_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the query built by CreateSQL_Search_StateManage_InKoufuShinsei finds no
    ''' rows in the school database. Otherwise it returns False and sets p_strMsg from the found
    ''' rows through getOtherApplyMessage.
    ''' </summary>
    Private Function ChkKoufuShinsei(ByRef p_strMsg As String) As Boolean
        Dim rtn As Boolean = False
        ' Using disposes the connection object even when an exception is rethrown, and the Finally
        ' block closes it first.
        Using _db As New clsDBCommon()
            Try

                ' ｵｰﾌﾟﾝ
                _db.Open(strSchoolFile)
                Dim dt As New DataTable
                _db.Fill(CreateSQL_Search_StateManage_InKoufuShinsei, dt)
                ' No matching rows means no double application. Exit Try leaves through Finally,
                ' so the connection is still closed.
                If dt.Rows.Count = 0 Then
                    rtn = True
                    Exit Try
                End If
                ' The rows found are turned into the text that the caller shows in MSG_026.
                p_strMsg = getOtherApplyMessage(dt, False)

                rtn = False

            Catch ex As Exception
                ''例外発生時
                Throw ex

            Finally
                ' クローズ
                _db.Close()

            End Try

        End Using
        ' rtn starts as False, so any path that does not reach the empty-result branch reports a
        ' conflict.
        Return rtn
    End Function

#End Region

#Region "【ボタン】行追加"
    ''' <summary>
    ''' Appends one blank application: one base row and one income row that share a new ROW_ID.
    ''' </summary>
    Private Sub btnIns_Click(sender As System.Object, e As System.EventArgs) Handles btnIns.Click

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnIns_Click：開始", Nothing)

            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Only the base and income tables get rows here; the other ROW_ID-linked tables get
            ' none for a new entry.
            Dim dRow1 As DataRow = dstData.Tables(T_JKSDAITYO_BASE).NewRow
            Dim dRow2 As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

            dRow1("COURSE") = _strSchoolCource
            ' New rows start at STATUS 2, which the column 2 click rejects, so the second dialog
            ' stays closed for them.
            dRow1("STATUS") = 2
            dRow1("CERTIFICATION_ID_FLG") = 1
            ' RowId is the form-wide counter for ROW_ID, so a new value never clashes with rows
            ' added earlier; for example, RowId 4 gives both new rows ROW_ID 5.
            RowId = RowId + 1
            dRow1("ROW_ID") = RowId
            dRow2("ROW_ID") = RowId
            dRow1("CREDIT_REGISTER_UNITS") = "0"
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(dRow1)
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(dRow2)

            btnClear.Show()
            btnDecide.Show()
            btnCopy.Show()
            btnDelete.Show()

            ' AcceptChanges marks the new rows Unchanged, as the other handlers do after changing
            ' dstData.
            dstData.Tables(T_JKSDAITYO_BASE).AcceptChanges()
            dstData.Tables(T_JKSDAITYO_SYUNYU).AcceptChanges()
            'データグリッドに値を設定
            setDataGridView()

            ' Re-freezes up to column 6 after the grid is rebuilt, as Disp and Restore do.
            dgvRegister.Columns(6).Frozen = True

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            '終了処理
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnIns_Click：終了", Nothing)
        End Try

    End Sub
#End Region

#Region "【ボタン】行コピー"
    ''' <summary>
    ''' Duplicates every checked grid row, together with all its child rows in the seven
    ''' ROW_ID-linked tables, under a new ROW_ID.
    ''' </summary>
    Private Sub btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy.Click

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnCopy_Click：開始", Nothing)

            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim intCnt As Integer
            Dim intRowId As Integer

            ' The loop bound is read once, and the grid is not rebuilt until after the loop, so
            ' the copies added during it are not visited again.
            For intCnt = 0 To dgvRegister.Rows.Count - 1
                '行が選択されているか
                If dgvRegister.Rows(intCnt).Cells(0).Value = True Then
                    Dim RowSeq As Object
                    ' Reads the base row at the same index as the grid row, which assumes the grid
                    ' lists base rows in table order.
                    RowSeq = dstData.Tables(T_JKSDAITYO_BASE).Rows(intCnt)("ROW_ID")
                    RowId = RowId + 1
                    Dim dstCopy As DataSet
                    ' A fresh copy of the dataset is taken for each selected row. The found rows
                    ' can then be edited before ImportRow without changing the originals in
                    ' dstData.
                    dstCopy = dstData.Copy()
                    Dim sRowDataBase() As DataRow
                    'テーブルの検索を行う
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_BASE).Select("ROW_ID=" & RowSeq)
                    '検索結果をループにて処理を行う
                    Dim idxRow As Integer
                    For idxRow = 0 To sRowDataBase.Length - 1
                        ' Copies lose their IDs and get STATUS 2, so they count as new entries;
                        ' for example, ROW_ID 3 copied when RowId is 5 becomes ROW_ID 6.
                        sRowDataBase(idxRow).Item("REGISTER_ID") = ""
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        sRowDataBase(idxRow).Item("STATUS") = 2
                        dstData.Tables(T_JKSDAITYO_BASE).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    ' Each linked table is handled the same way: its rows for the old ROW_ID are
                    ' re-keyed to the new one with CERTIFICATION_ID blanked, then imported.
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_SYUNYU).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_DETAIL).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_STATE).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_STATE).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_KASAN).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_KASAN).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    sRowDataBase = dstCopy.Tables(T_GROUP_INFO).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_GROUP_INFO).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                    sRowDataBase = dstCopy.Tables(T_JKSDAITYO_UNITS).Select("ROW_ID=" & RowSeq)
                    For idxRow = 0 To sRowDataBase.Length - 1
                        sRowDataBase(idxRow).Item("CERTIFICATION_ID") = ""
                        sRowDataBase(idxRow).Item("ROW_ID") = RowId
                        dstData.Tables(T_JKSDAITYO_UNITS).ImportRow(sRowDataBase(idxRow))
                    Next idxRow
                End If
            Next intCnt
            ' Commits all imported rows, then unticks the select-all box and rebuilds the grid.
            dstData.AcceptChanges()
            chkAll.Checked = False
            setDataGridView()

        Catch ex As Exception
            '例外が発生した時の処理
            subException(Me, ex)
        Finally
            'プログレスバー
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            '終了処理
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請(単位制)]btnCopy_Click：終了", Nothing)
        End Try

    End Sub
#End Region

End Class
