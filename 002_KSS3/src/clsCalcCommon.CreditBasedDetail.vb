' Builds yearly detail rows from per-group monthly unit rows. Each month's FEES, REDUCE and PAY
' amounts are summed across groups, limited to the months from pStDt to pEdDt. An addition amount
' is chosen by a per-month code in htJKSDaityoKasan, and the amounts are rounded, with a
' fractional carry passed from month to month. funcCalcJKSDaityoDetail_Tani fills a clone of a
' caller-supplied schema, one row per year. funcCalcJKSDaityoDetail_TaniForHenkou does the same
' for one certification ID, writes DBNull where a month is suppressed or lies after the end date,
' and drops rows for years later than the end date's year.
Option Explicit On
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Linq

Partial Public Class clsCalcCommon

    ''' <summary>
    ''' 時間帯別の積合計の計算
    ''' </summary>
    ''' <param name="dtSchema"></param>
    ''' <param name="pJKSDaityoUnits"></param>
    ''' <param name="htJKSDaityoState"></param>
    ''' <param name="htJKSDaityoTeishi"></param>
    ''' <param name="htJKSDaityoKasan"></param>
    ''' <param name="pStDt"></param>
    ''' <param name="pEdDt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcCalcJKSDaityoDetail_Tani(ByVal dtSchema As DataTable, _
                                                     ByVal pJKSDaityoUnits As DataTable, _
                                                     ByVal htJKSDaityoState As Hashtable, _
                                                     ByVal htJKSDaityoTeishi As Hashtable, _
                                                     ByVal htJKSDaityoKasan As Hashtable, _
                                                     ByVal pStDt As Date, _
                                                     ByVal pEdDt As Date) As DataTable

        ' Output table; it receives one row per year from intStartYear to intEndYear.
        Dim dtDetail As DataTable = Nothing             '時間帯別データ

        Dim drDetail As DataRow = Nothing

        ' The sentinels start inverted, so with no unit rows the year loop never runs and an empty
        ' clone of dtSchema is returned.
        Dim intStartYear As Integer = 9999 '開始年月さくいん値init年(from H19)
        Dim intEndYear As Integer = 0
        ' The rounding carry is declared outside the year loop, so a remainder from December flows
        ' into January of the next year within one call.
        Dim roundKari As Decimal = 0.0
        Dim decGoukei As Decimal
        Try
            ' Clone copies only the columns, so dtSchema's rows are never altered or returned.
            dtDetail = dtSchema.Clone()

            ' Finds the lowest and highest TARGET_YEAR among the unit rows; CInt means a
            ' non-numeric year raises an exception, which is rethrown.
            For i As Integer = 0 To pJKSDaityoUnits.Rows.Count - 1
                Dim dr As DataRow = pJKSDaityoUnits.Rows(i)
                If intStartYear > CInt(dr("TARGET_YEAR")) Then intStartYear = dr("TARGET_YEAR")
                If intEndYear < CInt(dr("TARGET_YEAR")) Then intEndYear = dr("TARGET_YEAR")
                dr = Nothing
            Next

            ' Every integer year between the extremes is visited, even one with no unit rows, and
            ' such a year still yields a row whose in-range months are zero.
            For Year As Integer = intStartYear To intEndYear
                ' The arrays have indexes 0 to 12; only 1 to 12 are used, one per month, and they
                ' are recreated for each year so sums never leak between years.
                Dim decTatgetTotalFees(12) As Decimal
                Dim decTatgetTotalReduce(12) As Decimal
                Dim decTatgetTotalPay(12) As Decimal
                Dim decTatgetTotalKasan(12) As Decimal
                Dim decTatgetTotalAnbun(12) As Decimal
                Dim drSel() As DataRow = Nothing  '選択行配列
                Dim dt As DataTable = Nothing
                dt = New DataTable
                dt = pJKSDaityoUnits.Clone
                ' Rows for this year are copied into a working table in GROUP_ID order; the sums
                ' do not depend on that order.
                drSel = pJKSDaityoUnits.Select("TARGET_YEAR=" & Year, "GROUP_ID ASC")
                For j As Integer = 0 To drSel.Length - 1
                    dt.Rows.Add(drSel(j).ItemArray)
                Next
                For n As Integer = 0 To dt.Rows.Count - 1
                    Dim drDaityoUnits As DataRow = dt.Rows(n)
                    For i As Integer = 1 To 12
                        ' DateDiff by month compares only year and month, so days are ignored. A
                        ' month counts when it lies between the start month and the end month
                        ' inclusive. A start in April and an end in March of the next year take in
                        ' those twelve months.
                        If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then
                            ' Blank, DBNull or non-numeric cells are skipped, so they add nothing
                            ' instead of raising a conversion error.
                            If Not IsDBNull(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) _
                                 AndAlso Not String.IsNullOrEmpty(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) _
                                 AndAlso IsNumeric(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalFees(i) += drDaityoUnits("FEES_AMOUNT_" & i.ToString)
                            End If
                            If Not IsDBNull(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) _
                                 AndAlso Not String.IsNullOrEmpty(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) _
                                 AndAlso IsNumeric(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalReduce(i) += drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)
                            End If
                            If Not IsDBNull(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) _
                                 AndAlso Not String.IsNullOrEmpty(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) _
                                 AndAlso IsNumeric(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalPay(i) += drDaityoUnits("PAY_AMOUNT_" & i.ToString)
                            End If
                        End If
                    Next
                    drDaityoUnits = Nothing
                Next
                ' The second pass works on the summed, still unrounded totals for each month in
                ' range.
                For i As Integer = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                       AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then
                        ' The addition is computed only when the Kasan check passes. The hashtable
                        ' is indexed by year and then by month: code "3", "4" or "5" selects
                        ' funcGet15Kasan, funcGet20Kasan or funcGet25Kasan. Any other code leaves
                        ' the addition at zero.
                        If funcCalcChkJKSDaityoKasan(Year, i, htJKSDaityoKasan) = True Then
                            If htJKSDaityoKasan(Year)(i) = "3" Then
                                decTatgetTotalKasan(i) = funcGet15Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            ElseIf htJKSDaityoKasan(Year)(i) = "4" Then
                                decTatgetTotalKasan(i) = funcGet20Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            ElseIf htJKSDaityoKasan(Year)(i) = "5" Then
                                decTatgetTotalKasan(i) = funcGet25Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            End If
                        End If
                        ' The allotted total is taken from the unrounded PAY and addition, so
                        ' after rounding it need not equal the rounded PAY plus the rounded
                        ' addition.
                        decTatgetTotalAnbun(i) = decTatgetTotalPay(i) + decTatgetTotalKasan(i)
                        '端数処理=四捨五入
                        decTatgetTotalFees(i) = Math.Floor(decTatgetTotalFees(i) + HOSEI_GAKU)
                        decTatgetTotalReduce(i) = Math.Floor(decTatgetTotalReduce(i) + HOSEI_GAKU)
                        decTatgetTotalPay(i) = Math.Floor(decTatgetTotalPay(i) + HOSEI_GAKU)
                        decTatgetTotalKasan(i) = Math.Floor(decTatgetTotalKasan(i) + HOSEI_GAKU)
                        '端数処理===
                        decGoukei = decTatgetTotalAnbun(i) + roundKari
                        ' The previous carry is added before flooring, and the new carry is the
                        ' unrounded sum minus the rounded result. If 100.3 with no carry rounds to
                        ' 100, a carry of 0.3 is added to the next in-range month's total, so
                        ' small fractions can add up to a whole unit later.
                        decTatgetTotalAnbun(i) = Math.Floor(decTatgetTotalAnbun(i) + HOSEI_GAKU + roundKari)
                        roundKari = decGoukei - decTatgetTotalAnbun(i)
                        ' When rounding went upward the difference is negative; it is dropped
                        ' rather than carried, so the carry never reduces a later month.
                        If roundKari < 0 Then
                            roundKari = 0
                        End If
                    End If
                Next
                ' One new row per year; months outside the date range keep whatever default the
                ' new row holds.
                drDetail = dtDetail.NewRow()
                drDetail("TARGET_YEAR") = Year
                ' Yearly totals are accumulated only from months inside the date range.
                Dim decTatgetTotalFeesTOTAL As Decimal = 0
                Dim decTatgetTotalReduceTOTAL As Decimal = 0
                Dim decTatgetTotalPayTOTAL As Decimal = 0
                Dim decTatgetTotalKasanTOTAL As Decimal = 0
                Dim decTatgetTotalAnbunTOTAL As Decimal = 0
                For i As Integer = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                        AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then
                        drDetail("FEES_AMOUNT_" & i.ToString) = decTatgetTotalFees(i)
                        drDetail("REDUCE_AMOUNT_" & i.ToString) = decTatgetTotalReduce(i)
                        ' VB's And does not short-circuit, so all three checks run. PAY, ADD and
                        ' TOTAL are written only when all three pass; otherwise those cells keep
                        ' the row's default.
                        If funcCalcChkJKSDaityoState(Year, i, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(Year, i, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(Year, i, htJKSDaityoKasan) Then
                            drDetail("PAY_AMOUNT_" & i.ToString) = decTatgetTotalPay(i)
                            drDetail("ADD_AMOUNT_" & i.ToString) = decTatgetTotalKasan(i)
                            drDetail("TOTAL_AMOUNT_" & i.ToString) = decTatgetTotalAnbun(i)
                        End If
                        ' The yearly totals take in every in-range month's computed values,
                        ' including months whose PAY, ADD and TOTAL cells were not written because
                        ' a check failed.
                        decTatgetTotalFeesTOTAL += decTatgetTotalFees(i)
                        decTatgetTotalReduceTOTAL += decTatgetTotalReduce(i)
                        decTatgetTotalPayTOTAL += decTatgetTotalPay(i)
                        decTatgetTotalKasanTOTAL += decTatgetTotalKasan(i)
                        decTatgetTotalAnbunTOTAL += decTatgetTotalAnbun(i)
                    End If
                Next
                drDetail("FEES_TOTAL") = decTatgetTotalFeesTOTAL
                drDetail("REDUCE_TOTAL") = decTatgetTotalReduceTOTAL
                drDetail("PAY_TOTAL") = decTatgetTotalPayTOTAL
                drDetail("ADD_TOTAL") = decTatgetTotalKasanTOTAL
                drDetail("ALL_TOTAL") = decTatgetTotalAnbunTOTAL
                ' The row is added only after all columns are set.
                dtDetail.Rows.Add(drDetail)
            Next

            Return dtDetail
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 時間帯別の積合計の計算((保険者減免による)
    ''' </summary>
    ''' <param name="dtDetail"></param>
    ''' <param name="pJKSDaityoUnits"></param>
    ''' <param name="htJKSDaityoState"></param>
    ''' <param name="htJKSDaityoTeishi"></param>
    ''' <param name="htJKSDaityoKasan"></param>
    ''' <param name="pStDt"></param>
    ''' <param name="pEdDt"></param>
    ''' <param name="strCertificationId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcCalcJKSDaityoDetail_TaniForHenkou(ByVal dtDetail As DataTable, _
                                             ByVal pJKSDaityoUnits As DataTable, _
                                             ByVal htJKSDaityoState As Hashtable, _
                                             ByVal htJKSDaityoTeishi As Hashtable, _
                                             ByVal htJKSDaityoKasan As Hashtable, _
                                             ByVal pStDt As Date, _
                                             ByVal pEdDt As Date, _
                                             ByVal strCertificationId As String) As DataTable

        ' Result table; it receives a row for each processed year, tagged with strCertificationId.
        Dim dtDetailNew As DataTable = Nothing             '時間帯別データ
        Dim dtDetailNewWork As DataTable = Nothing '時間帯別データ作業用
        ' Holds the rows already present in dtDetail for this certification ID; it is later looked
        ' up by year.
        Dim dtPre As DataTable = Nothing  '開始日前三年データ
        Dim drSel() As DataRow = Nothing
        Dim drSel1() As DataRow = Nothing  '選択行配列
        Dim drDetailNew As DataRow = Nothing
        Dim intStartYear As Integer = 9999 '開始年月さくいん値init年(from H19)
        Dim intEndYear As Integer = 0
        Dim roundKari As Decimal = 0.0
        Dim decGoukei As Decimal
        Dim Flg As Boolean
        Try
            '既存被保険者証番号のデータ
            drSel = dtDetail.Select("CERTIFICATION_ID='" & strCertificationId & "'").Clone
            ' Both work tables take dtDetail's columns but none of its rows. The matching existing
            ' rows are imported into dtPre, so dtDetail itself is left unchanged.
            dtDetailNewWork = dtDetail.Clone
            dtPre = dtDetail.Clone
            For Each dr As DataRow In drSel
                dtPre.ImportRow(dr)
            Next
            ' With no unit rows an empty table with dtDetail's columns is returned, before any
            ' year is scanned.
            If pJKSDaityoUnits.Rows.Count = 0 Then
                dtDetailNewWork.Clear()
                Return dtDetailNewWork
            End If
            ' Same year-range scan as in funcCalcJKSDaityoDetail_Tani; a non-numeric TARGET_YEAR
            ' raises an exception, which is rethrown.
            For i As Integer = 0 To pJKSDaityoUnits.Rows.Count - 1
                Dim dr As DataRow = pJKSDaityoUnits.Rows(i)
                If intStartYear > CInt(dr("TARGET_YEAR")) Then intStartYear = dr("TARGET_YEAR")
                If intEndYear < CInt(dr("TARGET_YEAR")) Then intEndYear = dr("TARGET_YEAR")
                dr = Nothing
            Next

            For Year As Integer = intStartYear To intEndYear
                Dim decTatgetTotalFees(12) As Decimal
                Dim decTatgetTotalReduce(12) As Decimal
                Dim decTatgetTotalPay(12) As Decimal
                Dim decTatgetTotalKasan(12) As Decimal
                Dim decTatgetTotalAnbun(12) As Decimal
                ' Reset for each year; it decides whether the year's row is added at the end of
                ' the loop.
                Flg = False
                Dim dt As DataTable = Nothing
                dt = New DataTable
                dt = pJKSDaityoUnits.Clone
                ' Rows for this year are copied in GROUP_ID order into a working table, as in the
                ' first function.
                drSel1 = pJKSDaityoUnits.Select("TARGET_YEAR=" & Year, "GROUP_ID ASC")
                For j As Integer = 0 To drSel1.Length - 1
                    dt.Rows.Add(drSel1(j).ItemArray)
                Next
                For n As Integer = 0 To dt.Rows.Count - 1
                    Dim drDaityoUnits As DataRow = dt.Rows(n)
                    For i As Integer = 1 To 12
                        ' Month inclusion is by year and month only, from pStDt's month to pEdDt's
                        ' month inclusive; blank, DBNull or non-numeric cells are skipped.
                        If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then
                            If Not IsDBNull(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) _
                                AndAlso Not String.IsNullOrEmpty(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) _
                                AndAlso IsNumeric(drDaityoUnits("FEES_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalFees(i) += drDaityoUnits("FEES_AMOUNT_" & i.ToString)
                            End If
                            If Not IsDBNull(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) _
                                 AndAlso Not String.IsNullOrEmpty(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) _
                                 AndAlso IsNumeric(drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalReduce(i) += drDaityoUnits("REDUCE_AMOUNT_" & i.ToString)
                            End If
                            If Not IsDBNull(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) _
                                 AndAlso Not String.IsNullOrEmpty(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) _
                                 AndAlso IsNumeric(drDaityoUnits("PAY_AMOUNT_" & i.ToString)) Then
                                decTatgetTotalPay(i) += drDaityoUnits("PAY_AMOUNT_" & i.ToString)
                            End If
                        End If
                    Next
                    drDaityoUnits = Nothing
                Next
                ' Addition choice, rounding and carry follow the same rules as
                ' funcCalcJKSDaityoDetail_Tani. The carry again persists across years within this
                ' call.
                For i As Integer = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                       AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then

                        If funcCalcChkJKSDaityoKasan(Year, i, htJKSDaityoKasan) = True Then
                            If htJKSDaityoKasan(Year)(i) = "3" Then
                                decTatgetTotalKasan(i) = funcGet15Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            ElseIf htJKSDaityoKasan(Year)(i) = "4" Then
                                decTatgetTotalKasan(i) = funcGet20Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            ElseIf htJKSDaityoKasan(Year)(i) = "5" Then
                                decTatgetTotalKasan(i) = funcGet25Kasan(decTatgetTotalFees(i), decTatgetTotalReduce(i), decTatgetTotalPay(i))
                            End If
                        End If
                        ' The allotted total again comes from the unrounded PAY and addition.
                        decTatgetTotalAnbun(i) = decTatgetTotalPay(i) + decTatgetTotalKasan(i)
                        '端数処理===
                        decTatgetTotalFees(i) = Math.Floor(decTatgetTotalFees(i) + HOSEI_GAKU)
                        decTatgetTotalReduce(i) = Math.Floor(decTatgetTotalReduce(i) + HOSEI_GAKU)
                        decTatgetTotalPay(i) = Math.Floor(decTatgetTotalPay(i) + HOSEI_GAKU)
                        decTatgetTotalKasan(i) = Math.Floor(decTatgetTotalKasan(i) + HOSEI_GAKU)
                        '端数処理===
                        decGoukei = decTatgetTotalAnbun(i) + roundKari
                        ' The carry keeps the positive fraction lost in flooring and feeds it into
                        ' the next in-range month.
                        decTatgetTotalAnbun(i) = Math.Floor(decTatgetTotalAnbun(i) + HOSEI_GAKU + roundKari)
                        roundKari = decGoukei - decTatgetTotalAnbun(i)
                        If roundKari < 0 Then
                            roundKari = 0
                        End If
                    End If
                Next
                ' Looks for an existing row of this year for the certification ID. Both branches
                ' create a fresh row and set Flg, so a row is produced for every year either way,
                ' and existing values are never merged.
                drSel = dtPre.Select("TARGET_YEAR='" & Year.ToString & "'")
                If drSel.Count = 0 Then
                    drDetailNew = dtDetailNewWork.NewRow()
                    Flg = True
                Else
                    drDetailNew = dtDetailNewWork.NewRow()
                    Flg = True
                End If
                ' The certification ID is stamped on each row so the caller can match it to
                ' dtDetail's rows.
                drDetailNew("TARGET_YEAR") = Year
                drDetailNew("CERTIFICATION_ID") = strCertificationId
                Dim decTatgetTotalFeesTOTAL As Decimal = 0
                Dim decTatgetTotalReduceTOTAL As Decimal = 0
                Dim decTatgetTotalPayTOTAL As Decimal = 0
                Dim decTatgetTotalKasanTOTAL As Decimal = 0
                Dim decTatgetTotalAnbunTOTAL As Decimal = 0
                ' Each month falls into one of three cases: inside the range (values written),
                ' after the end month (cleared to DBNull), or before the start month (never
                ' written).
                For i As Integer = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(Year, i)) >= 0 _
                        AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) <= 0 Then
                        drDetailNew("FEES_AMOUNT_" & i.ToString) = decTatgetTotalFees(i)
                        drDetailNew("REDUCE_AMOUNT_" & i.ToString) = decTatgetTotalReduce(i)
                        ' All three checks are evaluated, since And does not short-circuit. When
                        ' any check fails, PAY, ADD and TOTAL are set to DBNull and FEES and
                        ' REDUCE stay filled.
                        If funcCalcChkJKSDaityoState(Year, i, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(Year, i, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(Year, i, htJKSDaityoKasan) Then
                            drDetailNew("PAY_AMOUNT_" & i.ToString) = decTatgetTotalPay(i)
                            drDetailNew("ADD_AMOUNT_" & i.ToString) = decTatgetTotalKasan(i)
                            drDetailNew("TOTAL_AMOUNT_" & i.ToString) = decTatgetTotalAnbun(i)
                        Else
                            drDetailNew("PAY_AMOUNT_" & i.ToString) = System.DBNull.Value
                            drDetailNew("ADD_AMOUNT_" & i.ToString) = System.DBNull.Value
                            drDetailNew("TOTAL_AMOUNT_" & i.ToString) = System.DBNull.Value
                        End If
                    ElseIf DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(Year, i)) > 0 Then
                        ' 資格喪失日後の値をNothingにする
                        drDetailNew("FEES_AMOUNT_" & i.ToString) = System.DBNull.Value
                        drDetailNew("REDUCE_AMOUNT_" & i.ToString) = System.DBNull.Value
                        drDetailNew("PAY_AMOUNT_" & i.ToString) = System.DBNull.Value
                        drDetailNew("ADD_AMOUNT_" & i.ToString) = System.DBNull.Value
                        drDetailNew("TOTAL_AMOUNT_" & i.ToString) = System.DBNull.Value
                    End If
                    ' Totals are read back from the row's cells through convNullToZero. Months
                    ' cleared to DBNull therefore add nothing, so here PAY_TOTAL, ADD_TOTAL and
                    ' ALL_TOTAL leave out months that failed a check, unlike
                    ' funcCalcJKSDaityoDetail_Tani.
                    decTatgetTotalFeesTOTAL += clsCommon.convNullToZero(drDetailNew("FEES_AMOUNT_" & i.ToString))
                    decTatgetTotalReduceTOTAL += clsCommon.convNullToZero(drDetailNew("REDUCE_AMOUNT_" & i.ToString))
                    decTatgetTotalPayTOTAL += clsCommon.convNullToZero(drDetailNew("PAY_AMOUNT_" & i.ToString))
                    decTatgetTotalKasanTOTAL += clsCommon.convNullToZero(drDetailNew("ADD_AMOUNT_" & i.ToString))
                    decTatgetTotalAnbunTOTAL += clsCommon.convNullToZero(drDetailNew("TOTAL_AMOUNT_" & i.ToString))
                Next
                ' The yearly totals are written after all twelve months have been visited.
                drDetailNew("FEES_TOTAL") = decTatgetTotalFeesTOTAL
                drDetailNew("REDUCE_TOTAL") = decTatgetTotalReduceTOTAL
                drDetailNew("PAY_TOTAL") = decTatgetTotalPayTOTAL
                drDetailNew("ADD_TOTAL") = decTatgetTotalKasanTOTAL
                drDetailNew("ALL_TOTAL") = decTatgetTotalAnbunTOTAL
                ' Flg is always True at this point, so each visited year's row is added.
                If Flg = True Then dtDetailNewWork.Rows.Add(drDetailNew)
            Next
            '次の三年データ削除（既存被保険者証番号の）
            drSel = dtDetailNewWork.Select("TARGET_YEAR >'" & funcDate2year(pEdDt).ToString & "'")
            ' Removes rows whose TARGET_YEAR exceeds the value funcDate2year gives for pEdDt. Such
            ' rows exist only when the unit data holds later years. Removal iterates over the
            ' array returned by Select, not over the Rows collection being changed.
            If drSel.Count > 0 Then
                For Each dr As DataRow In drSel
                    dtDetailNewWork.Rows.Remove(dr)
                Next
            End If
            ' The returned table holds only rows for strCertificationId; dtDetail and
            ' pJKSDaityoUnits are not modified.
            Return dtDetailNewWork
        Catch ex As Exception
            Throw ex
        End Try
    End Function


End Class
