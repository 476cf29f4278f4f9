' Lets the user keep the list of study groups (name, units, start month, period, note) for one
' applicant of the credit-based application, and recalculates that applicant's amounts and monthly
' rows after each change. The form works on a copy of the caller's DataSet. The base-table row at
' dtIndex picks the applicant, and setDataGridView fills the three grids and caches that
' applicant's group rows. Add, update and delete edit those rows and then call CalcData1, which
' rebuilds the state, kasan, detail, unit and group rows and the totals. updateData copies seven
' tables back into the caller's DataSet; the reflect, back and next buttons run it, and back and
' next then move only onto base rows whose STATUS is 1 or 3, while the close button shuts the form
' without that copy.
Imports GrapeCity.ActiveReports.Base
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf

Public Class frmSCRA030003

#Region "定数宣言"
    Private Const FRM_ID As String = "frmSCRA030003"
    Private Const FRM_NAME As String = "受給資格申請(単位制) 単位情報"

    ''' <summary>
    ''' Category key handed to clsCommon.ConvCodeMaster in setDataGridView to turn the COURSE code
    ''' into the text shown in dgvEdit1.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"        '学校種別のカテゴリ名
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"      '所得確認のカテゴリ名
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CODE_2 As String = "2"                              '所得確認1）の保護者１の時に所得額項目必須にする為
    ''' <summary>
    ''' Table names inside the shared DataSet; updateData copies back exactly the seven listed here,
    ''' and the calculation methods rewrite the rows of these tables that belong to one ROW_ID.
    ''' </summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Working copy of the caller's DataSet; every edit and recalculation on this form lands here
    ''' first and reaches the caller only through updateData.
    ''' </summary>
    Dim dtSet As New DataSet
    ''' <summary>
    ''' Group rows of T_GROUP_INFO whose ROW_ID matches the applicant shown, rebuilt by each
    ''' setDataGridView call; add, update and delete search it, so a grid refresh must have filled
    ''' it before any of them runs.
    ''' </summary>
    Dim drRows() As DataRow
    ''' <summary>
    ''' Position of the shown applicant in T_JKSDAITYO_BASE; the same index is also used to read
    ''' T_JKSDAITYO_SYUNYU, so the two tables are taken to keep their rows in matching order.
    ''' </summary>
    Dim dtIndex As Integer
    ''' <summary>
    ''' Limit master rows for the session's school type and course; only the first row is read, for
    ''' MONTH_GENDO, UNIT_GENDO and YEAR_GENDO_UNITS.
    ''' </summary>
    Dim drGendoMaster() As DataRow
    ''' <summary>
    ''' Chooses in setDisplayMode which of the first two dgvEdit1 columns is visible.
    ''' </summary>
    Dim bdspFlg As Boolean
    ''' <summary>
    ''' MONTH_GENDO of the first master row kept as text and converted with CDec in the
    ''' calculations.
    ''' </summary>
    Dim strGendogaku As String = ""
    ''' <summary>
    ''' ROW_ID of the shown applicant, set by setDataGridView and written into each group row that
    ''' btnAdd creates.
    ''' </summary>
    Dim strRowId As String = ""
    ''' <summary>
    ''' This is the GROUP_ID of the group last entered in dgvEdit3, and it stays 0 until a row is
    ''' entered. Update and delete set it from the selected row first.
    ''' </summary>
    Dim intGroupId As Integer = 0
    ''' <summary>
    ''' The caller's own DataSet object, held by reference; updateData refills it from dtSet, which
    ''' is how the caller sees the result.
    ''' </summary>
    Dim dtSetDiside As New DataSet
#End Region

#Region "フォーム"
    ''' <summary>
    ''' Takes the caller's DataSet, the base-row index to show first and the column display flag.
    ''' The form edits a copy and writes back only through updateData, so the caller's data stays as
    ''' it was until then. Any failure here, such as an empty limit master result when row 0 is
    ''' read, is rethrown to the code creating the form.
    ''' </summary>
    Public Sub New(ByRef dstUser As DataSet, ByVal iRowIndex As Integer, ByVal bdispFlg As Boolean)

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]New：開始", Nothing)

            InitializeComponent()
            dtSetDiside = dstUser
            ' Copy duplicates schema and rows, so changes in dtSet do not show in the caller's
            ' DataSet until updateData runs.
            dtSet = dstUser.Copy()
            dtIndex = iRowIndex
            bdspFlg = bdispFlg
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString()
            '各画面項目、イベントの初期化
            Call subInit()
            Call setDisplayMode()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]New：終了", Nothing)
        End Try

    End Sub

#End Region

#Region "イベント"

    ''' <summary>
    ''' Fills the grids for the starting index and empties the input boxes, so no group is selected
    ''' when the form opens.
    ''' </summary>
    Private Sub frmSCRA030003_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]frmSCRA030003_Load：開始", Nothing)
            Call setDataGridView()
            TextBoxClear()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]frmSCRA030003_Load：終了", Nothing)
        End Try
    End Sub
    '戻るボタン
    Private Sub btnDecideBack_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideBack.Click
        Dim i As Integer
        Dim intOldIndex As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideBack_Click：開始", Nothing)
            Call subScreenProgress(Me, 1)
            '表示データの更新
            updateData()
            intOldIndex = dtIndex
            dtIndex -= 1

            ' The loop bounds are fixed on entry and dtIndex is decremented in step with i, so it
            ' always equals the row being tested; at index 0 the loop does not run and dtIndex is
            ' already -1.
            For i = dtIndex To 0 Step -1
                If dtSet.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS") = 1 Or dtSet.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS") = 3 Then
                    Exit For
                Else
                    dtIndex -= 1
                End If
            Next

            ' Exit Sub inside Try still runs the Finally block, so the progress state is reset in
            ' this case too.
            If dtIndex < 0 Then
                dtIndex = intOldIndex
                Exit Sub
            End If

            Call Me.setDataGridView()
            TextBoxClear()
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideBack_Click：終了", Nothing)
        End Try
    End Sub

    '次へボタン
    Private Sub btnDecideNext_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideNext.Click
        Dim i As Integer
        Dim intOldIndex As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideNext_Click：開始", Nothing)
            Call subScreenProgress(Me, 1)
            '表示データの更新
            updateData()
            intOldIndex = dtIndex
            dtIndex += 1

            For i = dtIndex To dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                If dtSet.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS") = 1 Or dtSet.Tables(T_JKSDAITYO_BASE).Rows(i).Item("STATUS") = 3 Then
                    Exit For
                Else
                    dtIndex += 1
                End If
            Next
            If dtIndex > dtSet.Tables(T_JKSDAITYO_BASE).Rows.Count - 1 Then
                dtIndex = intOldIndex
                Exit Sub
            End If
            Call Me.setDataGridView()
            TextBoxClear()
        Catch ex As Exception
            Throw ex
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideNext_Click：終了", Nothing)
        End Try
    End Sub
    ' 「反映」ボタンクリック時の処理
    Private Sub btnDecideEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnDecideEnd.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideEnd_Click：開始", Nothing)
            Call subScreenProgress(Me, 1)
            '表示データの更新
            updateData()
            Call subScreenProgress(Me, 2)      '無効のままのフォームは閉じない環境があるため先に戻す
            Me.Close()
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnDecideEnd_Click：終了", Nothing)
        End Try
    End Sub
    ' 「閉じる」ボタンクリック時の処理
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnClose_Click：開始", Nothing)

            ' Button2 is the default, so pressing Enter cancels; only an explicit OK closes the
            ' form.
            If funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnClose_Click：終了", Nothing)
        End Try
    End Sub
    '追加ボタン
    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        Dim intMaxGroupId As Integer = 0
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnAdd_Click：開始", Nothing)

            Call subScreenProgress(Me, 1)

            If Not DataCheck() Then
                Exit Sub
            End If

            If ContainsVbTabInTextControl(Me, False) Then
                Exit Sub
            End If

            Dim newRow As DataRow = dtSet.Tables(T_GROUP_INFO).NewRow()

            ' The new GROUP_ID is one above the largest among this applicant's groups, so ids are
            ' unique per applicant, not across the table. Example: existing ids 1 and 3 give 4;
            ' with no groups the maximum stays 0 and the first group gets 1.
            For i As Integer = 0 To drRows.Count - 1
                Dim iBufGroupid As Integer = Int32.Parse(drRows(i)("GROUP_ID"))
                If intMaxGroupId < iBufGroupid Then
                    intMaxGroupId = iBufGroupid
                End If
            Next

            ' CERTIFICATION_ID comes from dgvEdit1 cell 1, which holds the value whether or not
            ' setDisplayMode has hidden that column.
            newRow.Item("CERTIFICATION_ID") = dgvEdit1.Rows(0).Cells(1).Value
            newRow.Item("GROUP_ID") = intMaxGroupId + 1
            newRow.Item("GROUP_NAME") = txtGroupName.Text
            newRow.Item("UNITS") = txtTanniSuu.Text
            ' START_YM gets the raw text, which DataCheck has already accepted as a date; the
            ' update button parses it with Date.Parse instead.
            newRow.Item("START_YM") = txtKaisiNenngetu.Text
            newRow.Item("REGISTER_KIKAN") = txtRishuuKikan.Text
            newRow.Item("BIKOU") = txtBikou.Text
            ' Tying the row to the applicant's ROW_ID is what lets setDataGridView and CalcData1
            ' find it again.
            newRow.Item("ROW_ID") = strRowId

            dtSet.Tables(T_GROUP_INFO).Rows.Add(newRow)
            ' Commits the new row so it is Unchanged; the Delete calls in CalcData1 then only mark
            ' it until that method's own AcceptChanges.
            dtSet.Tables(T_GROUP_INFO).AcceptChanges()

            ' Recalculates with the certification id, which CalcData1 uses to find this
            ' applicant's group rows to replace and to stamp the rebuilt rows.
            CalcData1(dgvEdit1.Rows(0).Cells(1).Value)

            '表示データの更新
            Call Me.setDataGridView()

            TextBoxClear()

        Catch ex As Exception
            Throw ex
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnAdd_Click：終了", Nothing)
        End Try
    End Sub
    '変更ボタン
    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        Dim i As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnUpdate_Click：開始", Nothing)
            Call subScreenProgress(Me, 1)
            If dgvEdit3.SelectedRows.Count > 0 Then
                If Not DataCheck() Then
                    Exit Sub
                End If

                If ContainsVbTabInTextControl(Me, False) Then
                    Exit Sub
                End If

                If funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    ' intGroupId is taken from the selected row (Mono does not always raise CellEnter
                    ' for the click), and only the first group with that id is changed.
                    intGroupId = Int32.Parse(dgvEdit3.SelectedRows(0).Cells("GROUP_ID").Value)
                    ' Searching drRows limits the match to the shown applicant's groups, so the
                    ' same GROUP_ID under another applicant is never touched.
                    For i = 0 To drRows.Count - 1
                        If drRows(i)("GROUP_ID") = intGroupId Then
                            drRows(i)("GROUP_NAME") = txtGroupName.Text
                            drRows(i)("UNITS") = txtTanniSuu.Text
                            ' Date.Parse throws on text that is not a date, but DataCheck has
                            ' already rejected such text with IsDate.
                            drRows(i)("START_YM") = Date.Parse(txtKaisiNenngetu.Text)
                            drRows(i)("REGISTER_KIKAN") = txtRishuuKikan.Text
                            drRows(i)("BIKOU") = txtBikou.Text
                            Exit For
                        End If
                    Next

                    ' Rebuilds amounts and totals so the grid redraw below shows the values for
                    ' the changed group.
                    CalcData1(dgvEdit1.Rows(0).Cells(1).Value)

                    '表示データの更新
                    Call Me.setDataGridView()
                    TextBoxClear()
                End If
            Else
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "更新", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]btnUpdate_Click：終了", Nothing)
        End Try
    End Sub
    '削除ボタン
    Private Sub tbnDelete_Click(sender As System.Object, e As System.EventArgs) Handles tbnDelete.Click
        Dim i As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]tbnDelete_Click：開始", Nothing)
            Call subScreenProgress(Me, 1)
            If dgvEdit3.SelectedRows.Count > 0 Then
                If funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                    intGroupId = Int32.Parse(dgvEdit3.SelectedRows(0).Cells("GROUP_ID").Value)
                    For i = 0 To drRows.Count - 1

                        If drRows(i)("GROUP_ID") = intGroupId Then
                            ' Delete on a committed row only marks it; the row leaves the table at
                            ' the AcceptChanges that follows the loop.
                            drRows(i).Delete()
                            Exit For
                        End If
                    Next
                    ' AcceptChanges on the whole DataSet also commits any other pending edits in
                    ' dtSet.
                    dtSet.AcceptChanges()

                    ' If this was the applicant's last group, CalcData1 finds no group rows and
                    ' sets CREDIT_REGISTER_UNITS and CREDIT_REGISTER_KIKAN to empty strings.
                    CalcData1(dgvEdit1.Rows(0).Cells(1).Value)

                    '表示データの更新
                    Call Me.setDataGridView()
                    TextBoxClear()
                End If
            Else
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "削除", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            Call subScreenProgress(Me, 2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]tbnDelete_Click：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the row the user enters into the input boxes and records its GROUP_ID, so the update
    ''' button starts from the current values.
    ''' </summary>
    Private Sub dgvEdit3_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit3.CellEnter
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]dgvEdit3_CellEnter：開始", Nothing)

            ' Header cells report a negative row index.
            If e.RowIndex < 0 Then
                Exit Sub
            End If
            '行の追加中（値がまだ入っていない）は何もしない
            If dgvEdit3.Rows(e.RowIndex).Cells("GROUP_ID").Value Is Nothing Then Exit Sub

            With dgvEdit3.Rows(e.RowIndex)
                ' Cell positions follow the order setDataGridView adds values: 0 group name, 1
                ' units, 2 start month, 3 period, 6 note; cells 4 and 5 hold calculated values and
                ' are not loaded here.
                txtGroupName.Text = .Cells(0).Value
                txtTanniSuu.Text = .Cells(1).Value
                ' The grid shows the start month as year and month only, so it is re-parsed and
                ' written back as a full year/month/day text for DataCheck and Date.Parse.
                txtKaisiNenngetu.Text = Format(Date.Parse(.Cells(2).Value), "yyyy/MM/dd")

                txtRishuuKikan.Text = .Cells(3).Value
                txtBikou.Text = .Cells(6).Value
                intGroupId = Int32.Parse(.Cells("GROUP_ID").Value)
            End With

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]dgvEdit3_CellEnter：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' When focus leaves the start box, an entry of exactly eight digits in year-month-day order is
    ''' rewritten as the current culture's short date; any other text is left as typed for DataCheck
    ''' to judge.
    ''' </summary>
    Private Sub txtKaisiNenngetu_Leave(sender As Object, e As EventArgs) Handles txtKaisiNenngetu.Leave
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]txtKaisiNenngetu_TextChanged：開始", Nothing)
            Dim dtmKaishinengetu As DateTime
            If clsCommon.CheckSetValue(txtKaisiNenngetu.Text) Then

                If DateTime.TryParseExact(txtKaisiNenngetu.Text, "yyyyMMdd", System.Globalization.DateTimeFormatInfo.CurrentInfo, System.Globalization.DateTimeStyles.None, dtmKaishinengetu) Then
                    txtKaisiNenngetu.Text = dtmKaishinengetu.ToShortDateString()
                End If

            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]txtKaisiNenngetu_TextChanged：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "画面初期化"
    ''' <summary>
    ''' 各画面項目、イベントの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]subInit：開始", Nothing)
            '初期処理
            Call sysInitialize(Me)
            '画面タイトル表示
            Me.Text = FRM_NAME
            'システム共通アイコン設定
            Call getSystemIcon(Me)
            Me.MaximizeBox = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Call dgvInitialize(dgvEdit1, 1)
            Call dgvInitialize(dgvEdit2, 1)
            Call dgvInitialize(dgvEdit3, 3)
            '認定証認定状態一覧
            With dgvEdit1
                ' Columns 3 and 4 of dgvEdit1 are declared as date and integer so the year-month
                ' and month-count formats can apply.
                .Columns(3).ValueType = GetType(DateTime)
                .Columns(3).DefaultCellStyle.Format = "yyyy年MM月"
                .Columns(4).ValueType = GetType(Integer)
                .Columns(4).DefaultCellStyle.Format = "0月"
            End With
            '認定証認定状態一覧
            With dgvEdit3
                ' dgvEdit3 uses the same two formats for its start-month and period columns, 2 and
                ' 3.
                .Columns(2).ValueType = GetType(DateTime)
                .Columns(2).DefaultCellStyle.Format = "yyyy年MM月"
            End With
            With dgvEdit3
                .Columns(3).ValueType = GetType(Integer)
                .Columns(3).DefaultCellStyle.Format = "0月"
            End With
            ' Only the two summary grids are made read-only here.
            Call dgvReadOnly(dgvEdit1, True)
            Call dgvReadOnly(dgvEdit2, True)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]subInit：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "表示モード設定"
    ''' <summary>
    ''' 表示モード設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDisplayMode()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]setDisplayMode：開始", Nothing)

            ' With bdspFlg True the REGISTER_ID column is shown and CERTIFICATION_ID hidden; with
            ' False the reverse. Both values stay in the cells either way.
            If bdspFlg Then
                dgvEdit1.Columns(0).Visible = True
                dgvEdit1.Columns(1).Visible = False
            Else
                dgvEdit1.Columns(0).Visible = False
                dgvEdit1.Columns(1).Visible = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]setDisplayMode：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "表示データの作成"
    ''' <summary>
    ''' 表示データの更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        Dim i As Integer
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]setGridDataView：開始", Nothing)
            '一覧のクリア
            dgvEdit1.Rows.Clear()
            dgvEdit2.Rows.Clear()
            dgvEdit3.Rows.Clear()
            ' Scroll bars are switched off while rows are added and restored at the end.
            dgvEdit3.ScrollBars = ScrollBars.None

            With dgvEdit1
                ' One summary row: register id, certification id, course name, apply month,
                ' remaining period, registered units, the master's yearly unit limit and total
                ' units.
                .Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("REGISTER_ID").ToString, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CERTIFICATION_ID").ToString, clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("COURSE").ToString), clsCommon.cnvDateYearMonth(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("APPLY_DAY").ToString), clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ZANKIKAN").ToString), clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CREDIT_REGISTER_UNITS").ToString), clsCommon.convArbchar(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ALL_UNITS").ToString))
            End With

            With dgvEdit2
                ' Second summary row: name, fees, reduction, the master's unit limit, planned
                ' payment and the income-limit name for the KASAN_KBN found in T_JKSDAITYO_SYUNYU
                ' at the same index dtIndex.
                .Rows.Add(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("NAME").ToString, clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CREDIT_UNIT_FEES").ToString), clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CREDIT_REDUCE_FEES").ToString), clsCommon.convArbchar(drGendoMaster(0).Item("UNIT_GENDO").ToString), clsCommon.convArbchar(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_PAY_AMOUNT").ToString), clsCommon.ConvSyotokuGendoName(dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource))
            End With

            '再申請の場合にデータ参照のIDを取得、非生産の場合はそのまま
            strRowId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ROW_ID").ToString
            ' drRows is rebuilt here, so after every redraw it holds exactly the groups listed in
            ' dgvEdit3.
            drRows = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = '" & strRowId & "'")
            For i = 0 To drRows.Count - 1
                With dgvEdit3
                    ' The eighth value is GROUP_ID, read back by name as Cells("GROUP_ID") in the
                    ' handlers; CREDIT_REGISTER_UNITS and PLAN_BASE_AMOUNT come from the group
                    ' rows that CalcData1 imports.
                    .Rows.Add(drRows(i)("GROUP_NAME").ToString(), drRows(i)("UNITS").ToString(), clsCommon.cnvDateYearMonth(drRows(i)("START_YM").ToString()), drRows(i)("REGISTER_KIKAN").ToString(), clsCommon.convArbchar(drRows(i)("CREDIT_REGISTER_UNITS").ToString()), clsCommon.convArbcharDecimal(drRows(i)("PLAN_BASE_AMOUNT").ToString()), drRows(i)("BIKOU").ToString(), drRows(i)("GROUP_ID").ToString())
                End With
            Next

            ' Adding rows can select one; clearing it means update and delete need an explicit
            ' click.
            dgvEdit3.ClearSelection()
            dgvEdit3.ScrollBars = ScrollBars.Both
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]setGridDataView：終了", Nothing)
        End Try
    End Sub

    Private Sub updateDataRow()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]updateDataRow：開始", Nothing)
            dgvEdit3.ClearSelection()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]updateDataRow：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the input boxes and the dgvEdit3 selection after each load, add, update, delete or
    ''' move, so update and delete need a fresh row choice.
    ''' </summary>
    Private Sub TextBoxClear()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]TextBoxClear：開始", Nothing)
            dgvEdit3.ClearSelection()
            txtGroupName.Text = String.Empty
            txtTanniSuu.Text = String.Empty
            txtKaisiNenngetu.Text = String.Empty
            txtRishuuKikan.Text = String.Empty
            txtBikou.Text = String.Empty
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]TextBoxClear：終了", Nothing)
        End Try
    End Sub

#End Region
    '画面の表示文字をDataSetの更新
    Private Sub updateData()
        Try
            dtSetDiside.Clear()
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_BASE).Rows
                dtSetDiside.Tables(T_JKSDAITYO_BASE).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows
                dtSetDiside.Tables(T_JKSDAITYO_SYUNYU).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                dtSetDiside.Tables(T_JKSDAITYO_DETAIL).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                dtSetDiside.Tables(T_JKSDAITYO_KASAN).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                dtSetDiside.Tables(T_JKSDAITYO_STATE).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                dtSetDiside.Tables(T_JKSDAITYO_UNITS).ImportRow(dr)
            Next
            For Each dr As DataRow In dtSet.Tables(T_GROUP_INFO).Rows
                dtSetDiside.Tables(T_GROUP_INFO).ImportRow(dr)
            Next
            ' Committing leaves every imported row Unchanged in the caller's DataSet.
            dtSetDiside.AcceptChanges()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '単位制の単位入力データチェック
    Private Function DataCheck() As Boolean

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]DataCheck：開始", Nothing)
            If Not clsCommon.CheckSetValue(txtGroupName.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "グループ名", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' The limit is 20 bytes as counted by CheckByteCount, not 20 characters.
            If Not clsCommon.CheckByteCount(txtGroupName.Text, 20) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "グループ名", "20バイト以内", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            If Not clsCommon.CheckSetValue(txtTanniSuu.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "単位数", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If Not IsNumeric(txtTanniSuu.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "単位数", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' The message passes 1 and 999 as the allowed range; the period below uses 1 and 99
            ' the same way.
            If Not clsCommon.CheckNumRange(txtTanniSuu.Text, 1, 999) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "単位数", "1", "999"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            If Not clsCommon.CheckSetValue(txtKaisiNenngetu.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "開始年月", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' IsDate accepts any text convertible to a date, though the message names YYYYMMDD;
            ' eight-digit text has already been reformatted by the Leave handler when focus left
            ' the box.
            If Not IsDate(txtKaisiNenngetu.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "日付形式(YYYYMMDD)", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            If Not clsCommon.CheckSetValue(txtRishuuKikan.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "履修期間", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If Not IsNumeric(txtRishuuKikan.Text) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "履修期間", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If Not clsCommon.CheckNumRange(txtRishuuKikan.Text, 1, 99) Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "履修期間", "1", "99"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' The end date is derived by funcGetJukyuEndDate from DATE2, START_DT and ZANKIKAN. A
            ' START_DT that does not parse throws here, and DataCheck returns False through the
            ' Catch.
            Dim dtStart As DateTime = DateTime.Parse(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("START_DT"))
            Dim dtEnd As DateTime = clsCalcCommon.funcGetJukyuEndDate(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("DATE2").ToString(), dtStart, dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ZANKIKAN"))
            ' A bound equal to the default DateTime, which is what Nothing yields here, counts as
            ' unset and is skipped; only set bounds are enforced.
            If DateTime.Compare(clsDefine._dtGroupStartYmMin, Nothing) <> 0 AndAlso DateTime.Compare(DateTime.Parse(txtKaisiNenngetu.Text), clsDefine._dtGroupStartYmMin) < 0 Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", clsDefine._dtGroupStartYmMin, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If DateTime.Compare(clsDefine._dtGroupStartYmMax, Nothing) <> 0 AndAlso DateTime.Compare(DateTime.Parse(txtKaisiNenngetu.Text), clsDefine._dtGroupStartYmMax) > 0 Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", clsDefine._dtGroupStartYmMax, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            ' A start later than the applicant's end date is rejected; the end date itself is
            ' allowed.
            If DateTime.Compare(DateTime.Parse(txtKaisiNenngetu.Text), dtEnd) > 0 Then
                Call funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", dtEnd, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
        Catch ex As Exception
            Call subException(Me, ex)
            Return False
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]DataCheck：終了", Nothing)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Recalculates the shown applicant like CalcData1 but starts from START_DT: the kasan period
    ''' comes from funcStartKikan and funcEndKikan, the state is set to 1 up to the earlier end
    ''' chosen by funcCompEndKikan, groups are calculated from CREDIT_REGISTER_UNITS, and every
    ''' group row of the ROW_ID is replaced by the calculated ones. It writes only STATUS, incomes
    ''' and the three planned amounts, leaving the unit totals as they are.
    ''' </summary>
    Private Sub CalcData(ByVal strCertificationId As String)
        Dim dsCopy As DataSet
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]CalcData：開始", Nothing)
            Dim rowBase As DataRow

            Dim rowsSyunyu() As DataRow
            Dim strRowId As Object
            strRowId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ROW_ID")
            rowBase = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

            '収入情報、グループ情報のデーブルから今変わっていた行だけをDataSetに入れて、クローンする。
            rowsSyunyu = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & strRowId & "'")
            dsCopy = dtSet.Copy
            dsCopy.Tables(T_GROUP_INFO).Clear()
            Dim rowsGroupInfo() As DataRow
            Dim i As Integer
            rowsGroupInfo = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & strRowId)
            For i = 0 To rowsGroupInfo.Length - 1
                dsCopy.Tables(T_GROUP_INFO).ImportRow(rowsGroupInfo(i))
            Next

            '所得状態の設定
            If rowsSyunyu.Length <> 0 Then
                ' The flag check, income writes and STATUS change below address the income row by
                ' dtIndex, while the income values passed in come from the row found by ROW_ID.
                If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("SHINSEI_SHINAI_FLG").ToString <> "1" Then
                    '所得状態取得
                    Dim strShinseyiYM As String = String.Empty
                    ' The year-month passed on comes from START_DT; without a valid START_DT the
                    ' processing year followed by 04 is used, so processing year Y gives Y04.
                    If Not String.IsNullOrEmpty(rowBase("START_DT").ToString()) AndAlso IsDate(rowBase("START_DT").ToString()) Then
                        Dim dateApply As Date = rowBase("START_DT").ToString()
                        strShinseyiYM = dateApply.ToString("yyyyMM")
                    Else
                        strShinseyiYM = clsDefine._intShoriNendo.ToString & "04"
                    End If
                    Dim arrBuf As ArrayList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, _
                                                                             strShinseyiYM, rowsSyunyu(0)("GUARDIAN_1_KAKUNIN"), _
                                                                             rowsSyunyu(0)("GUARDIAN_1_INCOME"), rowsSyunyu(0)("GUARDIAN_1_INCOME_2"), _
                                                                             rowsSyunyu(0)("GUARDIAN_2_KAKUNIN"), _
                                                                             rowsSyunyu(0)("GUARDIAN_2_INCOME"), rowsSyunyu(0)("GUARDIAN_2_INCOME_2"), "1")
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME") = arrBuf(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2") = arrBuf(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME") = arrBuf(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2") = arrBuf(3).ToString
                    ' STATUS becomes 3 when the recalculated income class differs from the stored
                    ' KASAN_KBN and 1 when it matches; a row flagged not to apply skips the income
                    ' calculation and gets 1.
                    If Not dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString = arrBuf(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
                End If

                Dim hshState As Hashtable
                Dim hshPrevState As Hashtable
                Dim hshKasan As Hashtable
                Dim decFees As Decimal
                Dim decReduce As Decimal
                Dim decLimit As Decimal
                Dim dtGroup As DataTable
                Dim dtUnit As DataTable
                Dim dtUnitDetail As DataTable
                Dim datStart As Date
                Dim datEnd As Date
                Dim datCalcEnd As Date
                Dim datKasanStart As Date
                Dim datKasanEnd As Date
                Dim intZankikan As Integer
                Dim rowCurrent As DataRow
                Dim rowState As DataRow
                Dim rowKasan As DataRow
                Dim rowDetail As DataRow
                Dim rowUnit As DataRow
                Dim rowGroup As DataRow
                Dim j As Integer

                '該当行の未反映の削除（状態区分、加算区分、明細区分更新）
                '該当行を削除する、更新DataSetからも該当削除行削除
                hshPrevState = New Hashtable
                datStart = CDate(rowBase.Item("START_DT"))
                intZankikan = CInt(rowBase.Item("ZANKIKAN"))

                ' ZANKIKAN 12 puts datEnd 11 months after datStart, so the state range spans 12
                ' months counting both ends.
                datEnd = DateAdd(DateInterval.Month, intZankikan - 1, datStart)
                hshState = clsCalcCommon.funcMakeJKSDaityoState(datStart, datEnd, "0")

                datKasanStart = CDate(clsCommon.funcStartKikan(CDate(rowBase.Item("START_DT"))))
                datKasanEnd = CDate(clsCommon.funcEndKikan(CDate(rowBase.Item("START_DT"))))
                datCalcEnd = clsCommon.funcCompEndKikan(datEnd, datKasanEnd)

                hshState = clsCalcCommon.funcModJKSDaityoState(datStart, datCalcEnd, "1", hshState)

                hshKasan = clsCalcCommon.funcMakeJKSDaityoKasan(datKasanStart, datKasanEnd, dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString)
                decFees = CDec(rowBase.Item("CREDIT_UNIT_FEES"))
                decReduce = CDec(rowBase.Item("CREDIT_REDUCE_FEES"))
                decLimit = CDec(strGendogaku)

                dtGroup = clsCalcCommon.funcCalcGroup(decFees, decReduce, CDec(drGendoMaster(0).Item("UNIT_GENDO").ToString), CInt(dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("CREDIT_REGISTER_UNITS")), CInt(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), dsCopy.Tables(T_GROUP_INFO))
                dtUnit = clsCalcCommon.funcCalcJKSDaityoUnits(dtSet.Tables(T_JKSDAITYO_UNITS), dtGroup, hshState, hshPrevState, hshKasan, datStart, datEnd)
                dtUnitDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dtSet.Tables(T_JKSDAITYO_DETAIL), dtUnit, hshState, hshPrevState, hshKasan, datStart, datEnd)

                Dim decPlanBaseAmount As Decimal
                Dim decPlanAddAmount As Decimal
                Dim decPlanPayAmount As Decimal

                ' When the unit fee is below the reduction amount all three planned amounts are
                ' set to 0 instead of being read from the detail table.
                If decFees >= decReduce Then
                    decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 3)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_BASE_AMOUNT") = decPlanBaseAmount
                    decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 4)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_ADD_AMOUNT") = decPlanAddAmount
                    decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 5)
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_PAY_AMOUNT") = decPlanPayAmount
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_BASE_AMOUNT") = 0
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_ADD_AMOUNT") = 0
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("PLAN_PAY_AMOUNT") = 0
                End If

                rowCurrent = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

                ' Old rows for this ROW_ID are only marked deleted here, which lets For Each keep
                ' going over the collection; the rebuilt rows are added after, and AcceptChanges
                ' at the end drops the marked ones. This relies on the old rows being committed,
                ' since Delete removes an Added row from the collection at once.
                For Each rowState In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    If rowCurrent.Item("ROW_ID") = rowState.Item("ROW_ID") Then
                        rowState.Delete()
                    End If
                Next
                For Each rowKasan In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If rowCurrent.Item("ROW_ID") = rowKasan.Item("ROW_ID") Then
                        rowKasan.Delete()
                    End If
                Next
                For Each rowDetail In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If rowCurrent.Item("ROW_ID") = rowDetail.Item("ROW_ID") Then
                        rowDetail.Delete()
                    End If
                Next

                ' Unlike CalcData1, every group row of the ROW_ID is removed here and replaced by
                ' the calculated dtGroup rows.
                For Each rowGroup In dtSet.Tables(T_GROUP_INFO).Rows
                    If rowCurrent.Item("ROW_ID") = rowGroup.Item("ROW_ID") Then
                        rowGroup.Delete()
                    End If
                Next
                For Each rowUnit In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                    If rowCurrent.Item("ROW_ID") = rowUnit.Item("ROW_ID") Then
                        rowUnit.Delete()
                    End If
                Next


                ' Each year key of hshState becomes one state row holding that year's months 1 to
                ' 12.
                For i = 0 To hshState.Keys.Count - 1
                    Dim intTargetYear As Integer = hshState.Keys(i)
                    rowState = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                    rowState.Item("TARGET_YEAR") = intTargetYear
                    For j = 1 To 12
                        rowState.Item("JUKYU_STATE_" & j.ToString) = hshState(intTargetYear)(j)
                    Next
                    rowState.Item("CERTIFICATION_ID") = strCertificationId
                    rowState.Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(rowState)
                Next
                For i = 0 To hshKasan.Keys.Count - 1
                    Dim intTargetYear As Integer = hshKasan.Keys(i)
                    rowKasan = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                    rowKasan.Item("TARGET_YEAR") = intTargetYear
                    For j = 1 To 12
                        rowKasan.Item("KASAN_KBN_" & j.ToString) = hshKasan(intTargetYear)(j)
                    Next
                    rowKasan.Item("CERTIFICATION_ID") = strCertificationId
                    rowKasan.Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(rowKasan)
                Next
                For i = 0 To dtUnitDetail.Rows.Count - 1
                    dtUnitDetail.Rows(i).Item("CERTIFICATION_ID") = strCertificationId
                    dtUnitDetail.Rows(i).Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtUnitDetail.Rows(i))
                Next
                For i = 0 To dtGroup.Rows.Count - 1
                    dtSet.Tables(T_GROUP_INFO).ImportRow(dtGroup.Rows(i))
                Next
                For i = 0 To dtUnit.Rows.Count - 1
                    dtUnit.Rows(i).Item("CERTIFICATION_ID") = strCertificationId
                    dtUnit.Rows(i).Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_UNITS).ImportRow(dtUnit.Rows(i))
                Next
                dtSet.AcceptChanges()

            End If


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030003][受給資格申請(単位制) 単位情報]CalcData：終了", Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Recalculates the shown applicant after its groups change, starting from APPLY_DAY. It sets
    ''' STATUS and the guardian incomes, builds the monthly state and kasan tables, gets groups,
    ''' units and details from clsCalcCommon, writes fees, planned amounts and fixed flags to the
    ''' base row, replaces this applicant's state, kasan, detail, unit and group rows, and sums the
    ''' group units into the base row. Nothing is recalculated when the applicant has no income row.
    ''' </summary>
    Private Sub CalcData1(ByVal strCertificationId As String)
        Dim decPlanBaseAmount As Decimal
        Dim decPlanAddAmount As Decimal
        Dim decPlanPayAmount As Decimal
        Dim decFees As Decimal
        Dim decReduce As Decimal
        Dim decLimit As Decimal
        Dim dtGroup As DataTable
        Dim dtUnit As DataTable
        Dim dtUnitDetail As DataTable
        Dim datStart As Date
        Dim datEnd As Date
        Dim datKasanStart As Date
        Dim datKasanEnd As Date
        Dim intZankikan As Integer
        Dim rowCurrent As DataRow
        Dim rowState As DataRow
        Dim rowKasan As DataRow
        Dim rowDetail As DataRow
        Dim rowUnit As DataRow
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim hshState As Hashtable
        Dim hshPrevState As Hashtable
        Dim hshKasan As Hashtable
        Dim dsCopy As DataSet
        Try

            Dim rowBase As DataRow

            Dim rowsSyunyu() As DataRow
            Dim strRowId As Object
            strRowId = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("ROW_ID")
            rowBase = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)
            '収入情報、グループ情報のデーブルから今変わっていた行だけをDataSetに入れて、クローンする。
            rowsSyunyu = dtSet.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = '" & strRowId & "'")
            dsCopy = dtSet.Copy
            dsCopy.Tables(T_GROUP_INFO).Clear()
            Dim rowsGroupInfo() As DataRow
            rowsGroupInfo = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & strRowId)
            For i = 0 To rowsGroupInfo.Length - 1
                dsCopy.Tables(T_GROUP_INFO).ImportRow(rowsGroupInfo(i))
            Next

            '所得状態の設定
            If rowsSyunyu.Length <> 0 Then
                If dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("SHINSEI_SHINAI_FLG").ToString <> "1" Then
                    '所得状態取得
                    Dim strShinseyiYM As String = String.Empty
                    ' The year-month passed to funcRsltSyotokuGendo comes from APPLY_DAY; if that
                    ' is empty or not a date, the processing year followed by 04 is used, so
                    ' processing year Y gives Y04.
                    If Not String.IsNullOrEmpty(rowBase("APPLY_DAY").ToString()) AndAlso IsDate(rowBase("APPLY_DAY").ToString()) Then
                        Dim dateApply As Date = rowBase("APPLY_DAY").ToString()
                        strShinseyiYM = dateApply.ToString("yyyyMM")
                    Else
                        strShinseyiYM = clsDefine._intShoriNendo.ToString & "04"
                    End If
                    ' Items 0 to 3 of the returned list replace the two guardians' income values;
                    ' item 4 is compared with the stored KASAN_KBN to set STATUS.
                    Dim arrBuf As ArrayList = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strShinseyiYM, rowsSyunyu(0)("GUARDIAN_1_KAKUNIN"), rowsSyunyu(0)("GUARDIAN_1_INCOME"), rowsSyunyu(0)("GUARDIAN_1_INCOME_2"), rowsSyunyu(0)("GUARDIAN_2_KAKUNIN"), rowsSyunyu(0)("GUARDIAN_2_INCOME"), rowsSyunyu(0)("GUARDIAN_2_INCOME_2"), "1")
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME") = arrBuf(0).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_1_INCOME_2") = arrBuf(1).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME") = arrBuf(2).ToString
                    dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("GUARDIAN_2_INCOME_2") = arrBuf(3).ToString
                    ' A differing class sets STATUS 3 and a match sets 1; these are also the only
                    ' STATUS values the back and next buttons stop at.
                    If Not dtSet.Tables(T_JKSDAITYO_SYUNYU).Rows(dtIndex).Item("KASAN_KBN").ToString = arrBuf(4).ToString Then
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 3
                    Else
                        dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
                    End If
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex).Item("STATUS") = 1
                End If


                hshPrevState = New Hashtable
                datStart = CDate(rowBase.Item("APPLY_DAY"))
                intZankikan = CInt(rowBase.Item("ZANKIKAN"))
                ' The state covers ZANKIKAN months from APPLY_DAY counting both ends: ZANKIKAN 12
                ' puts datEnd 11 months after datStart. Every month starts as 0.
                datEnd = DateAdd(DateInterval.Month, intZankikan - 1, datStart)
                hshState = clsCalcCommon.funcMakeJKSDaityoState(datStart, datEnd, "0")
                datKasanStart = CDate(rowBase.Item("APPLY_DAY"))
                datKasanEnd = CDate(clsCommon.funcEndKikan(datKasanStart))
                ' Months from APPLY_DAY to the period end returned by funcEndKikan are then set to
                ' 1, and the kasan table covers the same range with the KASAN_KBN of the income
                ' row.
                hshState = clsCalcCommon.funcModJKSDaityoState(datKasanStart, datKasanEnd, "1", hshState)

                hshKasan = clsCalcCommon.funcMakeJKSDaityoKasan(datKasanStart, datKasanEnd, rowsSyunyu(0)("KASAN_KBN"))
                decFees = CDec(rowBase.Item("CREDIT_UNIT_FEES"))
                decReduce = CDec(rowBase.Item("CREDIT_REDUCE_FEES"))
                decLimit = CDec(strGendogaku)

                ' Groups are calculated from the fees, the master's unit and yearly limits,
                ' ALL_UNITS and the applicant's groups in dsCopy; the returned rows replace the
                ' group rows below, so dgvEdit3 then shows their CREDIT_REGISTER_UNITS and
                ' PLAN_BASE_AMOUNT.
                dtGroup = clsCalcCommon.funcCalcGroup(decFees, decReduce, CDec(drGendoMaster(0).Item("UNIT_GENDO").ToString), CInt(rowBase.Item("ALL_UNITS")), CInt(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), dsCopy.Tables(T_GROUP_INFO))
                dtUnit = clsCalcCommon.funcCalcJKSDaityoUnits(dtSet.Tables(T_JKSDAITYO_UNITS), dtGroup, hshState, hshPrevState, hshKasan, datStart, datEnd)
                dtUnitDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dtSet.Tables(T_JKSDAITYO_DETAIL), dtUnit, hshState, hshPrevState, hshKasan, datStart, datEnd)

                ' Selectors 1 and 2 of funcGetSikyuGetsugaku fill FEES and REDUCE_AMOUNT in every
                ' case; 3 to 5 fill the planned amounts only when the unit fee is at least the
                ' reduction, otherwise those three are 0.
                decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 1)
                decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 2)

                rowBase.Item("FEES") = decPlanBaseAmount
                rowBase.Item("REDUCE_AMOUNT") = decPlanAddAmount
                If decFees >= decReduce Then
                    decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 3)
                    rowBase.Item("PLAN_BASE_AMOUNT") = decPlanBaseAmount
                    decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 4)
                    rowBase.Item("PLAN_ADD_AMOUNT") = decPlanAddAmount
                    decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(datStart, dtUnitDetail, 5)
                    rowBase.Item("PLAN_PAY_AMOUNT") = decPlanPayAmount
                Else
                    rowBase.Item("PLAN_BASE_AMOUNT") = 0
                    rowBase.Item("PLAN_ADD_AMOUNT") = 0
                    rowBase.Item("PLAN_PAY_AMOUNT") = 0
                End If
                ' Fixed values mark the base row as credit-based with the session's school type
                ' and code, and START_DT is aligned with APPLY_DAY so later reads of START_DT,
                ' including KIKAN_KBN and INCOME_KIKAN just below, use the application day.
                rowBase.Item("CREDIT_FLAG") = "1"
                rowBase.Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                rowBase.Item("SCHOOL_ID") = clsDefine._strSchoolCode
                rowBase.Item("START_DT") = rowBase.Item("APPLY_DAY")
                rowBase.Item("CERTIFICATION_ID_FLG") = 1

                rowsSyunyu(0).Item("TARGET_YEAR") = clsDefine._intShoriNendo
                rowsSyunyu(0).Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(CDate(rowBase.Item("START_DT")))
                rowsSyunyu(0).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(CDate(rowBase.Item("START_DT")))

                rowCurrent = dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)

                ' Old rows for this ROW_ID are only marked deleted while For Each runs; the
                ' rebuilt rows are added after, and AcceptChanges at the end drops the marked
                ' ones. This relies on the old rows being committed, since Delete removes an Added
                ' row from the collection immediately.
                For Each rowState In dtSet.Tables(T_JKSDAITYO_STATE).Rows
                    If rowCurrent.Item("ROW_ID") = rowState.Item("ROW_ID") Then
                        rowState.Delete()
                    End If
                Next
                For Each rowKasan In dtSet.Tables(T_JKSDAITYO_KASAN).Rows
                    If rowCurrent.Item("ROW_ID") = rowKasan.Item("ROW_ID") Then
                        rowKasan.Delete()
                    End If
                Next
                For Each rowDetail In dtSet.Tables(T_JKSDAITYO_DETAIL).Rows
                    If rowCurrent.Item("ROW_ID") = rowDetail.Item("ROW_ID") Then
                        rowDetail.Delete()
                    End If
                Next

                For Each rowUnit In dtSet.Tables(T_JKSDAITYO_UNITS).Rows
                    If rowCurrent.Item("ROW_ID") = rowUnit.Item("ROW_ID") Then
                        rowUnit.Delete()
                    End If
                Next

                j = hshState.Count - 1
                ' Each year key of hshState becomes one state row holding that year's months 1 to
                ' 12; the kasan loop below does the same with hshKasan.
                For i = 0 To hshState.Keys.Count - 1
                    Dim intTargetYear1 As Integer = hshState.Keys(i)
                    rowState = dtSet.Tables(T_JKSDAITYO_STATE).NewRow
                    rowState.Item("TARGET_YEAR") = intTargetYear1
                    For k = 1 To 12
                        rowState.Item("JUKYU_STATE_" & k.ToString) = hshState(intTargetYear1)(k)
                    Next
                    rowState.Item("CERTIFICATION_ID") = strCertificationId
                    rowState.Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_STATE).Rows.Add(rowState)
                Next
                For i = 0 To hshKasan.Keys.Count - 1
                    Dim intTargetYear1 As Integer = hshKasan.Keys(i)
                    rowKasan = dtSet.Tables(T_JKSDAITYO_KASAN).NewRow
                    rowKasan.Item("TARGET_YEAR") = intTargetYear1
                    For k = 1 To 12
                        rowKasan.Item("KASAN_KBN_" & k.ToString) = hshKasan(intTargetYear1)(k)
                    Next
                    rowKasan.Item("CERTIFICATION_ID") = strCertificationId
                    rowKasan.Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_KASAN).Rows.Add(rowKasan)
                Next
                ' Detail rows are stamped with this certification id and ROW_ID before import so
                ' the next recalculation can find and delete them.
                For k = 0 To dtUnitDetail.Rows.Count - 1
                    dtUnitDetail.Rows(k).Item("CERTIFICATION_ID") = strCertificationId
                    dtUnitDetail.Rows(k).Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtUnitDetail.Rows(k))
                Next

                ' Group rows are found by certification id, and the ROW_ID of the first match
                ' picks the rows to replace; when no group row carries this id, as after deleting
                ' the last group, the group table is left alone and dtGroup is not imported.
                Dim dtLines() As DataRow = dtSet.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID='" & strCertificationId.ToString & "'")
                If dtLines.Length <> 0 Then
                    Dim strRowId1 As String = dtLines(0).Item("ROW_ID")
                    ' Walking from the end keeps the remaining indexes valid even when Delete
                    ' removes an Added row outright.
                    For i = dtSet.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                        If strRowId1 = dtSet.Tables(T_GROUP_INFO).Rows(i).Item("ROW_ID") Then
                            dtSet.Tables(T_GROUP_INFO).Rows(i).Delete()
                        End If
                    Next

                    For i = 0 To dtGroup.Rows.Count - 1
                        dtSet.Tables(T_GROUP_INFO).ImportRow(dtGroup.Rows(i))
                    Next
                End If

                For i = 0 To dtUnit.Rows.Count - 1
                    dtUnit.Rows(i).Item("CERTIFICATION_ID") = strCertificationId
                    dtUnit.Rows(i).Item("ROW_ID") = strRowId
                    dtSet.Tables(T_JKSDAITYO_UNITS).ImportRow(dtUnit.Rows(i))
                Next

                Dim intCurrentRegisterUnits As Integer = 0
                Dim intAllUnits As Integer = 0
                Dim intCurrentRekiseki As Integer = 0
                ' Select returns only current rows, so the group rows marked deleted above are
                ' left out of the sums.
                dtLines = dtSet.Tables(T_GROUP_INFO).Select("ROW_ID = " & strRowId)

                ' RUISEKI_UNITS gets the sum of the groups' CREDIT_REGISTER_UNITS and
                ' CREDIT_REGISTER_UNITS the sum of their UNITS; for example groups of 10 and 15
                ' units give 25.
                For i = 0 To dtLines.Count - 1
                    intCurrentRegisterUnits += dtLines(i)("CREDIT_REGISTER_UNITS")
                    intAllUnits += dtLines(i)("UNITS")
                Next

                ' CREDIT_REGISTER_KIKAN comes from funcCalcRisyuuKikan applied to the detail rows
                ' just calculated.
                intCurrentRekiseki = funcCalcRisyuuKikan(dtUnitDetail)

                dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("RUISEKI_UNITS") = intCurrentRegisterUnits
                ' With no group rows both unit fields are set to empty strings rather than 0,
                ' while RUISEKI_UNITS still gets 0.
                If dtLines.Count = 0 Then
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS") = ""
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_KIKAN") = ""
                Else
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_UNITS") = intAllUnits
                    dtSet.Tables(T_JKSDAITYO_BASE).Rows(dtIndex)("CREDIT_REGISTER_KIKAN") = intCurrentRekiseki
                End If

                ' Commits all marks and imports, so the old rows disappear and the new ones are
                ' Unchanged before setDataGridView reads the group table.
                dtSet.AcceptChanges()

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
