Option Explicit On
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports System.IO.File
Imports System.Drawing.Printing

Partial Public Class frmSCSS020001
    Inherits System.Windows.Forms.Form

#Region "SQL生成関数"

    '********************************************************************************
    '機能：SQL生成（T_GROUP_INFO）
    '引数：csvFlg    　  ：true:CSVデータ,false:一覧データ用
    '戻値：String【SQL】 
    '機能説明：T_GROUP_INFO(JKS対象者グループ情報)の取得SQLを生成する
    '********************************************************************************
    Private Function CreateSQL_SelectGroupInfo(Optional ByVal csvFlg As Boolean = False) As String

        ' Builds the SELECT text for T_GROUP_INFO rows; nothing is executed here, and the caller
        ' runs the returned string. Every filter is joined with AND after a condition on
        ' T_JKSDAITYO_STATE.TARGET_YEAR, which compares against clsDefine._intShoriNendo written
        ' inside quotes as text.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectGroupInfo：開始")

            Dim strSQL As New Text.StringBuilder
            Dim strNo As String

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_GROUP_INFO.* ")
            ' Each returned row carries the base table's ROWID under the alias ROW_ID, next to
            ' every column of the child table, so each row identifies the base record it was
            ' joined from.
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")

            '2013/06/10 START
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            ' The join to T_JKSDAITYO_STATE is an inner join, so a base record with no state row
            ' for the processing year drops out, even though no state column is selected. The year
            ' condition below depends on this join.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_GROUP_INFO ")
            strSQL.AppendLine("ON ")
            ' Group rows are matched on CERTIFICATION_ID, and each matching group row gives its
            ' own result row.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            '2013/06/10 END
            strSQL.AppendLine("WHERE ")

            '2013/06/12 START
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            '2013/06/12 END

            If csvFlg = False Then

                ''証明書番号
                If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                    ' This is list mode (csvFlg False). Each filter is skipped when its field is
                    ' empty, so with all fields empty every record for the processing year is
                    ' returned. The certificate number is a prefix match because only a trailing %
                    ' is added: "12" finds "1234" but not "0123".
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If

                ''証明書発行状況
                If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                    ' The status value comes from cmbStatus.Tag, indexed by the selected position,
                    ' so Tag must hold a collection that runs parallel to the combo items. An
                    ' empty entry there turns the status filter off. Unlike the other filters,
                    ' this one is an exact equality test, not a LIKE.
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If

                ''生徒氏名
                If Not String.IsNullOrEmpty(txtName.Text) Then
                    ' This is a substring match with % on both sides: "田" matches any name that
                    ' contains it anywhere.
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If

                ''生徒氏名かな
                If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                    ' The kana filter is combined with AND, so filling in both name fields returns
                    ' only rows where both match.
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else

                ''行番号
                strNo = dgvList1.Rows(0).Cells(0).Value.ToString

                ''証明書番号
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strNo) & "' ")

            End If

            ' In CSV mode the only condition besides the year is an exact match on the value in
            ' the first cell of the first row of dgvList1. That grid must have at least one row
            ' with a non-null first cell, or ToString throws before the text is finished.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            ' The result is returned by assigning to the function name. Because AppendLine is
            ' used, the returned text ends with a line break.
            CreateSQL_SelectGroupInfo = strSQL.ToString()

        Catch ex As Exception
            ' Any failure goes back to the caller, and the Finally block still writes the end
            ' trace.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectGroupInfo：終了")
        End Try

    End Function

    '********************************************************************************
    '機能：SQL生成（T_JKSDAITYO_STATE）
    '引数：csvFlg    　  ：true:CSVデータ,false:一覧データ用
    '戻値：String【SQL】 
    '機能説明：T_JKSDAITYO_STATE(JKS対象者情報_支援情報)の取得SQLを生成する
    '********************************************************************************
    Private Function CreateSQL_SelectJksDaityo_State(Optional ByVal csvFlg As Boolean = False) As String

        ' Follows the same pattern as CreateSQL_SelectGroupInfo, but selects the T_JKSDAITYO_STATE
        ' columns themselves and adds no TARGET_YEAR condition. State rows of every year can
        ' therefore come back for a matching certification ID.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_State：開始")

            Dim strSQL As New Text.StringBuilder
            Dim strNo As String

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")

            '2013/06/10 START
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            ' Each state row of a matching base record gives one result row.
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            '2013/06/10 END

            If csvFlg = False Then

                ''証明書番号
                If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                    ' The list-mode filters use the same prefix, equality and substring rules as
                    ' in the group-info query.
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If

                ''証明書発行状況
                If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If

                ''生徒氏名
                If Not String.IsNullOrEmpty(txtName.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If

                ''生徒氏名かな
                If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else

                ''行番号
                strNo = dgvList1.Rows(0).Cells(0).Value.ToString

                ''証明書情報
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strNo) & "' ")

            End If

            ' Rows are sorted by certification ID, then TARGET_YEAR, so the rows for one ID come
            ' out in ascending year order.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR ")

            CreateSQL_SelectJksDaityo_State = strSQL.ToString()

        Catch ex As Exception
            ' Rethrown to the caller after the Finally block logs the end trace.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_State：終了")
        End Try

    End Function

    '********************************************************************************
    '機能：SQL生成（T_JKSDAITYO_TEISHI）
    '引数：csvFlg    　  ：true:CSVデータ,false:一覧データ用
    '戻値：String【SQL】 
    '機能説明：T_JKSDAITYO_TEISHI(JKS対象者情報_停止)の取得SQLを生成する
    '********************************************************************************
    Private Function CreateSQL_SelectJksDaityo_Teishi(Optional ByVal csvFlg As Boolean = False) As String

        ' Builds the SELECT for T_JKSDAITYO_TEISHI rows. The join to T_JKSDAITYO_STATE is used
        ' only to apply the processing-year condition, and no state column is returned.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_Teishi：開始")

            Dim strSQL As New Text.StringBuilder
            Dim strNo As String

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")

            '2013/06/10 START
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI ")
            strSQL.AppendLine("ON ")
            ' An ID with no T_JKSDAITYO_TEISHI row produces no output, because this is an inner
            ' join. An ID with several such rows produces one row for each.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            '2013/06/10 END
            strSQL.AppendLine("WHERE ")
            '2013/06/12 START
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            '2013/06/12 END

            If csvFlg = False Then

                ''証明書番号
                If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                    ' The list-mode filters match those of the group-info query: a prefix match on
                    ' the number, equality on status, and a substring match on both names.
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If

                ''証明書発行状況
                If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If

                ''生徒氏名
                If Not String.IsNullOrEmpty(txtName.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If

                ''生徒氏名かな
                If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else

                ''行番号
                strNo = dgvList1.Rows(0).Cells(0).Value.ToString

                ''証明書情報
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strNo) & "' ")

            End If

            ' Rows are sorted only by certification ID, so this query does not fix the order of
            ' several T_JKSDAITYO_TEISHI rows under one ID.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            CreateSQL_SelectJksDaityo_Teishi = strSQL.ToString()

        Catch ex As Exception
            ' Rethrown to the caller, and the end trace is still written.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_Teishi：終了")
        End Try

    End Function

    '********************************************************************************
    '機能：SQL生成（T_JKSDAITYO_KASAN）
    '引数：csvFlg    　  ：true:CSVデータ,false:一覧データ用
    '戻値：String【SQL】 
    '機能説明：T_JKSDAITYO_KASAN(JKS対象者情報_加算情報)の取得SQLを生成する
    '********************************************************************************
    Private Function CreateSQL_SelectJksDaityo_Kasan(Optional ByVal csvFlg As Boolean = False) As String

        ' Builds the SELECT for T_JKSDAITYO_KASAN rows, using the same base/state join and
        ' processing-year condition as the group-info and T_JKSDAITYO_TEISHI queries.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_Kasan：開始")

            Dim strSQL As New Text.StringBuilder
            Dim strNo As String

            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_KASAN.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")

            '2013/06/10 START
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON ")
            ' Only base records that have at least one T_JKSDAITYO_KASAN row and a state row for
            ' the processing year appear here.
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            '2013/06/10 END
            strSQL.AppendLine("WHERE ")
            '2013/06/12 START
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            '2013/06/12 END

            If csvFlg = False Then

                ''証明書番号
                If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                    ' These are the same optional list-mode filters, each added only when its
                    ' input is non-empty.
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If

                ''証明書発行状況
                If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                    strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If

                ''生徒氏名
                If Not String.IsNullOrEmpty(txtName.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If

                ''生徒氏名かな
                If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                    strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else

                ''行番号
                strNo = dgvList1.Rows(0).Cells(0).Value.ToString

                ''証明書情報
                strSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strNo) & "' ")

            End If

            ' As with T_JKSDAITYO_TEISHI, the order of several rows for one ID is not fixed by
            ' this sort.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            CreateSQL_SelectJksDaityo_Kasan = strSQL.ToString()

        Catch ex As Exception
            ' Rethrown to the caller, and the Finally block logs the end.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CreateSQL_SelectJksDaityo_Kasan：終了")
        End Try

    End Function

#End Region

End Class
