Option Explicit On

Imports CASTCommon
Imports CAstFormat

Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

#Region "　メソッド"

#Region "　SQL生成"

    ''' <summary>
    ''' SQL生成(T_GROUP_INFO)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectGroupInfo(Optional ByVal csvFlg As Boolean = False) As String

        ' Builds the SELECT statements for a search screen. Each function joins T_JKSDAITYO_BASE
        ' to T_JKSDAITYO_STATE and returns every column of one table, plus the base row's ROWID as
        ' ROW_ID. With csvFlg False, the extra conditions come from the search controls:
        ' certification ID, status combo, name and name kana. With csvFlg True, those controls are
        ' ignored and the query is limited to the certification ID in the first cell of dgvList1's
        ' first row, so that grid must already hold rows. The functions only build text and never
        ' run it; each writes a trace line on entry and, in Finally, on exit even when it throws.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectGroupInfo：開始", Nothing)

            Dim strSQL As New Text.StringBuilder

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_GROUP_INFO.* ")
            ' ROW_ID is the base row's ROWID, so every group-info row joined to the same student
            ' carries the same ROW_ID value.
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_GROUP_INFO ")
            strSQL.AppendLine("ON ")
            ' Inner joins mean a student appears only if it has both a STATE row for the year and
            ' at least one T_GROUP_INFO row.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' The processing year is embedded as a quoted literal, and every AND below is appended
            ' after this condition.
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            ' Each search filter is optional: an empty control adds no condition. With every
            ' control empty, the query returns all students of the processing year.
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    ' This is a prefix match. For example, typing "12" gives LIKE '12%', which
                    ' matches "123" but not "312". The typed text is passed through
                    ' clsDBCommon.RpKg before it is embedded.
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                ' cmbStatus.Tag is indexed by SelectedIndex, so it must hold codes in step with
                ' the combo items. An empty code at that index means no status filter. A non-empty
                ' code is compared exactly and is embedded without RpKg.
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) = False Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    ' Wildcards on both sides give a contains-match. For example, "ab" matches
                    ' "xaby".
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                Dim id As String
                ' Takes the ID from cell 0 of row 0 only. An empty grid or a Nothing cell throws,
                ' and the Catch below passes that on to the caller.
                id = dgvList1.Rows(0).Cells(0).Value.ToString
                ' An exact match rather than LIKE, so the result covers a single student.
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(id) & "' ")
            End If

            ' Sorting by certification ID keeps all rows of one student together.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            ' Any failure goes back to the caller; the Finally block still writes the end trace.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectGroupInfo：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' SQL生成(T_JKSDAITYO_STATE)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State(Optional ByVal csvFlg As Boolean = False) As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_State：開始", Nothing)

            Dim strSQL As New Text.StringBuilder

            ' This query has no WHERE clause and no year condition, so it returns STATE rows of
            ' every TARGET_YEAR for the matched students.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            ' With no WHERE written, these ANDs extend the ON clause of the inner join. They
            ' filter rows just as a WHERE would.
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) = False Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                Dim id As String
                id = dgvList1.Rows(0).Cells(0).Value.ToString
                ' In CSV mode the result is every year's STATE rows for the one student taken from
                ' dgvList1.
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(id) & "' ")
            End If
            strSQL.AppendLine("ORDER BY ")
            ' Rows are grouped by student, with that student's years in ascending order.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR ")

            Return strSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_State：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' SQL生成(T_JKSDAITYO_TEISHI)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Teishi(Optional ByVal csvFlg As Boolean = False) As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Teishi：開始", Nothing)

            Dim strSQL As New Text.StringBuilder

            ' Follows the same pattern as the group-info query, but selects T_JKSDAITYO_TEISHI
            ' columns. Only students with at least one TEISHI row are returned.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' Limits the STATE side of the join to the processing year.
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            ' The optional filters here match the other queries, so the results stay aligned with
            ' the same search.
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) = False Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                Dim id As String
                ' Relies on dgvList1 holding at least one row whose first cell is not Nothing.
                id = dgvList1.Rows(0).Cells(0).Value.ToString
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(id) & "' ")
            End If
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            ' Passes the error to the caller after the Finally trace line runs.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Teishi：終了", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' SQL生成(T_JKSDAITYO_KASAN)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Kasan(Optional ByVal csvFlg As Boolean = False) As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Kasan：開始", Nothing)

            Dim strSQL As New Text.StringBuilder

            ' Selects T_JKSDAITYO_KASAN columns. The inner join drops students that have no KASAN
            ' rows.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_KASAN.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' Restricts the result to the processing year through the STATE join.
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            ' The same optional search conditions as the sibling queries are applied.
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) = False Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                Dim id As String
                ' Takes the same first-row, first-cell ID as the other CSV-mode queries.
                id = dgvList1.Rows(0).Cells(0).Value.ToString
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(id) & "' ")
            End If

            strSQL.AppendLine("ORDER BY ")
            ' Sorting by certification ID keeps each student's rows next to each other.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            ' Failures propagate; the exit trace is still written in Finally.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Kasan：終了", Nothing)
        End Try

    End Function

#End Region

#End Region

End Class
