' Loads applicant records and their related tables from a school database file into the shared
' DataSet dstData, shows one grid row per base record in dgvRegister, and removes checked
' applicants together with every related row carrying the same ROW_ID. DataSearch fills the tables
' first, and setDataGridView then rebuilds the grid from them, pairing base row i with income row
' i and reading limit values from drGendoMaster(0). Deletion depends on grid row i still matching
' base row i, which holds because the grid is rebuilt from the base table after every change.
' subInit and dispParts set which buttons and columns are visible for the editable and view-only
' modes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Resources

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region "定数"

    '区分判断用

    '受給資格_テーブル定数


#End Region

#Region "変数"


#End Region


    ''' <summary>
    ''' 「選択した履歴を削除」クリック時
    ''' </summary>
    ''' <remarks>データグリット内のチェック欄でチェックした申請者を
    ''' データグリットから削除する</remarks>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim iCntMax As Integer
        ' Holds the ROW_ID of the applicant being removed; every related table is matched against
        ' it.
        Dim lngTargetID As Integer = 0
        Dim i, Row, Selrow, colIndex, RowIndex, outRow As Integer

        ' Errors are reported through subException, and the Finally block always ends the progress
        ' display and writes the end log, so the indicator is cleared even when a deletion fails.
        Try
            '開始ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "btnDelete_Click" & "：開始")
            '処理中表示
            Call clsCommon.subProgress(Me, clsDefine.enmProgress.PROGRESS_START)

            '確認メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, , MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                '対象データ全選択
                iCntMax = dgvRegister.Rows.Count - 1

                lngTargetID = 0

                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count > 0 Then
                    ' Walks the base table from last row to first. Each pass ends with
                    ' AcceptChanges, which physically removes deleted rows; going backwards means
                    ' a removal only shifts indices above the current one, so the remaining lower
                    ' rows still line up with grid rows of the same index. Example: with 3 rows
                    ' and rows 0 and 2 checked, row 2 goes first, then row 0, and row 1 is
                    ' untouched.
                    For Row = dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 To 0 Step -1
                        'チェックを入れたデータをデータセットから消す
                        If dgvRegister.Rows(Row).Cells(0).Value = True Then
                            ' The checkbox read just above comes from grid row Row, which matches
                            ' base row Row because setDataGridView adds grid rows in base table
                            ' order and the grid is not rebuilt until the loop ends.
                            lngTargetID = dstData.Tables(T_JKSDAITYO_BASE).Rows(Row)("ROW_ID")
                            ' setDataGridView reads the income table by the same index as the base
                            ' table, so removing the matching row here keeps both tables aligned.
                            If dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Count > 0 Then
                                For Selrow = dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(Selrow)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            ' Delete marks the row as deleted, or removes it at
                                            ' once if it is still in Added state; the reverse loop
                                            ' tolerates either.
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            If dstData.Tables(T_JKSDAITYO_BASE).Rows(Row)("ROW_ID") = lngTargetID Then
                                dstData.Tables(T_JKSDAITYO_BASE).Rows(Row).Delete()
                            End If


                            ' The detail, state, addition, group and unit tables get the same
                            ' ROW_ID sweep, so no child row of the removed applicant is left
                            ' behind.
                            If dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Count > 0 Then
                                For colIndex = dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_DETAIL).Rows(colIndex)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If


                            If dstData.Tables(T_JKSDAITYO_STATE).Rows.Count > 0 Then
                                For RowIndex = dstData.Tables(T_JKSDAITYO_STATE).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_STATE).Rows(RowIndex)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If


                            If dstData.Tables(T_JKSDAITYO_KASAN).Rows.Count > 0 Then
                                For outRow = dstData.Tables(T_JKSDAITYO_KASAN).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_KASAN).Rows(outRow)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            If dstData.Tables(T_GROUP_INFO).Rows.Count > 0 Then
                                For i = dstData.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_GROUP_INFO).Rows(i)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If

                            If dstData.Tables(T_JKSDAITYO_UNITS).Rows.Count > 0 Then
                                For i = dstData.Tables(T_JKSDAITYO_UNITS).Rows.Count - 1 To 0 Step -1
                                    With dstData.Tables(T_JKSDAITYO_UNITS).Rows(i)
                                        If .Item("ROW_ID") = lngTargetID Then
                                            .Delete()
                                        End If
                                    End With
                                Next
                            End If


                        End If
                        ' Runs after each base row, checked or not. It drops the rows just marked
                        ' deleted, so the next pass's full scans of the child tables never read a
                        ' Deleted row, whose values would throw when accessed. It also clears
                        ' change tracking, so the removed rows no longer show as pending deletions
                        ' in dstData.
                        dstData.AcceptChanges()
                    Next
                End If
            End If

            'グリット再表示
            setDataGridView()

            '表示データがない場合
            If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                ' With no base rows left, the buttons that act on existing rows are hidden.
                btnCopy.Hide()
                btnDelete.Hide()
                btnDecide.Hide()
                ' Clearing chkAll raises its CheckedChanged handler, which then loops over the now
                ' empty grid.
                chkAll.Checked = False
            End If

        Catch ex As Exception
            '例外が発生した時の処理
            Call clsCommon.subException(Me, ex)
        Finally
            '処理中表示
            Call clsCommon.subProgress(Me, clsDefine.enmProgress.PROGRESS_END)

            '終了ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "btnDelete_Click" & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' チェックボックス全選択チェック時イベント
    ''' </summary>
    ''' <remarks>データグリッドのチェックボックスを全選択する</remarks>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Dim i As Long

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "chkAll_CheckedChanged" & "：開始")


            ' Column 0 is the checkbox column that setDataGridView fills with False;
            ' btnDelete_Click later reads it to pick the rows to remove.
            If chkAll.Checked = True Then
                '全選択時
                For i = 0 To dgvRegister.Rows.Count - 1
                    dgvRegister.Rows(i).Cells(0).Value = True
                Next i
            Else
                '全解除時
                For i = 0 To dgvRegister.Rows.Count - 1
                    dgvRegister.Rows(i).Cells(0).Value = False
                Next i
            End If
        Catch ex As Exception
            ' Errors are passed on rather than reported here, unlike btnDelete_Click, so whatever
            ' changed Checked receives them.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "chkAll_CheckedChanged" & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 画面の初期化を行う
    ''' </summary>
    ''' <remarks>Form_Load(初期処理の一環として呼ぶ)</remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "subInit" & "：開始")

            Me.WindowState = FormWindowState.Maximized
            ' Year and school name are read once from clsDefine here, so later changes to those
            ' values are not shown.
            Me.lblShoriNenndo.Text = "処理対象年度：" & clsDefine._strShoriNendo
            Me.lblSchoolName.Text = "学校名称：" & clsDefine._strSchoolName

            '一覧タイトル設定
            clsCommon.dgvInitialize(Me.dgvRegister)

            '必要なボタンのみテの表示
            Me.btnIns.Show()                                    '新規
            ' Buttons that act on grid rows start hidden; dispParts and btnDelete_Click change
            ' them later.
            Me.btnDecide.Hide()                                 '確定
            Me.btnPrint.Hide()                                  '印刷 
            Me.btnCopy.Hide()                                   '複写
            Me.btnDelete.Hide()                                 '選択した履歴を削除              
            Me.btnRestore.Show()                                '一時保存前に戻す
            Me.btnStore.Show()                                  '一時保存

            '必須入力色選択
            Me.row1.ForeColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            ' Fore and back colors are the same on each legend label, so any text on it does not
            ' show and only the color block stands for the row state: required, warning,
            ' calculated or error.
            Me.row1.BackColor = clsCommon.DEF_DGV_DCS_BACK_COLOR_LIST
            Me.row1.BorderStyle = BorderStyle.FixedSingle
            '警告色選択
            Me.row2.ForeColor = clsCommon.DGV_BACK_COLOR_WARNING
            Me.row2.BackColor = clsCommon.DGV_BACK_COLOR_WARNING
            Me.row2.BorderStyle = BorderStyle.FixedSingle
            '計算項目色選択
            Me.row3.ForeColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            Me.row3.BackColor = clsCommon.DGV_BACK_COLOR_TEMPORARY
            Me.row3.BorderStyle = BorderStyle.FixedSingle
            '入力エラー色選択
            Me.row4.ForeColor = clsCommon.DGV_BACK_COLOR_ERROR
            Me.row4.BackColor = clsCommon.DGV_BACK_COLOR_ERROR
            Me.row4.BorderStyle = BorderStyle.FixedSingle

            ' Column 3 is the blank column that setDataGridView fills with an empty string.
            dgvRegister.Columns(3).Visible = False

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "subInit" & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' パーツの表示非表示切り替え
    ''' </summary>
    ''' <remarks>表示データの状態により、パーツ(ボタン、チェックボックス)
    ''' の表示非表示を切り替える</remarks>
    Private Sub dispParts(ByVal bDispFlg As Boolean)
        Try
            ' False is the view-only mode for past results: editing buttons and the checkbox
            ' column are hidden and printing is offered.
            If bDispFlg = False Then
                '「過去実績を参照」の場合
                Me.btnStore.Hide()              '一時保存
                Me.btnClear.Hide()              '条件クリア
                Me.btnIns.Hide()                '新規申請
                Me.btnCopy.Hide()               '複写
                Me.btnDelete.Hide()             '選択した履歴を削除
                Me.chkAll.Hide()                '全て選択ＣＢ
                Me.btnPrint.Show()              '印刷
                ' Hiding column 0 removes the checkboxes, so no row can be marked for deletion in
                ' this mode.
                Me.dgvRegister.Columns(0).Visible = False
                Me.dgvRegister.Columns(1).Visible = True
                Me.dgvRegister.Columns(2).Visible = True
            Else
                Me.btnStore.Show()              '一時保存
                Me.btnClear.Show()              '条件クリア
                Me.btnIns.Show()                '新規申請
                Me.btnCopy.Show()               '複写
                Me.btnDelete.Show()             '選択した履歴を削除
                Me.chkAll.Show()                '全て選択ＣＢ
                Me.dgvRegister.Columns(0).Visible = True
                Me.dgvRegister.Columns(1).Visible = True
                Me.dgvRegister.Columns(2).Visible = True
                ' Column 5 holds CERTIFICATION_ID in the order setDataGridView adds values; it is
                ' hidden only in editable mode and left as it was in view-only mode.
                Me.dgvRegister.Columns(5).Visible = False
            End If

            Me.btnRecoverCsvOut.Hide()
            ' These lines run for both modes, so the clear button hidden above for view-only mode
            ' ends up visible anyway, and decide is always shown.
            Me.btnClear.Show()                  '条件クリア
            Me.btnDecide.Show()                 '確定

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' データグリットデータセット
    ''' </summary>
    ''' <remarks>検索ボタンを押された時、または初期表示にてデータグリッドに
    ''' 検索結果を表示する</remarks>
    Private Sub setDataGridView()
        Dim i As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "setGridDataView" & "：開始")

            'グリッドクリア
            dgvRegister.Rows.Clear()

            ' Scroll bars are switched off while rows are added and turned back on after the loop.
            dgvRegister.ScrollBars = ScrollBars.None

            'グリッド一覧設定
            For i = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                ' Values go in column order: checkbox False, two button captions, a blank, then
                ' base fields. Base row i is paired with income row i by position, so the income
                ' table must hold the same number of rows in the same order. UNIT_GENDO and
                ' YEAR_GENDO_UNITS come from drGendoMaster(0) and are the same on every row. The
                ' total column is built from the four guardian income fields.
                dgvRegister.Rows.Add(False, "編集", "単位情報", "", dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("REGISTER_ID").ToString(), dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("CERTIFICATION_ID").ToString(), dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("NAME").ToString(), dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("NAME_KANA").ToString(), clsCommon.cnvDateTime(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("BIRTHDAY").ToString), dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ADDRESS").ToString(), clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("COURSE").ToString), clsCommon.cnvDateYearMonth(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("APPLY_DAY").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("CREDIT_UNIT_FEES").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("CREDIT_REDUCE_FEES").ToString), clsCommon.convArbchar(drGendoMaster(0)("UNIT_GENDO").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("CREDIT_REGISTER_UNITS").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("PLAN_PAY_AMOUNT").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ZANKIKAN").ToString), clsCommon.convArbchar(drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ALL_UNITS").ToString), clsCommon.ConvCodeMaster(C_CATEGORY_SHINSEI_SHINAI_HITO, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("SHINSEI_SHINAI_FLG").ToString), clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_KAKUNIN").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_INCOME").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_INCOME_2").ToString), clsCommon.ConvCodeMaster(C_CATEGORY_SHOTOKU_KAKUNIN, dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_KAKUNIN").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_INCOME").ToString), clsCommon.convArbchar(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_INCOME_2").ToString), clsCommon.cnvMoneyArbcharTotal(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_INCOME").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_1_INCOME_2").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_INCOME").ToString(), dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("GUARDIAN_2_INCOME_2").ToString()), clsCommon.ConvSyotokuGendoName(dstData.Tables(T_JKSDAITYO_SYUNYU).Rows(i)("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource), dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("BIKOU").ToString)

                '行の色設定
                If IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("STATUS")) = False Then
                    ' Rows whose STATUS is null keep the default colors.
                    clsCommon.dgvChangeRowsColor(Me.dgvRegister, i, dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("STATUS"))
                End If

                ' RowId keeps the largest numeric ROW_ID seen; empty or non-numeric values are
                ' skipped. Example: with RowId at 4 and rows carrying 3, 7 and 5, it ends at 7. It
                ' is never lowered here, so it keeps its value after the highest row is deleted.
                If IsDBNull(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ROW_ID")) = False Then
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ROW_ID").ToString <> "" AndAlso IsNumeric(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ROW_ID").ToString) Then
                        If RowId < CInt(dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ROW_ID").ToString) Then
                            RowId = dstData.Tables(T_JKSDAITYO_BASE).Rows(i)("ROW_ID").ToString
                        End If
                    End If
                End If
            Next
            dgvRegister.ScrollBars = ScrollBars.Both
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]" & "setGridDataView" & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 検索処理を行う
    ''' </summary>
    Private Sub DataSearch(ByRef dstData As System.Data.DataSet, Optional ByVal bDisp As Boolean = False)
        Dim strSQL As String

        ' dstData here is the ByRef parameter, so the caller decides which DataSet is filled.
        Try
            ' Using disposes the clsDBCommon object even when a fill throws; Close is reached only
            ' on success.
            Using db As New clsDBCommon
                Try
                    ' Every query builder gets the same bDisp, so all seven tables are read for
                    ' the same mode, False by default.
                    Call db.Open(strSchoolFile)

                    '辞退者以外を抽出
                    Call db.Fill(CreateSQL_JksBaseSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_BASE))

                    ' The six related tables are queried only when the base query returned rows;
                    ' with no applicants they are left untouched.
                    If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count <> 0 Then
                        Call db.Fill(CreateSQL_JksSyuSinseiData_Search(bDisp), dstData.Tables(T_JKSDAITYO_SYUNYU))
                        Call db.Fill(Search_JksDaityo_State(bDisp), dstData.Tables(T_JKSDAITYO_STATE))
                        Call db.Fill(Search_JksDaityo_Kasan(bDisp), dstData.Tables(T_JKSDAITYO_KASAN))
                        Call db.Fill(Search_JksDaityo_Detail(bDisp), dstData.Tables(T_JKSDAITYO_DETAIL))
                        Call db.Fill(Search_GroupInfo(bDisp), dstData.Tables(T_GROUP_INFO))
                        Call db.Fill(Search_JyuTanni(bDisp), dstData.Tables(T_JKSDAITYO_UNITS))
                    End If
                    db.Close()

                Catch ex As Exception
                    Throw ex
                End Try
            End Using
            strSQL = Nothing
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
            ' The error is shown through subException and then rethrown, so the caller receives it
            ' as well and must handle it or stop its own work.
            Throw ex
        End Try
    End Sub

End Class
