' Edits rows of M_SCHOOL in the MASTER.db file, one TDFK at a time. Choosing a TDFK in cmbTDFK
' loads that TDFK's settisya rows into cmbSettisya and its schools into dgvMain. Entering a grid
' row copies it into the detail controls, and btnUpdate writes them back with one UPDATE keyed on
' the row's stored TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE, then patches the grid row in place.
' The grid is the form's working copy: fixed column positions hold display names and code values
' side by side, and lngRowIdx ties the detail controls to one row. Several lookups depend on combo
' positions lining up with DataSet rows or ID lists, so fill order matters.
Imports System.Text
Imports System.Environment
Public Class frmCMMM050001
#Region "定数"
    Const FRM_ID As String = "frmCMMM050001"
    Const FRM_NAME As String = "学校マスタ"
#End Region

#Region "クラスモジュール変数"
    ''' <summary>
    ''' Index of the grid row shown in the detail controls, or -1 when there is none. CellEnter and
    ''' schoolkSearch set it; setDatail and btnUpdate read it to choose the row to show or update.
    ''' </summary>
    Private lngRowIdx As Long = -1
#End Region

#Region "プロジェクトモジュール変数"
    Private strDBFile As String = clsDefine._strConfDbFolder + "\MASTER.db" 'merge注意
    ''' <summary>
    ''' Shared by the three search routines. Each one reassigns it before Fill and uses it as the
    ''' DataTable name, so only the value from the most recent search is current.
    ''' </summary>
    Private strTableName As String = "T_TDFK_MASTER"
    Private dstTdfk As DataSet
    ''' <summary>
    ''' Row n of its table pairs with cmbSettisya item n + 1, because settiSearch adds a blank item
    ''' 0 before the rows.
    ''' </summary>
    Private dstSetti As DataSet
    Private dstSchool As DataSet
    ''' <summary>
    ''' These lists come back from MakeComboCodeMaster and are indexed by the matching combo's
    ''' SelectedIndex. The code relies on their positions lining up with the combo items.
    ''' </summary>
    Private aryIDSyu As ArrayList = New ArrayList()
    Private aryIDCourse As ArrayList = New ArrayList()
    Private aryIDCycle As ArrayList = New ArrayList()
#End Region

#Region "閉じるボタン押下イベント"
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

            Me.Close()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Sub
#End Region

#Region "フォームロードイベント"
    ''' <summary>
    ''' The order of calls matters here. subInit fills the code combos, and tdfkSearch fills
    ''' cmbTDFK. Setting SelectedIndex to 0 then raises cmbTDFK_SelectedIndexChanged, which loads
    ''' settisya rows before schools. If there are no TDFK rows, no selection is made and the grid
    ''' stays empty.
    ''' </summary>
    Private Sub frmCMMM020001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)


            subInit()

            Call clsCommon.sysInitialize(Me)

            Call tdfkSearch()
            If cmbTDFK.Items.Count > 0 Then
                cmbTDFK.SelectedIndex = 0
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Sub
#End Region

#Region "都道府県コンボチェンジイベント"
    ''' <summary>
    ''' settiSearch must run before schoolkSearch. schoolkSearch ends in setDatail, which matches
    ''' the row's settisya ID against cmbSettisya items, so those items have to be current.
    ''' </summary>
    Private Sub cmbTDFK_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTDFK.SelectedIndexChanged
        If cmbTDFK.SelectedIndex <> -1 Then
            Call settiSearch()
            Call schoolkSearch()
        End If
    End Sub
#End Region

#Region "スプレッドクリックイベント"
    ''' <summary>
    ''' The detail controls are reloaded only when the row changes. Moving between cells of the same
    ''' row leaves unsaved edits in the text boxes and combos untouched.
    ''' </summary>
    Private Sub gdvMain_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMain.CellEnter
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

            If lngRowIdx <> e.RowIndex Then
                lngRowIdx = e.RowIndex
                Call setDatail()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Sub
#End Region

#Region "設置者コンボ変更イベント"
    ''' <summary>
    ''' Item 0 is the blank entry, so the table row is SelectedIndex - 1. For example, selecting
    ''' index 3 shows row 2's DAIHYO_YAKU and DAIHYO_NAME. Index 0 or -1 clears both boxes, which is
    ''' how setDatail blanks them when no settisya matches.
    ''' </summary>
    Private Sub cmbSettisya_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSettisya.SelectedIndexChanged
        If cmbSettisya.SelectedIndex > 0 Then
            txtDaihyoYaku.Text = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_YAKU").ToString
            txtDaihyoSya.Text = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_NAME").ToString
        Else
            txtDaihyoYaku.Text = ""
            txtDaihyoSya.Text = ""
        End If

    End Sub
#End Region

#Region "登録ボタン押下イベント"
    ''' <summary>
    ''' Validates the two fee boxes and asks for confirmation. It then updates the selected row in
    ''' the database and mirrors the new values into dgvMain. With no row selected (lngRowIdx = -1),
    ''' confirming does nothing beyond opening and closing the trace log.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim sbSQL As StringBuilder
        Dim strTDFK As String
        Dim strSchoolSyu As String
        Dim strSchoolID As String
        Dim strCourse As String
        Dim aryOldCells As Object() = Nothing

        ' An empty fee is allowed. A non-numeric fee ends the save with a message and no
        ' confirmation.
        If txtMonthFees.Text <> "" Then
            If IsNumeric(txtMonthFees.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "月額授業料", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If


        If txtUnitFees.Text <> "" Then
            If IsNumeric(txtUnitFees.Text) = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "単位授業料", "半角数字", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If

        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

                If lngRowIdx <> -1 Then

                    ' The key values are read before the grid is edited below. Cells 16 and 17 are
                    ' overwritten further down, and the WHERE clause must match the record as it
                    ' was loaded.
                    strTDFK = dgvMain.Rows(CInt(lngRowIdx)).Cells(15).Value
                    strSchoolSyu = dgvMain.Rows(CInt(lngRowIdx)).Cells(16).Value
                    strSchoolID = dgvMain.Rows(CInt(lngRowIdx)).Cells(0).Value
                    strCourse = dgvMain.Rows(CInt(lngRowIdx)).Cells(17).Value

                    ' This snapshot of every cell lets the Catch block put the grid row back if
                    ' the database update fails. Grid cells are changed before the SQL runs.
                    aryOldCells = New Object(dgvMain.Columns.Count - 1) {}
                    For i As Integer = 0 To aryOldCells.Length - 1
                        aryOldCells(i) = dgvMain.Rows(CInt(lngRowIdx)).Cells(i).Value
                    Next


                    sbSQL = New StringBuilder
                    sbSQL.AppendLine("UPDATE M_SCHOOL ")
                    sbSQL.AppendLine("SET     SCHOOL_ID   = '" & EscapeSql(txtSchoolId.Text) & "'")
                    sbSQL.AppendLine(" ,      SCHOOL_NAME = '" & EscapeSql(txtSchoolName.Text) & "'")
                    sbSQL.AppendLine(" ,      ADDRESS1    = '" & EscapeSql(txtAddress1.Text) & "'")
                    sbSQL.AppendLine(" ,      ADDRESS2    = '" & EscapeSql(txtAddress2.Text) & "'")
                    sbSQL.AppendLine(" ,      ADDRESS3    = '" & EscapeSql(txtAddress3.Text) & "'")
                    sbSQL.AppendLine(" ,      MONTH_FEES  = '" & EscapeSql(txtMonthFees.Text) & "'")
                    sbSQL.AppendLine(" ,      UNIT_FEES   = '" & EscapeSql(txtUnitFees.Text) & "'")
                    ' Each combo treats index 0 as "nothing chosen" and writes empty strings to
                    ' both the column and the grid. For example, settisya index 2 writes row 1's
                    ' SETTISYA_ID, SETTISYA_NAME, DAIHYO_NAME and DAIHYO_YAKU, and the grid gets
                    ' the ID in cell 2, the name in 3, YAKU in 5 and NAME in 6.
                    If cmbSettisya.SelectedIndex > 0 Then
                        sbSQL.AppendLine(" ,      SETTISYA_ID   = '" & EscapeSql(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_ID").ToString) & "'")
                        sbSQL.AppendLine(" ,      SETTISYA_NAME = '" & EscapeSql(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_NAME").ToString) & "'")
                        sbSQL.AppendLine(" ,      DAIHYOSYA     = '" & EscapeSql(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_NAME").ToString) & "'")
                        sbSQL.AppendLine(" ,      YAKUSYOKU     = '" & EscapeSql(dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_YAKU").ToString) & "'")

                        dgvMain.Rows(CInt(lngRowIdx)).Cells(2).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_ID").ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(3).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("SETTISYA_NAME").ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(5).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_YAKU").ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(6).Value = dstSetti.Tables("T_SCL_SETTISYA_MASTER").Rows(cmbSettisya.SelectedIndex - 1).Item("DAIHYO_NAME").ToString
                    Else
                        sbSQL.AppendLine(" ,      SETTISYA_ID   = ''")
                        sbSQL.AppendLine(" ,      SETTISYA_NAME = ''")
                        sbSQL.AppendLine(" ,      DAIHYOSYA     = ''")
                        sbSQL.AppendLine(" ,      YAKUSYOKU     = ''")

                        dgvMain.Rows(CInt(lngRowIdx)).Cells(2).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(3).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(5).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(6).Value = ""
                    End If
                    ' For each code combo, the grid receives two values: the visible item text
                    ' goes into the name column (4, 10, 14) and the code from the parallel ID list
                    ' goes into the code column (16, 17, 18).
                    If cmbSchoolSyu.SelectedIndex > 0 Then
                        sbSQL.AppendLine(" ,      SCHOOL_SYU    = '" & EscapeSql(aryIDSyu.Item(cmbSchoolSyu.SelectedIndex).ToString) & "'")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(4).Value = cmbSchoolSyu.Items(cmbSchoolSyu.SelectedIndex).ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(16).Value = aryIDSyu.Item(cmbSchoolSyu.SelectedIndex).ToString
                    Else
                        sbSQL.AppendLine(" ,      SCHOOL_SYU     = ''")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(4).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(16).Value = ""
                    End If
                    If cmbCourse.SelectedIndex > 0 Then
                        sbSQL.AppendLine(" ,      COURSE         = '" & EscapeSql(aryIDCourse.Item(cmbCourse.SelectedIndex).ToString) & "'")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(10).Value = cmbCourse.Items(cmbCourse.SelectedIndex).ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(17).Value = aryIDCourse.Item(cmbCourse.SelectedIndex).ToString

                    Else
                        sbSQL.AppendLine(" ,      COURSE          = ''")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(10).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(17).Value = ""

                    End If
                    If cmbSchoolCycle.SelectedIndex > 0 Then
                        sbSQL.AppendLine(" ,      SCHOOL_CYCLE     = '" & EscapeSql(aryIDCycle.Item(cmbSchoolCycle.SelectedIndex).ToString) & "'")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(14).Value = cmbSchoolCycle.Items(cmbSchoolCycle.SelectedIndex).ToString
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(18).Value = aryIDCycle.Item(cmbSchoolCycle.SelectedIndex).ToString
                    Else
                        sbSQL.AppendLine(" ,      SCHOOL_CYCLE      = ''")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(14).Value = ""
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(18).Value = ""
                    End If
                    ' SCHOOL_INJI is stored as '1' or '0' and shown in the grid as 有 or 無.
                    ' schoolkSearch and setDatail convert back using those same values.
                    If chkSchoolInji.Checked Then
                        sbSQL.AppendLine(" ,      SCHOOL_INJI       = '" & 1 & "'")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(13).Value = "有"
                    Else
                        sbSQL.AppendLine(" ,      SCHOOL_INJI       = '" & 0 & "'")
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(13).Value = "無"
                    End If
                    ' The SET clause can change SCHOOL_ID from txtSchoolId. The WHERE clause uses
                    ' the captured old values, so the record can be found even when its ID or
                    ' codes are being changed.
                    sbSQL.AppendLine("WHERE   TDFK_ID    = '" & EscapeSql(strTDFK) & "'")
                    sbSQL.AppendLine("AND     SCHOOL_SYU = '" & EscapeSql(strSchoolSyu) & "'")
                    sbSQL.AppendLine("AND     SCHOOL_ID  = '" & EscapeSql(strSchoolID) & "'")
                    sbSQL.AppendLine("AND     COURSE     = '" & EscapeSql(strCourse) & "'")

                    clsDB.Open(strDBFile)

                    ' The single UPDATE runs inside a transaction, so the Catch block can roll it
                    ' back if Execute throws.
                    clsDB.BeginTransaction()
                    clsDB.Execute(sbSQL.ToString)
                    clsDB.Commit()
                    ' Once committed, the snapshot is dropped. A later exception while writing the
                    ' remaining cells therefore does not revert the grid to values the database no
                    ' longer holds.
                    aryOldCells = Nothing

                    ' The text-box values are copied into the grid only after the commit, so on
                    ' failure only the combo-derived cells needed restoring from the snapshot.
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(0).Value = txtSchoolId.Text
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(1).Value = txtSchoolName.Text
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(7).Value = txtAddress1.Text
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(8).Value = txtAddress2.Text
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(9).Value = txtAddress3.Text

                    dgvMain.Rows(CInt(lngRowIdx)).Cells(11).Value = clsCommon.convArbchar(txtMonthFees.Text)
                    dgvMain.Rows(CInt(lngRowIdx)).Cells(12).Value = clsCommon.convArbchar(txtUnitFees.Text)

                End If

            Catch oExcept As Exception
                ' Any exception after the confirmation ends here and is shown to the user.
                If aryOldCells IsNot Nothing Then
                    ' This puts every cell of the edited row back to its pre-save value, so the
                    ' grid again matches the database.
                    For i As Integer = 0 To aryOldCells.Length - 1
                        dgvMain.Rows(CInt(lngRowIdx)).Cells(i).Value = aryOldCells(i)
                    Next
                End If
                clsDB.Rollback()
                Call clsCommon.subException(Me, oExcept)
            Finally
                clsDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            End Try
        End Using

    End Sub
#End Region

#Region "初期処理"
    ''' <summary>
    ''' Any exception is rethrown to the Load handler, which reports it and skips the rest of
    ''' loading.
    ''' </summary>
    Private Sub subInit()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

            Me.WindowState = FormWindowState.Maximized

            clsCommon.dgvInitialize(dgvMain)

            cmbTDFK.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSchoolSyu.DropDownStyle = ComboBoxStyle.DropDownList
            cmbCourse.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSchoolCycle.DropDownStyle = ComboBoxStyle.DropDownList
            cmbSettisya.DropDownStyle = ComboBoxStyle.DropDownList

            dgvMain.AllowUserToDeleteRows = False

            ' Column 0 holds SCHOOL_ID, which is also part of the UPDATE key.
            dgvMain.Columns(0).DefaultCellStyle.BackColor = Color.LightGray

            cmbSchoolSyu.Items.Clear()
            ' The Items.Clear calls run before each combo is rebuilt, so the code lists returned
            ' here line up with the new items from position 0.
            Me.aryIDSyu = clsCommon.MakeComboCodeMaster(cmbSchoolSyu, "学校種別", True)
            cmbCourse.Items.Clear()
            Me.aryIDCourse = clsCommon.MakeComboCodeMaster(cmbCourse, "課程", True)

            cmbSchoolCycle.Items.Clear()
            Me.aryIDCycle = clsCommon.MakeComboCodeMaster(cmbSchoolCycle, "周期", True)


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try
    End Sub
#End Region

#Region "都道府県マスタ検索処理"
    ''' <summary>
    ''' Items are added in DataSet row order. This lets CreateSQL_schoolSearch and
    ''' CreateSQL_settiSearch use cmbTDFK.SelectedIndex directly as a row index into dstTdfk.
    ''' </summary>
    Private Sub tdfkSearch()
        strTableName = "T_TDFK_MASTER"
        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

                Dim iLoop As Integer
                clsDB.Open(strDBFile)

                dstTdfk = New DataSet()
                clsDB.Fill(Me.CreateSQL_tdfkSearch(), dstTdfk, strTableName)

                cmbTDFK.Items.Clear()
                For iLoop = 0 To dstTdfk.Tables(strTableName).Rows.Count - 1
                    cmbTDFK.Items.Add(dstTdfk.Tables(strTableName).Rows(iLoop).Item("TDFK_NAME").ToString)
                Next
                clsDB.Close()
            Catch ex As Exception
                Call clsCommon.subException(Me, ex)
            Finally
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            End Try

        End Using

    End Sub
#End Region

#Region "学校マスタ検索処理"
    ''' <summary>
    ''' Reloads the grid for the selected TDFK, resets lngRowIdx, selects the first row when one
    ''' exists, and refreshes the detail controls. It must run after settiSearch so settisya
    ''' matching in setDatail sees current items.
    ''' </summary>
    Private Sub schoolkSearch()
        strTableName = "T_SCHOOL_MASTER"
        Dim strInji As String
        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

                Dim iLoop As Integer
                clsDB.Open(strDBFile)

                dstSchool = New DataSet()
                clsDB.Fill(Me.CreateSQL_schoolSearch(), dstSchool, strTableName)
                ' The row index is reset with the grid. If the query returns no rows, lngRowIdx
                ' stays -1 and setDatail clears every detail control.
                dgvMain.Rows.Clear()        'グリッドをクリア
                lngRowIdx = -1

                For iLoop = 0 To dstSchool.Tables(strTableName).Rows.Count - 1
                    strInji = "無"
                    If dstSchool.Tables(strTableName).Rows(iLoop).Item("SCHOOL_INJI").ToString = "1" Then
                        strInji = "有"
                    End If
                    ' The column layout that btnUpdate and setDatail depend on is: 0 SCHOOL_ID, 1
                    ' name, 2–3 settisya ID/name, 4 type name, 5–6 YAKUSYOKU/DAIHYOSYA, 7–9
                    ' addresses, 10 course name, 11–12 fees, 13 有/無, 14 cycle name, and 15–18
                    ' TDFK_ID, SCHOOL_SYU, COURSE, SCHOOL_CYCLE codes. DBNull values become empty
                    ' strings via ToString.
                    dgvMain.Rows.Add(dstSchool.Tables(strTableName).Rows(iLoop).Item("SCHOOL_ID").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SCHOOL_NAME").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SETTISYA_ID").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SETTISYA_NAME").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SYUBETU").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("YAKUSYOKU").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("DAIHYOSYA").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("ADDRESS1").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("ADDRESS2").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("ADDRESS3").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("KATEI").ToString, _
                                     clsCommon.convArbchar(dstSchool.Tables(strTableName).Rows(iLoop).Item("MONTH_FEES").ToString), _
                                     clsCommon.convArbchar(dstSchool.Tables(strTableName).Rows(iLoop).Item("UNIT_FEES").ToString), _
                                     strInji, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("CYCLE").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("TDFK_ID").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SCHOOL_SYU").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("COURSE").ToString, _
                                     dstSchool.Tables(strTableName).Rows(iLoop).Item("SCHOOL_CYCLE").ToString)
                    ' The first row becomes current, so the detail controls show it without the
                    ' user clicking.
                    If iLoop = 0 Then
                        lngRowIdx = 0
                    End If
                Next
                Call Me.setDatail()

                clsDB.Close()
            Catch ex As Exception
                Call clsCommon.subException(Me, ex)
            Finally
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            End Try

        End Using

    End Sub
#End Region

#Region "設置者検索処理"
    ''' <summary>
    ''' Rebuilds cmbSettisya for the selected TDFK. Item 0 is blank, and each later item is
    ''' "SETTISYA_ID|SETTISYA_NAME" in the order of dstSetti's rows.
    ''' </summary>
    Private Sub settiSearch()
        strTableName = "T_SCL_SETTISYA_MASTER"
        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

                Dim iLoop As Integer

                If cmbTDFK.SelectedIndex <> -1 Then
                    clsDB.Open(strDBFile)

                    dstSetti = New DataSet()
                    clsDB.Fill(Me.CreateSQL_settiSearch(), dstSetti, strTableName)

                    cmbSettisya.Items.Clear()
                    ' The blank item shifts every settisya by one position. This is why the other
                    ' methods subtract 1 when turning a combo index into a dstSetti row.
                    cmbSettisya.Items.Add("")
                    For iLoop = 0 To dstSetti.Tables(strTableName).Rows.Count - 1
                        cmbSettisya.Items.Add(dstSetti.Tables(strTableName).Rows(iLoop).Item("SETTISYA_ID").ToString + "|" + dstSetti.Tables(strTableName).Rows(iLoop).Item("SETTISYA_NAME").ToString)
                    Next
                End If

                clsDB.Close()
            Catch ex As Exception
                Call clsCommon.subException(Me, ex)
            Finally
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            End Try

        End Using

    End Sub
#End Region

#Region "詳細セット処理"
    ''' <summary>
    ''' Copies the grid row at lngRowIdx into the detail controls by matching cell text against
    ''' combo items. With lngRowIdx = -1, every control is cleared instead. btnUpdate later reads
    ''' these controls, so what is shown here is what gets saved.
    ''' </summary>
    Private Sub setDatail()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

            If lngRowIdx <> -1 Then

                txtSchoolId.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(0).Value
                txtSchoolName.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(1).Value

                ' If no item matches the cell text, this combo (like the course and cycle combos)
                ' keeps whatever selection it already had.
                For i As Integer = 0 To cmbSchoolSyu.Items.Count - 1
                    If cmbSchoolSyu.Items(i).ToString = dgvMain.Rows(CInt(lngRowIdx)).Cells(4).Value Then
                        cmbSchoolSyu.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To cmbCourse.Items.Count - 1
                    If cmbCourse.Items(i).ToString = dgvMain.Rows(CInt(lngRowIdx)).Cells(10).Value Then
                        cmbCourse.SelectedIndex = i
                        Exit For
                    End If
                Next

                ' Unlike the other combos, the settisya combo is reset first. A row with no
                ' matching settisya therefore shows blank, and the change event clears the
                ' representative boxes.
                cmbSettisya.SelectedIndex = -1
                For i As Integer = 0 To cmbSettisya.Items.Count - 1
                    ' This compares the first four characters of "ID|NAME" with cell 2. For
                    ' example, the item "1234|X" yields "1234" and matches the cell value "1234".
                    If Strings.Left(cmbSettisya.Items(i).ToString, 4) = dgvMain.Rows(CInt(lngRowIdx)).Cells(2).Value Then
                        cmbSettisya.SelectedIndex = i
                        Exit For
                    End If
                Next
                For i As Integer = 0 To cmbSchoolCycle.Items.Count - 1
                    If cmbSchoolCycle.Items(i).ToString = dgvMain.Rows(CInt(lngRowIdx)).Cells(14).Value Then
                        cmbSchoolCycle.SelectedIndex = i
                        Exit For
                    End If
                Next

                txtAddress1.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(7).Value
                txtAddress2.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(8).Value
                txtAddress3.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(9).Value

                txtMonthFees.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(11).Value
                txtUnitFees.Text = dgvMain.Rows(CInt(lngRowIdx)).Cells(12).Value

                ' Any cell value other than 有 unchecks the box, so a save will store '0'.
                If dgvMain.Rows(CInt(lngRowIdx)).Cells(13).Value = "有" Then
                    chkSchoolInji.Checked = True
                Else
                    chkSchoolInji.Checked = False
                End If

            Else
                cmbSchoolSyu.SelectedIndex = -1
                cmbCourse.SelectedIndex = -1
                cmbSettisya.SelectedIndex = -1
                cmbSchoolCycle.SelectedIndex = -1
                chkSchoolInji.Checked = False
                txtSchoolId.Text = ""
                txtSchoolName.Text = ""
                txtAddress1.Text = ""
                txtAddress2.Text = ""
                txtAddress3.Text = ""
                txtMonthFees.Text = ""
                txtUnitFees.Text = ""
                txtDaihyoYaku.Text = ""
                txtDaihyoSya.Text = ""
            End If



        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Sub
#End Region

#Region "学校マスタ検索用SQL生成処理"
    ''' <summary>
    ''' Builds the school query for the TDFK selected in cmbTDFK. If none is selected, the code is
    ''' empty and the filter becomes TDFK_ID = ''.
    ''' </summary>
    Private Function CreateSQL_schoolSearch() As String
        Dim strTDFKCode As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            'メモリテーブルからSQLを作成
            If cmbTDFK.SelectedIndex <> -1 Then
                strTDFKCode = dstTdfk.Tables("T_TDFK_MASTER").Rows(cmbTDFK.SelectedIndex).Item("TDFK_ID").ToString
            End If
            Dim sbSQL As StringBuilder = New StringBuilder
            sbSQL.AppendLine("SELECT S.* , C.CODE_NAME AS SYUBETU , K.CODE_NAME AS KATEI  , D.CODE_NAME AS CYCLE ")
            sbSQL.AppendLine("FROM   M_SCHOOL S")
            ' LEFT JOINs keep schools whose code has no M_CODE entry. Their SYUBETU, KATEI or
            ' CYCLE then comes back null and shows as an empty name in the grid.
            sbSQL.AppendLine("LEFT JOIN  M_CODE C")
            sbSQL.AppendLine("     ON    S.SCHOOL_SYU    = C.CODE_VALUE")
            sbSQL.AppendLine("     AND   C.CATEGORY_NAME = '学校種別'")
            sbSQL.AppendLine("LEFT JOIN  M_CODE K")
            sbSQL.AppendLine("     ON    S.COURSE        = K.CODE_VALUE")
            sbSQL.AppendLine("     AND   K.CATEGORY_NAME = '課程'")
            sbSQL.AppendLine("LEFT JOIN  M_CODE D")
            sbSQL.AppendLine("     ON    S.SCHOOL_CYCLE  = D.CODE_VALUE")
            sbSQL.AppendLine("     AND   D.CATEGORY_NAME = '周期'")
            sbSQL.AppendLine("WHERE TDFK_ID ='" & EscapeSql(strTDFKCode) & "'")
            ' The sort order fixes grid row positions, and lngRowIdx refers to those positions.
            sbSQL.AppendLine("ORDER BY SCHOOL_SYU , SCHOOL_ID , COURSE")
            Return sbSQL.ToString

        Catch oExcept As Exception
            Throw oExcept
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Function
#End Region

#Region "都道府県マスタ検索用SQL生成処理"
    Private Function CreateSQL_tdfkSearch() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)

            Dim sbSQL As StringBuilder = New StringBuilder
            ' TDFK_ID order here sets the order of both dstTdfk rows and cmbTDFK items.
            sbSQL.AppendLine("SELECT TDFK_ID , TDFK_NAME ")
            sbSQL.AppendLine("FROM M_TDFK ")
            sbSQL.AppendLine("ORDER BY TDFK_ID ")
            Return sbSQL.ToString

        Catch oExcept As Exception
            Throw oExcept
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Function
#End Region

#Region "設置者検索用SQL生成処理"
    ''' <summary>
    ''' Builds the settisya query for the selected TDFK, looking up its TDFK_ID through the cmbTDFK
    ''' index. The ORDER BY fixes the positions that cmbSettisya indices map onto.
    ''' </summary>
    Private Function CreateSQL_settiSearch() As String
        Dim strTDFKCode As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：開始", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
            'メモリテーブルからSQLを作成
            If cmbTDFK.SelectedIndex <> -1 Then
                strTDFKCode = dstTdfk.Tables("T_TDFK_MASTER").Rows(cmbTDFK.SelectedIndex).Item("TDFK_ID").ToString
            End If

            Dim sbSQL As StringBuilder = New StringBuilder
            sbSQL.AppendLine("SELECT * ")
            sbSQL.AppendLine("FROM M_SCL_SETTISYA ")
            sbSQL.AppendLine("WHERE TDFK_ID ='" & EscapeSql(strTDFKCode) & "'")
            sbSQL.AppendLine("ORDER BY SETTISYA_KBN , SETTISYA_ID ")
            Return sbSQL.ToString

        Catch oExcept As Exception
            Throw oExcept
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]{2}：終了", FRM_ID, FRM_NAME, System.Reflection.MethodInfo.GetCurrentMethod.Name), Nothing)
        End Try

    End Function
#End Region

#Region "SQL文字列エスケープ処理"
    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal. For example, a'b
    ''' becomes a''b.
    ''' </summary>
    Private Function EscapeSql(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
#End Region

End Class
