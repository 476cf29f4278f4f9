' Event handlers for a form that lists applicants in a grid, with a second table of income records
' per applicant. Users can load the list from the database or from a CSV file, edit or delete
' checked rows, register the result and export it to CSV. Every handler works on the shared
' dataset g_dstData, which holds the T_SHINSEIINFO, T_JKSDAITYO_BASE and T_JKSDAITYO_SYUNYU
' tables, and on the display mode g_intDispMode. A loading step fills the dataset first.
' setDataGridView then rebuilds dgvRegister from it, and setDisplayMode applies the mode to the
' controls. Each handler shows a progress indicator and writes start and end trace logs.
Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
    '   定数
    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
    ' フォームID
    '*****************************************************************************
    '   DataGridView用の定数定義
    '*****************************************************************************

    ' コードマスターより参照する用の定数

    '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
    '   変数
    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
    ' データセット
    ' モード
    ' 学校ファイルパス
    ' CSVファイル名
    ' 申請No
    ' レポート印刷用パラメータ格納領域

    '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
    '   ロードイベント
    '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
    '''******************************************************************************
    ''' <概要>表示ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        ' The Finally block runs even when the user cancels with Exit Sub inside this Try. So the
        ' progress indicator is always hidden and the end log is always written.
        Try
            ' Start-of-handler trace log. It pairs with the end log in Finally, so each click
            ' leaves exactly one start/end pair.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDisp_Click：開始", Nothing)

            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Holds the confirmation result. Button2 (Cancel) is the default button, so pressing
            ' Enter does not start the reload.
            Dim intAnswer As Integer

            '　登録するよろしいですか？
            intAnswer = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Any answer other than OK returns before anything is cleared, so the current grid and
            ' dataset stay as they were.
            If intAnswer <> DialogResult.OK Then
                ' Leaves the method through Finally, which hides the progress indicator shown
                ' above.
                Exit Sub
            End If
            ' データグリッドをクリア
            dgvRegister.Rows.Clear()
            ' Empties every table so DataSearch fills fresh tables instead of appending to the
            ' previous results.
            g_dstData.Clear()
            ' Commits the cleared state so no pending row changes from the earlier load remain in
            ' the dataset.
            g_dstData.AcceptChanges()

            '表示モードをデータ作成中にする
            g_intDispMode = C_DispMode.MOD

            ' 画面出力用データの検索
            ' Daitaiテーブル　又　【申請しない人（希望しない人）】の必須フィールドのみを取得
            DataSearch(g_dstData, g_intDispMode, "")

            ' Walks each loaded applicant row and stores its status code, which setDataGridView
            ' later turns into a row colour.
            Dim drSchReturn As DataRow
            ' データグリッド上の４列目のステータス欄に
            'その人が申請中（犠牲テーブルに生徒申請テーブルに存在している）人か、
            '申請実績（収入状況（実績）テーブルに保護者年収が挿入されている）がある人か、
            '申請未実施の人かを返しています。
            For Each drSchReturn In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' DataCheck works from the certification ID alone. Its result goes into
                ' DGV_STATUS, and setDataGridView overrides it with 4 when SHINSEI_EXISTS_STATUS
                ' is "1".
                drSchReturn("DGV_STATUS") = DataCheck(CStr(drSchReturn("CERTIFICATION_ID")))
            Next

            ' グリッドデータセット
            setDataGridView()

            ' データが0件のとき
            If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                ' 対象データ
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' 表示モードを「処理無し」
                g_intDispMode = enDispMode.eDefault
            End If

            ' 表示モード設定（処理前）
            setDisplayMode(g_intDispMode)

        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    '''******************************************************************************
    ''' <概要>登録ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click

        ' Declared outside Try. It is passed to ChkKoufuShinsei and then used as the first
        ' parameter of MSG_029 when that check fails.
        Dim strMsg As String = ""
        ' The Finally block hides progress and logs the end on every path, including each early
        ' Exit Sub below.
        Try
            ' Start-of-handler trace log for registration.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDecide_Click：開始", Nothing)

            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Asks for confirmation before registering; Cancel is the default button.
            Dim lntAnswer As Integer = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Any answer other than OK abandons registration with no data changed.
            If lntAnswer <> DialogResult.OK Then
                ' Returns through Finally.
                Exit Sub
            End If
            '府外申請だった場合（本人所得上限、承認機関作成上限を超えている）
            If ChkKoufuShinsei(strMsg) = False Then
                ' Shows the detail text collected by ChkKoufuShinsei inside the MSG_029 warning,
                ' then stops before any other check runs.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_029", strMsg, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' The ChkKoufuShinsei check runs before CheckDecideData, so a failure here skips
                ' the remaining validation and the insert.
                Exit Sub
            End If

            ' Second validation gate. When it returns False the method stops, and any message is
            ' left to CheckDecideData itself.
            If CheckDecideData() = False Then
                ' Nothing is inserted and the CSV name is not built.
                Exit Sub
            End If

            ' 戻り値ファイルパスをファイル名にセットする
            clsCsvCommon.funcMakeCSVFileName(g_strCSVFileName)
            ' The export name is the generated base name plus a fixed suffix. For example, a base
            ' of "X" gives "X_A-15.csv". The name is built before DataInsert is called.
            g_strCSVFullFileName = g_strCSVFileName & "_A-15.csv"

            '表示モードを更新中にする
            g_intDispMode = C_DispMode.UPD

            '登録処理
            If DataInsert() Then
                ' After a successful insert, slot 4 of the report parameter array receives
                ' g_intSinseiNo for later report printing.
                g_arReportsParam(4) = g_intSinseiNo

                ' Rebuilds the grid from g_dstData after the insert, so the grid shows whatever
                ' rows remain in T_SHINSEIINFO.
                setDataGridView()
            Else
                ' On a failed insert, shows MSG_011, hides progress at once, and resets the mode
                ' variable.
                clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' 進捗終了
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                ' The method returns before setDisplayMode on this path, so only the variable
                ' changes here; the controls keep their current state.
                g_intDispMode = enDispMode.eDefault
                ' Returns through Finally, which hides the progress indicator a second time and
                ' writes the end log.
                Exit Sub
            End If
            'データが残っていなければ処理選択に戻す
            If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                ' When no applicant rows are left, the screen goes back to the no-processing mode
                ' instead of staying in update mode.
                g_intDispMode = enDispMode.eDefault
            End If

            ' 表示モード設定（処理前）
            setDisplayMode(g_intDispMode)

        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDecide_Click：終了", Nothing)
        End Try
    End Sub


    '''******************************************************************************
    ''' <概要>検索ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Same structure as btnDisp_Click, but in INS mode, and it presets the guardian
        ' confirmation flags before the statuses are computed.
        Try
            ' Start-of-handler trace log for search.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnSearch_Click：開始", Nothing)

            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)


            ' Holds the confirmation result; Cancel is the default button.
            Dim intAnswer As Integer

            '　検索してもいいですか？
            intAnswer = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Cancelling returns before the grid or dataset is touched.
            If intAnswer <> DialogResult.OK Then
                ' Returns through Finally.
                Exit Sub
            End If

            'グリッドデータ検索
            '表示モードを検索中にする
            g_intDispMode = C_DispMode.INS


            ' データグリッドをクリア
            dgvRegister.Rows.Clear()
            ' Clears all tables so the search result replaces the previous data rather than being
            ' added to it.
            g_dstData.Clear()
            ' Commits the cleared state before DataSearch fills the tables again.
            g_dstData.AcceptChanges()
            ' 画面出力用データの検索
            ' Daitaiテーブルの必須フィールドのみを取得
            DataSearch(g_dstData, g_intDispMode, "")

            ' Walks each applicant. For each one it finds the matching base row and income row,
            ' sets the confirmation flags and computes the status.
            Dim drSchReturn As DataRow
            ' 登録データセット
            ' データグリッド上の４列目のステータス欄に
            'その人が申請中（犠牲テーブルに生徒申請テーブルに存在している）人か、
            '申請実績（収入状況（実績）テーブルに保護者年収が挿入されている）がある人か、
            '申請未実施の人かを返しています。
            For Each drSchReturn In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' The certification ID is the key shared by T_SHINSEIINFO, T_JKSDAITYO_BASE and
                ' T_JKSDAITYO_SYUNYU.
                Dim strCERTIFICATION_ID As String = CStr(drSchReturn("CERTIFICATION_ID"))
                ' Will hold the first T_JKSDAITYO_BASE row for this ID.
                Dim dr1 As DataRow = Nothing
                ' Will hold the first T_JKSDAITYO_SYUNYU row for this ID.
                Dim dr As DataRow = Nothing
                ' Linear scan that compares column 0, as text, with the ID. This relies on the
                ' certification ID being the first column of the base table. It stops at the first
                ' match.
                For Each drKihon As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                    If drKihon(0).ToString.Equals(strCERTIFICATION_ID) Then
                        dr1 = drKihon
                        Exit For
                    End If
                Next
                ' Same first-match scan over the income table. It also relies on the ID being in
                ' column 0.
                For Each drSyunyu As DataRow In g_dstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                    If drSyunyu(0).ToString.Equals(strCERTIFICATION_ID) Then
                        dr = drSyunyu
                        Exit For
                    End If
                Next
                ' Derives both guardian confirmation codes from the certificate status. Status "2"
                ' sets both to "1", and any other value sets both to "3". setDataGridView shows
                ' these codes through the C_CATEGORY_INCOME code master.
                If (dr1("CERTIFICATE_STATUS").ToString = "2") Then
                    dr("GUARDIAN_1_KAKUNIN") = "1"
                    dr("GUARDIAN_2_KAKUNIN") = "1"
                Else
                    dr("GUARDIAN_1_KAKUNIN") = "3"
                    dr("GUARDIAN_2_KAKUNIN") = "3"
                End If

                ' Status is computed after the flags are set, using the same ID that was used for
                ' the lookups.
                drSchReturn("DGV_STATUS") = DataCheck(strCERTIFICATION_ID)
            Next

            ' グリッドデータセット
            setDataGridView()

            ' データが0件のとき
            If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                ' 対象データ
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' 表示モードを「処理無し」
                g_intDispMode = enDispMode.eDefault
            End If

            ' 表示モード設定
            setDisplayMode(g_intDispMode)
        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnSearch_Click：終了", Nothing)
        End Try
    End Sub


    '''******************************************************************************
    ''' <概要>削除ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Holds the ID of the checked row currently being processed.
        Dim strCertificationId As String = ""
        ' Finally hides progress and writes the end log on every path.
        Try
            ' Start-of-handler trace log for deletion.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDelete_Click：開始", Nothing)

            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' With an empty grid nothing happens: no prompt, no redraw and no button change.
            If dgvRegister.Rows.Count > 0 Then
                ' Deletion runs only on OK. The grid is still redrawn afterwards even if the user
                ' cancels.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                    ' Loop variable for scanning the grid rows.
                    Dim row As System.Windows.Forms.DataGridViewRow

                    ' 全件走査して☑がついていた行のデータを削除
                    For Each row In dgvRegister.Rows
                        ' Only checked rows are handled. The grid is never modified inside this
                        ' loop; only dataset rows are deleted.
                        If CBool(row.Cells("CHECK_BOX").Value) = True Then
                            ' 認定ＩＤを取得
                            strCertificationId = CStr(row.Cells(3).Value)

                            ' Loop variable for scanning every table in the dataset.
                            Dim ary As DataTable
                            ' Every non-empty table in the dataset is filtered by
                            ' CERTIFICATION_ID. So each such table needs that column for the
                            ' Select filter to evaluate, and all records for the ID are removed
                            ' together.
                            For Each ary In g_dstData.Tables

                                ' Holds the rows that match the ID in the current table.
                                Dim arrSelect As DataRow()

                                ' Empty tables are skipped without filtering.
                                If ary.Rows.Count <> 0 Then
                                    ' Cell 3 holds the certification ID because setDataGridView
                                    ' adds the checkbox, the edit button and a blank column first.
                                    ' The ID is placed inside quotes in the filter.
                                    arrSelect = ary.Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                                    ' Marks each matching row in this table for deletion.
                                    For Each drSelect As DataRow In arrSelect
                                        ' Delete only marks the rows. They stay in the table until
                                        ' AcceptChanges.
                                        drSelect.Delete()
                                    Next
                                End If
                            Next
                        End If
                    Next
                    ' Commits the deletions so the marked rows are removed. Without this,
                    ' setDataGridView would meet deleted rows whose values cannot be read.
                    g_dstData.AcceptChanges()
                End If

                ' 画面の再表示を行う
                setDataGridView()
                ' Unchecks the select-all box. If it was checked, this raises
                ' chkAll_CheckedChanged, which clears every row checkbox in the rebuilt grid.
                chkAll.Checked = False

                ' Datagridの行が0件になったらボタン制御を行う
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                    ' When no applicants remain, the buttons are hidden directly. g_intDispMode
                    ' and setDisplayMode are left unchanged here.
                    btnDelete.Hide()
                    btnDecide.Hide()
                    btnCsvOut.Hide()
                    ' Returns through Finally.
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnDelete_Click：終了", Nothing)
        End Try
    End Sub


    '''******************************************************************************
    ''' <概要>DataGridView全選択チェックボックスのチェック状態を変更する</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAll.CheckedChanged
        ' Finally writes the end log on every path.
        Try
            ' Start-of-handler trace log for the select-all change.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]chkAll_CheckedChanged：開始", Nothing)

            ' Loop variable for the grid rows.
            Dim row As System.Windows.Forms.DataGridViewRow

            ' 全件走査してCHECK_BOXを全選択チェックボックスの状態とする
            For Each row In dgvRegister.Rows
                ' Copies the select-all state into every row's checkbox, so all rows end up with
                ' the same value.
                row.Cells("CHECK_BOX").Value = chkAll.Checked
            Next
        Catch ex As Exception
            ' Shows the error through the common exception handler.
            clsCommon.subException(Me, ex)
        Finally
            ' メソッド終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]chkAll_CheckedChanged：終了", Nothing)
        End Try
    End Sub

    '''******************************************************************************
    ''' <概要>CSV取込ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnCsvIn_Click(sender As Object, e As EventArgs) Handles btnCsvIn.Click
        ' The folder name is prefixed with "00_" and combined with the configured CSV input folder
        ' to form the import folder path.
        Dim strFolderName As String = "生徒情報"      ' 処理対象フォルダ名取得
        ' Finally hides progress and writes the end log on every path.
        Try
            ' Start-of-handler trace log for CSV import.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnCsvIn_Click：開始", Nothing)
            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Holds the confirmation result; Cancel is the default button.
            Dim intAnswer As Integer

            '　取り込んでもいいですか？
            intAnswer = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Cancelling returns before the grid or dataset is cleared.
            If intAnswer <> DialogResult.OK Then
                ' Returns through Finally.
                Exit Sub
            End If

            '表示モードをＣSV取込中にする
            g_intDispMode = C_DispMode.MOD_SUP

            ' グリッドビュー・データセットをクリア
            dgvRegister.Rows.Clear()
            ' Unlike the display and search handlers, no AcceptChanges call follows the Clear
            ' here. The tables are emptied before any folder or file checks, so a failed check
            ' below still leaves an empty grid.
            g_dstData.Clear()

            ' 初期化
            Dim strFullPath As String = ""
            ' Holds the import folder path.
            Dim strPath As String = ""                 ' フォルダ格納用

            ' 処理対象パス取得
            strPath = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "00_" & strFolderName)

            '対象フォルダの存在チェック
            If clsCommon.funcCheckFolder(strPath) = False Then
                ' 表示モードを処理無しにする
                g_intDispMode = enDispMode.eDefault
                ' The folder is missing, so the screen returns to the default mode. No message is
                ' shown by this method itself.
                setDisplayMode(g_intDispMode)
                ' Returns through Finally.
                Exit Sub
            End If
            '取込済みフォルダの存在チェック
            If (clsCommon.funcCheckFolder(System.IO.Path.Combine(strPath, "99_取込済みCSV"))) = False Then
                ' 表示モードを処理無しにする
                g_intDispMode = enDispMode.eDefault
                ' The "99_取込済みCSV" subfolder must also exist; otherwise the import is abandoned in
                ' the same way.
                setDisplayMode(g_intDispMode)
                ' Returns through Finally.
                Exit Sub
            End If

            '取込対象ファイル名の生成
            strFullPath = "syunyu.csv".ToString
            '取込対象ファイルパスの取得(SET)
            strFullPath = clsCommon.getLatestFilePath(strPath, strFullPath)

            ' ファイル存在チェック
            If System.IO.File.Exists(strFullPath) = False Then
                ' 対象ファイルがありません
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_024", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' getLatestFilePath picks the file for "syunyu.csv". When no such file exists, the
                ' user is warned and the screen goes back to the default mode.
                g_intDispMode = enDispMode.eDefault
                ' 表示モード設定
                setDisplayMode(g_intDispMode)
                ' Returns through Finally.
                Exit Sub
            End If

            ' CSV取込
            If setCsv2DSet(strFullPath) = True Then
                ' setCsv2DSet fills g_dstData from the file. The grid is rebuilt from it only on
                ' success.
                setDataGridView()
                ' 処理が終了しました
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_025", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' A successful import keeps the CSV-import mode.
                g_intDispMode = C_DispMode.MOD_SUP
            Else      ' CSV取込に失敗
                ' 取込が失敗しました
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_026", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' A failed import shows MSG_026 and resets to the default mode. The grid stays
                ' empty because it was cleared above.
                g_intDispMode = enDispMode.eDefault
            End If

            ' 表示モード設定
            setDisplayMode(g_intDispMode)

        Catch ex As System.Exception
            ' 異常終了
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub


    '''******************************************************************************
    ''' <概要>CSV出力ボタン選択処理更新完了を実行し選択時の処理を行う</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub btnCsvOut_Click(sender As Object, e As EventArgs) Handles btnCsvOut.Click
        ' Finally hides progress and writes the end log on every path.
        Try
            ' Start-of-handler trace log for CSV export.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnCsvOut_Click：開始", Nothing)
            ' 進捗開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            '　CSV出力しても良いですか？
            Dim intAnswer As Integer
            ' Confirms before writing; Cancel is the default button.
            intAnswer = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Any answer other than OK writes nothing.
            If intAnswer <> DialogResult.OK Then
                ' Returns through Finally.
                Exit Sub
            End If
            'CSV出力
            OutputCsvFileForCsvOut()

            ' 処理が終了しました
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' 進捗終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            'メソッド終了処理
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]btnCsvOut_Click：終了", Nothing)
        End Try
    End Sub
#Region "グリッドイベント処理"

    '''******************************************************************************
    ''' <概要>DataGridViewでチェックボックス列をON/OFFする</summary>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub dgvRegister_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        ' Unlike the other handlers, the start log is written before Try.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]dgvRegister_CellContentClick：開始", Nothing)
        Try
            ' Column 0 is the row checkbox. Its value is flipped here in code on each content
            ' click.
            If e.ColumnIndex = 0 Then
                ' A RowIndex of -1 means a header click, which is ignored in both branches.
                If e.RowIndex >= 0 Then
                    ' Any value other than True, including an unset cell, becomes True.
                    If dgvRegister.Rows(e.RowIndex).Cells(0).Value = True Then
                        ' A checked box becomes unchecked.
                        dgvRegister.Rows(e.RowIndex).Cells(0).Value = False
                    Else
                        ' An unchecked box becomes checked.
                        dgvRegister.Rows(e.RowIndex).Cells(0).Value = True
                    End If
                End If
            End If
            ' Column 1 holds the edit button.
            If e.ColumnIndex = 1 Then   ' 「編集」ボタン押下
                ' Header clicks are ignored.
                If e.RowIndex >= 0 Then
                    '--------------------------------------------------------------------------------------------
                    ' 進捗開始
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

                    ' The grid row index is passed as the data row index. This works because
                    ' setDataGridView adds one grid row per T_SHINSEIINFO row, in table order. The
                    ' Using block disposes the dialog after it closes.
                    Using frmEdit As New frmSCRA050002(g_dstData, g_dstCopy, e.RowIndex)

                        'frmEditの表示
                        frmEdit.ShowDialog()
                    End Using

                    ' データグリッドをセット
                    setDataGridView()
                    ' 進捗終了
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                End If
            End If
        Catch ex As Exception
            ' エラーが発生した場合はエラーメッセージを表示
            clsCommon.subException(Me, ex)
        Finally
            ' Resets the mouse cursor on every path through this handler.
            Cursor.Current = Cursors.Default
            'メソッド終了処理

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]dgvRegister_CellContentClick：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "プライベート関数"
    '******************************************************************************

    ' ''' <summary>初期表示処理を実行する</summary>
    ' ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub subInit()
        ' Errors are rethrown to the caller instead of being shown here.
        Try
            ' Start trace log for initialization.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]subInit：開始", Nothing)

            ' 最大化にする
            Me.WindowState = FormWindowState.Maximized

            ' Shows the processing year taken from the shared configuration.
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo           '処理対象年度
            ' Shows the school name taken from the shared configuration.
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName                  '学校名称

            ' DropDownList mode lets the user only pick listed status codes, not type free text.
            cmbCertificateStatus.DropDownStyle = ComboBoxStyle.DropDownList     ' 申請状況コードを初期化

            ' The form starts in the no-processing mode. setDisplayMode applies it at the end of
            ' this method.
            g_intDispMode = enDispMode.eDefault    '表示モードを処理無し　にする

            ' Each row1 to row4 control gets the same colour for text and background, so it shows
            ' as a solid colour swatch. The four swatches use the list, warning, temporary and
            ' error colour constants.
            row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            ' Background colour for the first swatch.
            row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            ' The border outlines the swatch.
            row1.BorderStyle = BorderStyle.FixedSingle
            ' Second swatch uses the warning colour.
            row2.ForeColor = clsCommon.DGV_BACK_COLOR_WARNING
            ' Background colour for the second swatch.
            row2.BackColor = clsCommon.DGV_BACK_COLOR_WARNING
            ' Border for the second swatch.
            row2.BorderStyle = BorderStyle.FixedSingle
            ' Third swatch uses the temporary colour.
            row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            ' Background colour for the third swatch.
            row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            ' Border for the third swatch.
            row3.BorderStyle = BorderStyle.FixedSingle
            ' Fourth swatch uses the error colour.
            row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            ' Background colour for the fourth swatch.
            row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            ' Border for the fourth swatch.
            row4.BorderStyle = BorderStyle.FixedSingle

            '申請状況コンボボックスの初期化
            InitCmbCertificateStatus()


            ' 表示モード設定（処理前）
            setDisplayMode(g_intDispMode)

        Catch ex As Exception
            ' Passes the error to the caller, which decides how to report it.
            Throw ex
        Finally
            ' メソッド終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]subInit：終了", Nothing)
        End Try

    End Sub

    '''******************************************************************************
    ''' <summary>データグリッドビューにデータセットを行う。</summary>
    '''******************************************************************************
    Private Sub setDataGridView()
        ' Grid index of the row just added, used to colour that row.
        Dim intRowCnt As Integer
        ' Matching base and income rows for the current applicant.
        Dim arrAry1, arrAry2 As DataRow()

        ' Errors are rethrown to the caller, whose own handler shows them.
        Try

            ' Start trace log for rebuilding the grid.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]setGridDataView：開始", Nothing)

            ' データグリッドビューをクリア
            dgvRegister.Rows.Clear()
            ' Scroll bars are turned off while rows are added and turned back on after the loop.
            dgvRegister.ScrollBars = ScrollBars.None

            ' Starts at -1 so the first increment gives 0, the index of the first row added. After
            ' three applicants it is 2, matching the third grid row.
            intRowCnt = -1
            ' One grid row is added per applicant row, in table order. The edit dialog relies on
            ' this order.
            For Each drRow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' Advanced before Add, so it always equals the index of the row being added.
                intRowCnt += 1
                ' 新規行設定
                arrAry1 = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drRow("CERTIFICATION_ID").ToString & "' ")
                ' When SERIAL_NUMBER is empty, income rows are matched by ID only. Otherwise the
                ' serial is added to the filter unquoted, for example "CERTIFICATION_ID = 'A1' AND
                ' SERIAL_NUMBER = 2", so it is compared as a number.
                If drRow("SERIAL_NUMBER").ToString.Equals(String.Empty) Then
                    ' Matches income rows by ID only.
                    arrAry2 = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & drRow("CERTIFICATION_ID").ToString & "' ")
                Else
                    ' Matches income rows by ID and serial number.
                    arrAry2 = g_dstData.Tables("T_JKSDAITYO_SYUNYU").Select("CERTIFICATION_ID = '" & drRow("CERTIFICATION_ID").ToString & "' AND SERIAL_NUMBER = " & drRow("SERIAL_NUMBER").ToString)
                End If

                ' グリッドに行を追加
                With Me.dgvRegister.Rows
                    ' Only the first match in each table is used, so each applicant needs at least
                    ' one base row and one income row, or indexing (0) throws. The column order is
                    ' checkbox, edit button, blank, then the ID at index 3, which deletion relies
                    ' on. The total column sums the four guardian income values.
                    .Add(New Object() {False,
                                       "編集", "",
                                       arrAry1(0)("CERTIFICATION_ID").ToString,
                                       clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, arrAry1(0)("CERTIFICATE_STATUS").ToString),
                                       arrAry1(0)("NAME").ToString,
                                       arrAry1(0)("NAME_KANA").ToString,
                                       clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, arrAry1(0)("COURSE").ToString),
                                       GetCreditFlagName(arrAry1(0)("CREDIT_FLAG").ToString),
                                       clsCommon.cnvDateYearMonth(arrAry1(0)("APPLY_DAY").ToString()),
                                       clsCommon.convArbchar(arrAry1(0)("FEES").ToString()),
                                       clsCommon.convArbchar(arrAry1(0)("REDUCE_AMOUNT").ToString()),
                                       clsCommon.convArbchar(arrAry1(0)("PLAN_BASE_AMOUNT").ToString()),
                                       clsCommon.convArbchar(arrAry1(0)("PLAN_ADD_AMOUNT").ToString()),
                                       clsCommon.convArbchar(arrAry1(0)("PLAN_PAY_AMOUNT").ToString()),
                                       arrAry1(0)("ZANKIKAN").ToString(),
                                       arrAry1(0)("ALL_UNITS").ToString(),
                                       clsCommon.cnvDateYearMonth(drRow("START_YM").ToString()),
                                       clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, arrAry2(0)("SHINSEI_SHINAI_FLG").ToString),
                                       clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, arrAry2(0)("GUARDIAN_1_KAKUNIN").ToString),
                                       clsCommon.convArbchar(arrAry2(0)("GUARDIAN_1_INCOME").ToString),
                                       clsCommon.convArbchar(arrAry2(0)("GUARDIAN_1_INCOME_2").ToString),
                                       clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, arrAry2(0)("GUARDIAN_2_KAKUNIN").ToString),
                                       clsCommon.convArbchar(arrAry2(0)("GUARDIAN_2_INCOME").ToString),
                                       clsCommon.convArbchar(arrAry2(0)("GUARDIAN_2_INCOME_2").ToString),
                                       clsCommon.cnvMoneyArbcharTotal(arrAry2(0)("GUARDIAN_1_INCOME").ToString(),
                                                                      arrAry2(0)("GUARDIAN_1_INCOME_2").ToString(),
                                                                      arrAry2(0)("GUARDIAN_2_INCOME").ToString(),
                                                                      arrAry2(0)("GUARDIAN_2_INCOME_2").ToString),
                                       clsCommon.ConvSyotokuGendoName(arrAry2(0)("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource),
                                       drRow("BIKOU").ToString
                                       })
                    ' A "1" in SHINSEI_EXISTS_STATUS overrides whatever DataCheck stored and sets
                    ' the status to 4 before colouring.
                    If drRow("SHINSEI_EXISTS_STATUS").ToString().Equals("1") Then
                        ' This writes back into the dataset row, so the override persists across
                        ' later rebuilds.
                        drRow("DGV_STATUS") = 4
                    End If

                    ' Rows whose status is DBNull keep the grid's default colouring.
                    If Not IsDBNull(drRow("DGV_STATUS")) Then
                        ' Colours the grid row at intRowCnt according to the status code.
                        clsCommon.dgvChangeRowsColor(dgvRegister, intRowCnt, drRow("DGV_STATUS"))
                    End If

                End With
            Next
            ' Scroll bars are restored once all rows are in place.
            dgvRegister.ScrollBars = ScrollBars.Both


        Catch ex As Exception
            ' Passes the error to the caller.
            Throw ex
        Finally
            ' メソッド終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][収入状況届出]setGridDataView：終了", Nothing)
        End Try
    End Sub

    '''******************************************************************************
    ''' <概要> 画面出力データの検索処理</summary>
    ''' <param name="pDstData">データセット </param>
    ''' <param name="pIntDisp">表示モード </param>
    ''' <returns>なし</returns>
    '''******************************************************************************
    Private Sub DataSearch(ByRef pDstData As DataSet, pIntDisp As Integer, Optional pStrCertificationIdList As String = "")
        ' Errors from opening the database or searching are passed on to the caller.
        Try

            ' DBオープン
            Using cls As New clsDBCommon
                ' The inner Try makes sure Close runs even when the search throws.
                Try
                    ' Opens the school database file in g_strSchoolFile. The overload below
                    ' receives the open connection object and fills pDstData according to the
                    ' display mode and the optional ID list; the callers in this file pass an
                    ' empty list.
                    cls.Open(g_strSchoolFile)
                    ' データ検索
                    DataSearch(cls, pDstData, pIntDisp, pStrCertificationIdList)

                Catch ex As Exception
                    ' エラーが発生した場合は呼び出し元へ送出
                    Throw ex

                Finally
                    ' DBクローズ
                    cls.Close()

                End Try

            End Using

        Catch ex As Exception
            ' エラーが発生した場合は呼び出し元へ送出
            Throw ex

        End Try
    End Sub

#End Region


End Class
