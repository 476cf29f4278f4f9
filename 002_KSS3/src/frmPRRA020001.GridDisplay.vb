' Drives the list screen for unit-based eligibility review, which is built from the form-level
' DataSet dstData. The display and CSV-import buttons each ask for confirmation, empty the grid
' and the same seven tables, then refill dstData from a search or from the newest matching CSV
' file. setDataGridView turns the base and income tables into grid rows, one grid row per base
' row. The edit link opens a modal detail form on the shared dataset and then rebuilds the grid.
' The print and decide buttons are shown or hidden by each path's outcome.
Imports System.IO
Imports System.Data.SQLite
Imports ComInterface


Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

#Region "定数定義"
#End Region

#Region "変数定義"

#End Region

#Region "コントロール"
#End Region

#Region " 表示ボタン "

    ''' <summary>
    ''' Runs only when the user answers OK to MSG_007; on Cancel nothing is cleared, and the Finally
    ''' block still hides the progress bar.
    ''' </summary>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnDisp_Click：開始")

            'プログレスバーの表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim res As DialogResult = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            If res = System.Windows.Forms.DialogResult.OK Then
                'データのクリア
                dgvRegister.Rows.Clear()
                ' The same seven tables are emptied here and in the CSV import, so both load paths
                ' start from empty tables.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                ' Called after the clears so the dataset has no pending changes before DataSearch
                ' fills it.
                dstData.AcceptChanges()

                ' setDataGridView must run after the search and status steps because it reads the
                ' tables they fill.
                DataSearch(dstData, False)
                'ステータスの設定
                setStatus()

                'データグリッドへの情報設定
                setDataGridView()


                bDispFlg = False

                dispParts(False)

                ' An empty base table after the search means no applicants matched, so the user is
                ' warned and printing is hidden; otherwise printing is offered.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    btnPrint.Hide()
                Else
                    btnPrint.Show()
                End If
                ' The decide button is hidden on both branches; only a successful CSV import shows
                ' it.
                btnDecide.Hide()

            End If
        Catch ex As Exception
            'エラーハンドリング
            clsCommon.subException(Me, ex)
        Finally
            'プログレスバーの非表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnDisp_Click：終了")
        End Try
    End Sub

#End Region

#Region "データグリッドへの情報設定"
    ''' <summary>
    ''' Rebuilds every grid row from dstData, so it can be called again after any change to the
    ''' tables.
    ''' </summary>
    Private Sub setDataGridView()

        Dim approvalStatus As String

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]setGridDataView：開始")

            approvalStatus = ""

            ' Clearing first makes each grid row index equal the base-table row index it came
            ' from; the row colouring and the edit form's row argument depend on this.
            dgvRegister.Rows.Clear()

            'ちらつき防止処理：スクロールバーをサイズ変更で自動的に表示されないようにする
            dgvRegister.ScrollBars = ScrollBars.None
            With dstData.Tables(T_JKSDAITYO_BASE)
                ' The income table and drGendoMaster(0) are read with the same index and row 0
                ' respectively, so the income table must hold at least as many rows as the base
                ' table, in the same order.
                For row = 0 To CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows.Count) - 1
                    ' The effective status is SHINSEIINFO_SETVALUE when it is not null, else
                    ' CERTIFICATE_STATUS. For example, SETVALUE null and CERTIFICATE_STATUS "2"
                    ' puts the certification ID in the third column, while SETVALUE "1" leaves it
                    ' blank even if CERTIFICATE_STATUS is "2".
                    If IIf(IsDBNull(.Rows(row)("SHINSEIINFO_SETVALUE")), .Rows(row)("CERTIFICATE_STATUS"), .Rows(row)("SHINSEIINFO_SETVALUE")) = "2" Then
                        approvalStatus = .Rows(row)("CERTIFICATION_ID").ToString()
                    Else
                        approvalStatus = ""
                    End If

                    ' Column 0 is the "編集" link read by the click handler. The status column
                    ' converts the same effective status through the code master. The limit
                    ' columns take drGendoMaster's first row and so repeat on every row. The total
                    ' column sums the four guardian income strings. Any row whose STATUS is not
                    ' null is then recoloured by that code.
                    dgvRegister.Rows.Add("編集",
                                         .Rows(row)("CERTIFICATION_ID").ToString(),
                                         approvalStatus,
                                         .Rows(row)("NAME").ToString(),
                                         .Rows(row)("NAME_KANA").ToString(),
                                         clsCommon.ConvCodeMaster("認定可否", IIf(IsDBNull(.Rows(row)("SHINSEIINFO_SETVALUE")), .Rows(row)("CERTIFICATE_STATUS").ToString(), .Rows(row)("SHINSEIINFO_SETVALUE").ToString())),
                                         .Rows(row)("REASON").ToString(),
                                         clsCommon.cnvDateTime(.Rows(row)("BIRTHDAY").ToString()),
                                         .Rows(row)("ADDRESS").ToString(),
                                         clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, .Rows(row)("COURSE").ToString()),
                                         clsCommon.cnvDateYearMonth(.Rows(row)("APPLY_DAY").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("CREDIT_UNIT_FEES").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("CREDIT_REDUCE_FEES").ToString()),
                                         clsCommon.convArbchar(drGendoMaster(0)("UNIT_GENDO").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("CREDIT_REGISTER_UNITS").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("PLAN_PAY_AMOUNT").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("ZANKIKAN").ToString()),
                                         clsCommon.convArbchar(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString()),
                                         clsCommon.convArbchar(.Rows(row)("ALL_UNITS").ToString()),
                                         clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("SHINSEI_SHINAI_FLG").ToString()),
                                         clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_1_KAKUNIN").ToString()),
                                         clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_1_INCOME").ToString()),
                                         clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_1_INCOME_2").ToString()),
                                         clsCommon.ConvCodeMaster(C_CATEGORY_INCOME, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_2_KAKUNIN").ToString()),
                                         clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_2_INCOME").ToString()),
                                         clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_2_INCOME_2").ToString()),
                                         clsCommon.cnvMoneyArbcharTotal(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_1_INCOME").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_1_INCOME_2").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_2_INCOME").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("GUARDIAN_2_INCOME_2").ToString()),
                                         clsCommon.ConvSyotokuGendoName(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(row)("KASAN_KBN").ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource),
                                         .Rows(row)("BIKOU").ToString()
                                         )

                    'データグリッドの変更色反映　
                    If Not IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(row).Item("STATUS")) Then
                        'データグリッドの変更色反映　
                        clsCommon.dgvChangeRowsColor(dgvRegister, row, CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(row).Item("STATUS")))
                    End If
                Next


                'ちらつき防止処理：スクロールバーをサイズ変更で自動的に表示されないようにする
                dgvRegister.ScrollBars = ScrollBars.Both
            End With
        Catch ex As Exception
            ' An exception here ends the loop early, so the grid keeps only the rows added so far
            ' and the scroll bars stay off.
            clsCommon.subException(Me, ex)
        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]setGridDataView：終了")
        End Try
    End Sub

#End Region

#Region " データグリッドビュー「編集」リンク押下 "

    ''' <summary>
    ''' Opens the detail form for the clicked row and reloads the grid when that form closes.
    ''' </summary>
    Private Sub dgvRegister_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Try

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]dgvRegister_CellContentClick：開始")

            ' Only column 0, the edit link, reacts; a row index below zero is a header click and
            ' is ignored.
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
                'プログレスバーの表示
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

                ' The detail form gets the same dstData object and the grid row index, which
                ' equals the base-table row index because of how setDataGridView builds the grid.
                Dim _frmPRRA020002 As New frmPRRA020002(dstData, e.RowIndex)
                _frmPRRA020002.ShowDialog()
                _frmPRRA020002.Dispose()

                ' Rebuilding after the modal form closes shows any changes that form made to the
                ' shared tables.
                setDataGridView()
                'プログレスバーの非表示
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If

        Catch ex As Exception
            'エラーハンドリング
            clsCommon.subException(Me, ex)
        Finally
            'マウスカーソルを元に戻す
            Cursor.Current = Cursors.Default
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]dgvRegister_CellContentClick：終了")
        End Try
    End Sub

#End Region

#Region " CSV取込ボタン押下 "
    ''' <summary>
    ''' Loads the newest qualification-application CSV into dstData after the user confirms MSG_002,
    ''' and shows the decide button only when the load succeeds.
    ''' </summary>
    Private Sub btnCsvIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnCsvIn_Click：開始")

            'プログレスバーの表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' On Cancel the grid and tables stay as they are.
            Dim res As DialogResult = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            If res = System.Windows.Forms.DialogResult.OK Then
                'データグリッドビューの内容をクリア
                dgvRegister.Rows.Clear()
                'データセットの内容をクリア
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                ' Unlike the display path, no AcceptChanges follows these clears.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()

                Dim strName As String = "" '取得ファイル名(作業用)
                Dim GetFileNames As New ArrayList()  'ファイル格納配列
                Dim GetFileDates As New ArrayList()  'ファイル変更日時格納配列
                Dim strPath As String

                '対象フォルダ存在チェック
                strPath = Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請")
                ' Both the input folder and its "99_取込済みCSV" subfolder must exist; if either is
                ' missing the handler hides both buttons and exits, and the Finally block still
                ' runs.
                If clsCommon.funcCheckFolder(strPath) = False Then
                    btnDecide.Hide()
                    btnPrint.Hide()
                    Exit Sub
                End If

                '出力先フォルダの存在チェック
                If clsCommon.funcCheckFolder(Path.Combine(strPath, "99_取込済みCSV")) = False Then
                    btnDecide.Hide()
                    btnPrint.Hide()
                    Exit Sub
                End If

                '対象ファイルの存在チェック
                clsCsvCommon.funcMakeCSVFileName(strName)
                ' Keeps the first 15 characters of the generated name and adds a wildcard and the
                ' "_A-1-2.csv" suffix as the search pattern. Substring throws if the generated
                ' name is shorter than 15 characters, and the Catch block then reports the error.
                strName = strName.Substring(0, 15) & "*_A-1-2.csv"
                ' Replaces the pattern with the path returned for the newest match, which the next
                ' check tests on disk.
                strName = clsCommon.getLatestFilePath(strPath, strName)

                ' No matching file means nothing to import, so the user is warned with MSG_003 and
                ' both buttons stay hidden.
                If System.IO.File.Exists(strName) = False Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    btnDecide.Hide()
                    btnPrint.Hide()
                    Exit Sub
                End If

                'CSVファイルの内容を読み込む
                If setCsv2DSet() = True Then
                    ' The decide button appears only after setCsv2DSet reports success; on failure
                    ' it is hidden and MSG_005 is shown.
                    btnDecide.Show()
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004"), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                Else
                    btnDecide.Hide()
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

                ' Printing is hidden after every import attempt, so the user must press display
                ' again to print.
                btnPrint.Hide()
            End If
        Catch ex As Exception
            'エラーハンドリング
            clsCommon.subException(Me, ex)
        Finally
            'プログレスバーの非表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]btnCsvIn_Click：終了")
        End Try
    End Sub


#End Region


End Class
