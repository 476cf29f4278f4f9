' Builds the yearly view of a payment-record inquiry form: one grid with remaining months and
' units, one with group registrations that start in the chosen fiscal year, and a month-by-month
' amount table. All data come from the shared in-memory dataset g_dstData, filtered by
' certification ID and target year. MakeComboShoriNendoFromJksDaityoState must run before
' setDataGridViewDispNendo, because the year combo shows era-style text while its Tag holds the
' raw year strings, read at the same SelectedIndex. getDataKasangaku sorts the monthly add-on
' amounts into three 12-slot arrays by category codes "3", "4" and "5", which the grid routine
' totals and shows. Every method logs its start and end at trace level and rethrows any exception
' to its caller.
Option Explicit On
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Text
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf
Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' データグリッドにデータを表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridViewDispNendo(ByVal p_strCertificationId As String)
        ' Row arrays hold the filtered results for this ID and year; in the base, state, detail
        ' and add-on tables at most the first matching row is read.
        Dim drJKSDAITYO_BASE() As DataRow = Nothing
        Dim drJKSDAITYO_DETAIL() As DataRow = Nothing
        Dim drJKSDAITYO_STATE() As DataRow = Nothing
        Dim drJKSDAITYO_KASAN() As DataRow = Nothing

        ' Whole tables, not filtered rows, are passed to the clsCalcCommon helpers, which receive
        ' the certification ID separately.
        Dim dtJKSDAITYO_BASE As DataTable = Nothing
        Dim dtJKSDAITYO_STATE As DataTable = Nothing
        Dim dtJKSDAITYO_TEISHI As DataTable = Nothing
        Dim dtGROUP_INFO As DataTable = Nothing
        Dim dateStartDt As Date
        Dim dateCurrentNendoStart As Date

        Dim strZankikan As String = ""
        Dim strZanTanni As String = ""

        ' Each array has 12 slots: index 0 is month column 1, index 11 is column 12. Slots start
        ' as Nothing, and getDataKasangaku fills only months whose category matches.
        Dim strKasan15(11) As String
        Dim strKasan20(11) As String
        Dim strKasan25(11) As String

        ' Year totals for the three add-on rows, shown in subtotal column 13.
        Dim intKasan15All As Integer = 0
        Dim intKasan20All As Integer = 0
        Dim intKasan25All As Integer = 0
        
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]setDataGridViewDispNendo：開始")
            'データグリッドクリア
            dgvList4.Rows.Clear()
            ' Grids are cleared first so that picking another year replaces their rows instead of
            ' appending to them.
            dgvList5.Rows.Clear()
            dgvList6.Rows.Clear()
            'データ検索
            Dim strNendo As String = cmbNendo.Tag(cmbNendo.SelectedIndex).ToString()    '対象年度
            ' Base rows are filtered by ID only; state, detail and add-on rows are also filtered
            ' by TARGET_YEAR.
            drJKSDAITYO_BASE = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            drJKSDAITYO_STATE = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & strNendo & "'")
            drJKSDAITYO_DETAIL = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & strNendo & "'")
            drJKSDAITYO_KASAN = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & strNendo & "'")
            ' The fiscal year runs from April to March: "2020" gives "2020-04-01" to "2021-03-31".
            ' Group rows are matched by string comparison of START_YM, so its text must sort in
            ' the same order as these bounds.
            Dim strFromNendo As String = strNendo & "-04-01"
            ' "2020" becomes 2020.0, plus one gives 2021, and CStr returns "2021".
            Dim strToNendo As String = CStr(CDbl(strNendo) + 1) & "-03-31"
            Dim drGroupInfo() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select  _
                            ("CERTIFICATION_ID = '" & p_strCertificationId & "' AND " & _
                            "(START_YM >= '" & strFromNendo & "' AND START_YM <= '" & strToNendo & "')")
            dtJKSDAITYO_BASE = g_dstData.Tables("T_JKSDAITYO_BASE")
            dtJKSDAITYO_TEISHI = g_dstData.Tables("T_JKSDAITYO_TEISHI")
            dtJKSDAITYO_STATE = g_dstData.Tables("T_JKSDAITYO_STATE")
            dtGROUP_INFO = g_dstData.Tables("T_GROUP_INFO")
            ' This needs at least one base row for the ID; an empty result throws here. The start
            ' is then clamped: a start of 2019-10-01 viewed for year 2020 is moved to 2020-04-01.
            dateStartDt = drJKSDAITYO_BASE(0)("START_DT")
            dateCurrentNendoStart = CDate(cmbNendo.Tag(cmbNendo.SelectedIndex).ToString() & "-04-01")
            If dateStartDt < dateCurrentNendoStart Then
                dateStartDt = dateCurrentNendoStart
            End If

            ' Remaining months get the suffix "月"; the units string is used exactly as returned.
            strZankikan = clsCalcCommon.funcGetZankikan(p_strCertificationId, dateStartDt, dtJKSDAITYO_BASE, dtJKSDAITYO_TEISHI, dtJKSDAITYO_STATE) & "月"
            strZanTanni = clsCalcCommon.funcGetZanTanni(p_strCertificationId, dateStartDt, dtJKSDAITYO_BASE, dtGROUP_INFO)

            Call getDataKasangaku(p_strCertificationId, strNendo, strKasan15, strKasan20, strKasan25)

            ' Empty strings become Nothing, so blank and unset months reach convNullToZero and
            ' ConvNullToZeroByJukyuStatus in the same form.
            For i As Integer = 1 To 12
                If strKasan15(i - 1) = "" Then
                    strKasan15(i - 1) = Nothing
                End If
                If strKasan20(i - 1) = "" Then
                    strKasan20(i - 1) = Nothing
                End If
                If strKasan25(i - 1) = "" Then
                    strKasan25(i - 1) = Nothing
                End If
                ' Totals add all 12 months whatever their status, while the monthly cells below go
                ' through the status-based conversion.
                intKasan15All += clsCommon.convNullToZero(strKasan15(i - 1))
                intKasan20All += clsCommon.convNullToZero(strKasan20(i - 1))
                intKasan25All += clsCommon.convNullToZero(strKasan25(i - 1))
            Next
            ' With no state row for the year, nothing is added and the grids stay empty.
            If drJKSDAITYO_STATE.Length > 0 Then
                'グリッドにデータを表示
                '残期間・残単位
                dgvList4.Rows.Add(strZankikan, strZanTanni)
                If drGroupInfo.Length > 0 Then
                    For iRow As Integer = 0 To drGroupInfo.Length - 1
                        ' PLAN_BASE_AMOUNT is converted by convArbcharDecimal and rounded down to
                        ' zero decimals before display.
                        dgvList5.Rows.Add(drGroupInfo(iRow)!GROUP_NAME _
                                         , drGroupInfo(iRow)!UNITS _
                                         , clsCommon.cnvDateYearMonth(drGroupInfo(iRow)!START_YM) _
                                         , drGroupInfo(iRow)!REGISTER_KIKAN _
                                         , drGroupInfo(iRow)!CREDIT_REGISTER_UNITS _
                                         , clsCalcCommon.funcRoundDown(clsCommon.convArbcharDecimal(drGroupInfo(iRow)!PLAN_BASE_AMOUNT), 0) _
                                         , drGroupInfo(iRow)!BIKOU _
                                         )
                    Next
                End If

                '2行目以降（月）
                dgvList6.Rows.Add(8)
                ' Eight rows in fixed order: status, fees, reduction, base, add-on 1.5, 2.0, 2.5,
                ' payment. Column 0 holds the labels, columns 1 to 12 hold months (column n reads
                ' the fields ending in n), and column 13 holds subtotals. Later code addresses
                ' these rows by index.
                dgvList6.Rows(0).Cells(0).Value = C_CATEGORY_STATUS
                dgvList6.Rows(1).Cells(0).Value = "授業料"
                dgvList6.Rows(2).Cells(0).Value = "減免額"
                dgvList6.Rows(3).Cells(0).Value = "基準額"
                dgvList6.Rows(4).Cells(0).Value = "加算1.5倍"
                dgvList6.Rows(5).Cells(0).Value = "加算2.0倍"
                dgvList6.Rows(6).Cells(0).Value = "加算2.5倍"
                dgvList6.Rows(7).Cells(0).Value = "支給額"
                '１月～１２月
                For intCnt As Integer = 1 To 12
                    'ステータスコードをグリッド用テキストに変換して表示
                    dgvList6.Rows(0).Cells(intCnt).Value = clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drJKSDAITYO_STATE(0)("JUKYU_STATE_" & CStr(intCnt)).ToString)
                Next
                ' The status row has no subtotal.
                dgvList6.Rows(0).Cells(13).Value = ""

                ' With a detail row, amounts come from its columns; without one, only
                ' status-derived values are shown.
                If drJKSDAITYO_DETAIL.Length > 0 Then
                    For intCnt As Integer = 1 To 12
                        'そのセルのステータスを取得
                        Dim strStatus As String = drJKSDAITYO_STATE(0)("JUKYU_STATE_" & CStr(intCnt)).ToString

                        ' Without an add-on row the category stays "", and that is what the
                        ' conversion receives.
                        Dim strKasanKbn As String = ""
                        If drJKSDAITYO_KASAN.Length > 0 Then
                            strKasanKbn = drJKSDAITYO_KASAN(0)("KASAN_KBN_" & CStr(intCnt)).ToString      '加算区分
                        End If
                        ' Fees and reduction are shown as stored. Base, add-on and payment amounts
                        ' pass through ConvNullToZeroByJukyuStatus with the month's status. Each
                        ' add-on row passes its own code ("3", "4", "5"), the same codes
                        ' getDataKasangaku uses to choose its array.
                        dgvList6.Rows(1).Cells(intCnt).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("FEES_AMOUNT_" & CStr(intCnt)).ToString)
                        dgvList6.Rows(2).Cells(intCnt).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("REDUCE_AMOUNT_" & CStr(intCnt)).ToString)
                        dgvList6.Rows(3).Cells(intCnt).Value = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strStatus, drJKSDAITYO_DETAIL(0)("PAY_AMOUNT_" & CStr(intCnt)).ToString, "", ""))
                        dgvList6.Rows(4).Cells(intCnt).Value = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strStatus, strKasan15(intCnt - 1), strKasanKbn, "3"))
                        dgvList6.Rows(5).Cells(intCnt).Value = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strStatus, strKasan20(intCnt - 1), strKasanKbn, "4"))
                        dgvList6.Rows(6).Cells(intCnt).Value = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strStatus, strKasan25(intCnt - 1), strKasanKbn, "5"))
                        dgvList6.Rows(7).Cells(intCnt).Value = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strStatus, drJKSDAITYO_DETAIL(0)("TOTAL_AMOUNT_" & CStr(intCnt)).ToString, "", ""))
                    Next
                    '小計
                    dgvList6.Rows(1).Cells(13).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("FEES_TOTAL").ToString)
                    ' Subtotals for fees, reduction, base and payment come from the detail row's
                    ' *_TOTAL columns.
                    dgvList6.Rows(2).Cells(13).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("REDUCE_TOTAL").ToString)
                    dgvList6.Rows(3).Cells(13).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("PAY_TOTAL").ToString)
                    ' Add-on subtotals are the integers summed earlier, not stored totals.
                    dgvList6.Rows(4).Cells(13).Value = intKasan15All
                    dgvList6.Rows(5).Cells(13).Value = intKasan20All
                    dgvList6.Rows(6).Cells(13).Value = intKasan25All
                    dgvList6.Rows(7).Cells(13).Value = clsCommon.convArbchar(drJKSDAITYO_DETAIL(0)("ALL_TOTAL").ToString)
                Else
                    ' With no detail row, values come only from status and add-on category with an
                    ' empty amount; the fees and reduction rows stay blank for every month.
                    Dim strYOKAN As String = ""
                    Dim strKASAN1_5 As String = ""
                    Dim strKASAN2_0 As String = ""
                    Dim strKASAN2_5 As String = ""
                    Dim strTOTAL As String = ""

                    For intCnt As Integer = 1 To 12
                        Dim strStatus As String = drJKSDAITYO_STATE(0)("JUKYU_STATE_" & CStr(intCnt)).ToString

                        Dim strKasanKbn As String = ""
                        If drJKSDAITYO_KASAN.Length > 0 Then
                            strKasanKbn = drJKSDAITYO_KASAN(0)("KASAN_KBN_" & CStr(intCnt)).ToString      '加算区分
                        End If

                        strYOKAN = clsCommon.ConvNullToZeroByJukyuStatus(strStatus, "", "", "")
                        strKASAN1_5 = clsCommon.ConvNullToZeroByJukyuStatus(strStatus, "", strKasanKbn, "3")
                        strKASAN2_0 = clsCommon.ConvNullToZeroByJukyuStatus(strStatus, "", strKasanKbn, "4")
                        strKASAN2_5 = clsCommon.ConvNullToZeroByJukyuStatus(strStatus, "", strKasanKbn, "5")
                        strYOKAN = clsCommon.ConvNullToZeroByJukyuStatus(strStatus, "", "", "")
                        ' The payment row (7) receives the same value as the base row.
                        dgvList6.Rows(3).Cells(intCnt).Value = clsCommon.convArbchar(strYOKAN)
                        dgvList6.Rows(4).Cells(intCnt).Value = clsCommon.convArbchar(strKASAN1_5)
                        dgvList6.Rows(5).Cells(intCnt).Value = clsCommon.convArbchar(strKASAN2_0)
                        dgvList6.Rows(6).Cells(intCnt).Value = clsCommon.convArbchar(strKASAN2_5)
                        dgvList6.Rows(7).Cells(intCnt).Value = clsCommon.convArbchar(strYOKAN)
                    Next

                    ' Subtotals are set to 0 for rows 1 to 7, including fees and reduction, which
                    ' have no monthly values.
                    For i As Integer = 1 To 7
                        '小計
                        dgvList6.Rows(i).Cells(13).Value = 0
                    Next
                End If

                ' The outer variable walks rows 1 to 7 and the inner one walks columns 1 to 13.
                ' Row 0, which holds status text, keeps its default style, while the amount cells
                ' get currency format with no decimals, aligned right.
                For intCol As Integer = 1 To 7
                    For intRow As Integer = 1 To 13
                        dgvList6.Rows(intCol).Cells(intRow).Style.Format = "C0"
                        dgvList6.Rows(intCol).Cells(intRow).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Next
                Next
            End If
        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            ' The end log is written on both success and error.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]setDataGridViewDispNendo：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 指定された条件で大臣の認定IDを返す
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getCertificationId() As String
        ' alSelect goes to the selection dialog; after the dialog closes, its first element, if
        ' any, is taken as the ID.
        Dim alSelect As New ArrayList
        Dim strCertificationID As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]selectCertificationId：開始")

            '認定IDの検索件数によって処理を分ける
            Select Case g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count
                ' With zero base rows no case matches and "" is returned.
                Case 1      '1件
                    '大臣認定IDを保持
                    strCertificationID = g_dstData.Tables("T_JKSDAITYO_BASE").Rows(0)("CERTIFICATION_ID").ToString
                Case Is >= 2    '2件以上
                    '大臣認定を選択する
                    '子画面の表示
                    Dim frmPRSS010002 As New frmPRSS010002(g_dstData, alSelect)
                    ' ShowDialog is modal, so alSelect is read only after the dialog closes. A
                    ' form shown this way is not disposed when closed, hence the explicit Dispose.
                    frmPRSS010002.ShowDialog()
                    frmPRSS010002.Dispose()

                    ' If nothing was added, for example when the dialog was cancelled, the result
                    ' stays "".
                    If alSelect.Count > 0 Then
                        strCertificationID = alSelect(0).ToString
                    End If
            End Select
        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]selectCertificationId：終了")
        End Try

        Return strCertificationID
    End Function
    ''' <summary>
    ''' 単位制の設定値を取得する
    ''' </summary>
    ''' <param name="p_intCreditFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getColumnTannisei(ByVal p_intCreditFlg As Integer) As String
        ' The result is "単位制" only when the flag passes CheckSetValue and equals 1; otherwise it
        ' is "".
        Dim ColumnTannisei As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getColumnTannisei：開始")

            If clsCommon.CheckSetValue(p_intCreditFlg) Then
                If p_intCreditFlg = "1" Then
                    ColumnTannisei = "単位制"
                End If
            End If

        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getColumnTannisei：終了")
        End Try

        Return ColumnTannisei
    End Function
    ''' <summary>
    ''' 単位制の設定値を取得する
    ''' </summary>
    ''' <param name="p_intCreditFlg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckTannisei(ByVal p_intCreditFlg As Integer, ByVal p_drRow As DataRow, ByVal p_strColumnName As String) As String
        ' The column value is returned as text only when the flag is 1; otherwise "". Unlike
        ' getColumnTannisei, there is no CheckSetValue test.
        Dim strResult As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getTannisei：開始")

            If p_intCreditFlg = "1" Then
                strResult = p_drRow(p_strColumnName).ToString
            End If

        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getTannisei：終了")
        End Try

        Return strResult
    End Function
    ''' <summary>
    ''' 処理年度リストを作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeComboShoriNendoFromJksDaityoState(ByVal p_CertificationId As String)
        ' alSelect runs parallel to the combo items, and index i of each belongs to the same state
        ' row.
        Dim alSelect As New ArrayList
        Dim drSelect() As DataRow
        Dim strSelect As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]MakeComboShoriNendoFromJksDaityoState：開始")

            'コンボクリア
            cmbNendo.Items.Clear()
            '対象データを取得
            drSelect = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_CertificationId & "'")

            '対象データから変数にデータセット
            For iRow As Integer = 0 To drSelect.Length - 1
                ' The raw TARGET_YEAR is kept for filtering, while the item text is its era-style
                ' conversion.
                strSelect = drSelect(iRow)("TARGET_YEAR")
                cmbNendo.Items.Add(clsWarekiCommon.str2YyWareki(strSelect, clsWarekiCommon.enYearType.e03GanYaerDo))
                alSelect.Add(strSelect)
            Next

            ' Tag is replaced on each rebuild, so the lists stay aligned with the new items.
            cmbNendo.Tag = alSelect
            '先頭を選択
            cmbNendo.SelectedIndex = 0
            ' DropDownList prevents free text, so every selection has a matching Tag entry.
            cmbNendo.DropDownStyle = ComboBoxStyle.DropDownList

        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]MakeComboShoriNendoFromJksDaityoState：終了")
        End Try

    End Sub
    ''' <summary>
    ''' 加算額を取得する
    ''' </summary>
    ''' <param name="p_strKasan15"></param>
    ''' <param name="p_strKasan20"></param>
    ''' <param name="p_strKasan25"></param>
    ''' <remarks></remarks>
    Private Sub getDataKasangaku(ByVal p_strCertificationId As String, ByVal p_strTargetYear As String, ByRef p_strKasan15() As String, ByRef p_strKasan20() As String, ByRef p_strKasan25() As String)
        ' The caller's arrays are filled in place. Slots are never cleared here, so months with
        ' other categories keep what they held before (Nothing for the caller's new arrays).
        Dim drJKSDAITYO_DETAIL() As DataRow
        Dim drJKSDAITYO_KASAN() As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getDataKasangaku：開始")
            '計算エンジンへデータを渡すデータテーブルを再セットする
            drJKSDAITYO_DETAIL = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & p_strTargetYear & "'")
            drJKSDAITYO_KASAN = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & p_strTargetYear & "'")

            ' Both a detail row and an add-on row are needed; if either is missing, the arrays are
            ' left untouched.
            If drJKSDAITYO_DETAIL.Length > 0 AndAlso drJKSDAITYO_KASAN.Length > 0 Then
                For intCnt As Integer = 1 To 12
                    ' Each month's category decides which array gets ADD_AMOUNT_n, and other codes
                    ' are ignored. Example: KASAN_KBN_4 = "4" puts ADD_AMOUNT_4 into
                    ' p_strKasan20(3).
                    If clsCommon.CheckSetValue(drJKSDAITYO_KASAN(0)("KASAN_KBN_" & CStr(intCnt))) Then
                        Dim strCheck As String = drJKSDAITYO_KASAN(0)("KASAN_KBN_" & CStr(intCnt)).ToString
                        If strCheck = "3" Then      'KASAN_KBN_1～KASAN_KBN_12が「3」のとき
                            p_strKasan15(intCnt - 1) = drJKSDAITYO_DETAIL(0)("ADD_AMOUNT_" & CStr(intCnt)).ToString
                        ElseIf strCheck = "4" Then      'KASAN_KBN_1～KASAN_KBN_12が「4」のとき
                            p_strKasan20(intCnt - 1) = drJKSDAITYO_DETAIL(0)("ADD_AMOUNT_" & CStr(intCnt)).ToString
                        ElseIf strCheck = "5" Then      'KASAN_KBN_1～KASAN_KBN_12が「5」のとき
                            p_strKasan25(intCnt - 1) = drJKSDAITYO_DETAIL(0)("ADD_AMOUNT_" & CStr(intCnt)).ToString
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            '呼び出し元にエラーを投げる
            Throw ex
        Finally
            ' The end log is written even when an exception is rethrown.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS010001][支給実績照会]getDataKasangaku：終了")
        End Try
    End Sub

End Class
