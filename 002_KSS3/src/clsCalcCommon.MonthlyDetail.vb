' Builds and reads per-year tables of monthly amounts for a ledger, where each row holds one
' TARGET_YEAR, twelve numbered month slots for fees, reduction, pay, add and total, and the
' matching yearly totals. funcCalcJKSDaityoDetail builds new rows from one set of flat amounts.
' funcCalcJKSDaityoDetailForHenkou rewrites the rows of one certification from per-month
' hashtables: it keeps months before the change, overwrites months inside it and clears months
' after it. In both, a month gets pay, add and total only when the state, stop and add checks all
' pass. funcGetSikyuGetsugaku and funcGetSikyuNendogaku read one month value or one yearly total
' back from such a table, and their overloads first narrow it to a single CERTIFICATION_ID. The
' remaining helpers return a table's columns from the database without rows, and derive a benefit
' end date.
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class clsCalcCommon

    ''' <summary>
    ''' 自立支援医療（心身障害者対策）の日数内訳を計算して返します。
    ''' </summary>
    ''' <param name="dtSchema">日数内訳のスキーマテーブル</param>
    ''' <param name="pStDt">計算期間の開始日（適用開始日)</param>
    ''' <param name="pEdDt">計算期間の終了日（適用終了日)</param>
    ''' <param name="pJugyoryo">適用開始時点の受給者番号に分類されている総額表の利用者負担額</param>
    ''' <param name="pGenmengaku">適用開始時点の受給者番号に分類されている総額表の負担軽減額</param>
    ''' <param name="pGendogaku">適用開始時点の受給者番号に分類されている総額表の負担上限月額</param>
    ''' <param name="htJKSDaityoState">自立支援_台帳_状態管理</param>
    ''' <param name="htJKSDaityoTeishi">自立支援_台帳_停止</param>
    ''' <param name="htJKSDaityoKasan">自立支援_台帳_加算</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcCalcJKSDaityoDetail( _
                                                ByVal dtSchema As DataTable, _
                                                ByVal pStDt As Date, _
                                                ByVal pEdDt As Date, _
                                                ByVal pJugyoryo As Decimal, _
                                                ByVal pGenmengaku As Decimal, _
                                                ByVal pGendogaku As Decimal, _
                                                ByVal htJKSDaityoState As Hashtable, _
                                                ByVal htJKSDaityoTeishi As Hashtable, _
                                                ByVal htJKSDaityoKasan As Hashtable) As DataTable
        Dim dt As DataTable = Nothing
        Dim dr As DataRow = Nothing
        Dim nobj_01_FeesTotal As Decimal
        Dim nobj_02_ReduceTotal As Decimal
        Dim nobj_03_PayTotal As Decimal
        Dim nobj_04_KasanTotal As Decimal
        Dim nobj_05_AllTotal As Decimal
        ' Each array has 13 slots, and index 0 is never written. Slots 1 to 12 are the month
        ' numbers shared by funcYearMhNo2Date and the _1 to _12 column suffixes.
        Dim nobj_01_FeesAmount(12) As Decimal
        Dim nobj_02_ReduceAmount(12) As Decimal
        Dim nobj_03_PayAmount(12) As Decimal
        Dim nobj_04_KasanAmount(12) As Decimal
        Dim nobj_05_AllTotal2(12) As Decimal
        Dim numTargetYear As Integer
        Dim intNo As Integer
        Dim nobjNo As Integer

        Try

            ' Clone copies only the columns of dtSchema, so the result starts empty and dtSchema
            ' itself never receives rows.
            dt = dtSchema.Clone

            ' One output row is built for each year from the start date's year to the end date's
            ' year, as funcDate2year reports them. When both dates fall in the same year the loop
            ' runs once.
            For numTargetYear = funcDate2year(pStDt) To funcDate2year(pEdDt)

                ' The arrays are reset to zeros for each year. Months outside the period, or
                ' months failing the checks, then add 0 to the totals instead of a value left from
                ' the previous year.
                ReDim nobj_01_FeesAmount(12)
                ReDim nobj_02_ReduceAmount(12)
                ReDim nobj_03_PayAmount(12)
                ReDim nobj_04_KasanAmount(12)
                ReDim nobj_05_AllTotal2(12)

                For nobjNo = 1 To 12

                    ' A month slot is in the period when its date falls in or after pStDt's month
                    ' and in or before pEdDt's month. DateDiff by month ignores the day, so a
                    ' start late in a month still includes that whole month.
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(numTargetYear, nobjNo)) >= 0 AndAlso _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(numTargetYear, nobjNo)) <= 0 Then

                        ' Fees and reduction are filled for every in-period month, even when the
                        ' checks below fail.
                        nobj_01_FeesAmount(nobjNo) = pJugyoryo
                        nobj_02_ReduceAmount(nobjNo) = pGenmengaku

                        ' All three checks must return True before the month gets pay, add and
                        ' total amounts.
                        If _
                            funcCalcChkJKSDaityoState(numTargetYear, nobjNo, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(numTargetYear, nobjNo, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(numTargetYear, nobjNo, htJKSDaityoKasan) _
                        Then

                            ' funcGetRitubun receives the same three flat amounts for every
                            ' passing month, so the pay amount is identical across those months.
                            nobj_03_PayAmount(nobjNo) = funcGetRitubun(pJugyoryo, pGenmengaku, pGendogaku)
                            ' The add code stored for this year and month slot picks the helper:
                            ' "3", "4" and "5" each call a different function, and any other code
                            ' leaves the add amount at 0. The indexing expects htJKSDaityoKasan to
                            ' hold a month-indexable entry for numTargetYear.
                            If htJKSDaityoKasan(numTargetYear)(nobjNo) = "3" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet15Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            ElseIf htJKSDaityoKasan(numTargetYear)(nobjNo) = "4" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet20Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            ElseIf htJKSDaityoKasan(numTargetYear)(nobjNo) = "5" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet25Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            End If
                            ' The total is pay plus add. For example, pay 5000 with add 1000 gives
                            ' 6000, and with no matching add code the total equals pay.
                            nobj_05_AllTotal2(nobjNo) = nobj_03_PayAmount(nobjNo) + nobj_04_KasanAmount(nobjNo)
                        End If

                    End If

                Next

                ' The new row joins dt only after its month columns and totals are all set.
                dr = dt.NewRow
                dr.Item("TARGET_YEAR") = numTargetYear

                nobj_01_FeesTotal = 0
                nobj_02_ReduceTotal = 0
                nobj_03_PayTotal = 0
                nobj_04_KasanTotal = 0
                nobj_05_AllTotal = 0

                ' The second pass repeats the period test and the checks, so it writes exactly the
                ' month columns the first pass computed.
                For intNo = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(numTargetYear, intNo)) >= 0 AndAlso _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(numTargetYear, intNo)) <= 0 Then

                        dr.Item("FEES_AMOUNT_" + intNo.ToString) = nobj_01_FeesAmount(intNo)
                        dr.Item("REDUCE_AMOUNT_" + intNo.ToString) = nobj_02_ReduceAmount(intNo)

                        ' When the checks fail, the PAY, ADD and TOTAL columns for that month stay
                        ' unassigned on the new row, so they keep the default of the cloned
                        ' column.
                        If _
                            funcCalcChkJKSDaityoState(numTargetYear, intNo, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(numTargetYear, intNo, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(numTargetYear, intNo, htJKSDaityoKasan) _
                        Then
                            dr.Item("PAY_AMOUNT_" + intNo.ToString) = nobj_03_PayAmount(intNo)
                            dr.Item("ADD_AMOUNT_" + intNo.ToString) = nobj_04_KasanAmount(intNo)
                            dr.Item("TOTAL_AMOUNT_" + intNo.ToString) = nobj_05_AllTotal2(intNo)
                        End If

                        ' Only in-period months are summed. A month that failed the checks still
                        ' adds its fees and reduction, but adds 0 for pay, add and total because
                        ' those array slots were reset.
                        nobj_01_FeesTotal = nobj_01_FeesTotal + nobj_01_FeesAmount(intNo)
                        nobj_02_ReduceTotal = nobj_02_ReduceTotal + nobj_02_ReduceAmount(intNo)
                        nobj_03_PayTotal = nobj_03_PayTotal + nobj_03_PayAmount(intNo)
                        nobj_04_KasanTotal = nobj_04_KasanTotal + nobj_04_KasanAmount(intNo)
                        nobj_05_AllTotal = nobj_05_AllTotal + nobj_05_AllTotal2(intNo)

                    End If

                Next

                ' For example, a period covering three months of this year with fees of 10000 each
                ' gives a FEES_TOTAL of 30000.
                dr.Item("FEES_TOTAL") = nobj_01_FeesTotal
                dr.Item("REDUCE_TOTAL") = nobj_02_ReduceTotal
                dr.Item("PAY_TOTAL") = nobj_03_PayTotal
                dr.Item("ADD_TOTAL") = nobj_04_KasanTotal
                dr.Item("ALL_TOTAL") = nobj_05_AllTotal

                dt.Rows.Add(dr)

            Next

            Return dt

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 自立支援医療（心身障害者対策）の日数内訳に一部変更された月額を計算して返します。
    ''' </summary>
    ''' <param name="dtDetail">計算前の日数内訳著テーブル</param>
    ''' <param name="pStDt">変更月額の開始日（適用開始日)</param>
    ''' <param name="pEdDt">変更月額の終了日(適用終了日)</param>
    ''' <param name="pHtJugyoryo">今回の一部変更で変更された台帳利用者負担額</param>
    ''' <param name="pHtGenmengaku">今回の一部変更で変更された台帳負担軽減額</param>
    ''' <param name="pGendogaku">負担上限月額</param>
    ''' <param name="htJKSDaityoState">自立支援_台帳_状態管理</param>
    ''' <param name="htJKSDaityoTeishi">自立支援_台帳_停止</param>
    ''' <param name="htJKSDaityoKasan">自立支援_台帳_加算</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcCalcJKSDaityoDetailForHenkou( _
                                                ByVal dtDetail As DataTable, _
                                                ByVal pStDt As Date, _
                                                ByVal pEdDt As Date, _
                                                ByRef pHtJugyoryo As Hashtable, _
                                                ByRef pHtGenmengaku As Hashtable, _
                                                ByVal pGendogaku As Decimal, _
                                                ByVal htJKSDaityoState As Hashtable, _
                                                ByVal htJKSDaityoTeishi As Hashtable, _
                                                ByVal htJKSDaityoKasan As Hashtable, _
                                                ByVal strCertificationId As String) As DataTable
        Dim dt As DataTable = Nothing
        Dim dr As DataRow = Nothing
        Dim dtDB As DataTable = Nothing
        Dim rows() As DataRow = Nothing
        Dim nobj_01_FeesTotal As Decimal
        Dim nobj_02_ReduceTotal As Decimal
        Dim nobj_03_PayTotal As Decimal
        Dim nobj_04_KasanTotal As Decimal
        Dim nobj_05_AllTotal As Decimal
        Dim nobj_01_FeesAmount(12) As Decimal
        Dim nobj_02_ReduceAmount(12) As Decimal
        Dim nobj_03_PayAmount(12) As Decimal
        Dim nobj_04_KasanAmount(12) As Decimal
        Dim nobj_05_AllTotal2(12) As Decimal
        Dim numTargetYear As Integer
        Dim intNo As Integer
        Dim nobjNo As Integer
        ' InsFlag marks that dr is a newly created row that still has to be added to dt. An
        ' existing row is edited in place and needs no add.
        Dim InsFlag As Boolean
        Dim dr2 As DataRow

        Try


            ' Only the rows of strCertificationId are taken. Clone copies the array of row
            ' references, not the rows themselves.
            rows = dtDetail.Select("CERTIFICATION_ID='" & strCertificationId & "'").Clone
            ' dt gets dtDetail's columns but no rows, and ImportRow then copies each selected row
            ' into it. Edits below therefore change the copies and leave dtDetail unchanged.
            dt = dtDetail.Clone()
            For Each dr1 As DataRow In rows
                dt.ImportRow(dr1)
            Next


            ' Only years from the change's start year to its end year are rewritten. Other
            ' imported years stay as they were, except later years, which are removed after the
            ' loop.
            For numTargetYear = funcDate2year(pStDt) To funcDate2year(pEdDt)

                ' The arrays are cleared for each year, so a month outside the change, or a month
                ' failing the checks, cannot carry a value over from the previous year.
                ReDim nobj_01_FeesAmount(12)
                ReDim nobj_02_ReduceAmount(12)
                ReDim nobj_03_PayAmount(12)
                ReDim nobj_04_KasanAmount(12)
                ReDim nobj_05_AllTotal2(12)

                InsFlag = False

                For nobjNo = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(numTargetYear, nobjNo)) >= 0 AndAlso _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(numTargetYear, nobjNo)) <= 0 Then

                        ' Here fees and reduction can vary by month. Both hashtables are indexed
                        ' first by year and then by month slot, and they need entries for every
                        ' in-period month.
                        nobj_01_FeesAmount(nobjNo) = pHtJugyoryo(numTargetYear)(nobjNo)
                        nobj_02_ReduceAmount(nobjNo) = pHtGenmengaku(numTargetYear)(nobjNo)

                        If _
                            funcCalcChkJKSDaityoState(numTargetYear, nobjNo, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(numTargetYear, nobjNo, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(numTargetYear, nobjNo, htJKSDaityoKasan) _
                        Then

                            ' Unlike funcCalcJKSDaityoDetail, funcGetRitubun receives this month's
                            ' own fees and reduction, so pay can differ from month to month within
                            ' a year.
                            nobj_03_PayAmount(nobjNo) = funcGetRitubun(CDec(pHtJugyoryo(numTargetYear)(nobjNo)), CDec(pHtGenmengaku(numTargetYear)(nobjNo)), pGendogaku)
                            ' The add code picks a helper in the same way as in
                            ' funcCalcJKSDaityoDetail: "3", "4" and "5" each call their own
                            ' function, and any other code leaves the add amount at 0.
                            If htJKSDaityoKasan(numTargetYear)(nobjNo) = "3" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet15Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            ElseIf htJKSDaityoKasan(numTargetYear)(nobjNo) = "4" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet20Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            ElseIf htJKSDaityoKasan(numTargetYear)(nobjNo) = "5" Then
                                nobj_04_KasanAmount(nobjNo) = funcGet25Kasan(nobj_01_FeesAmount(nobjNo), nobj_02_ReduceAmount(nobjNo), nobj_03_PayAmount(nobjNo))
                            End If
                            ' The total is pay plus add for the month. It stays 0 when the checks
                            ' fail, because the array was reset for this year.
                            nobj_05_AllTotal2(nobjNo) = nobj_03_PayAmount(nobjNo) + nobj_04_KasanAmount(nobjNo)
                        End If

                    End If
                Next

                ' Looks up the existing row for this year among the copied rows. When there is
                ' none, a new row is created, but it is added only after it has been filled.
                rows = dt.Select("TARGET_YEAR='" & numTargetYear.ToString & "'")
                If rows.Count = 0 Then
                    dr = dt.NewRow
                    InsFlag = True
                Else
                    ' If several copied rows share the year, only the first one is rewritten.
                    dr = rows(0)
                End If

                dr.Item("TARGET_YEAR") = numTargetYear

                ' The totals are summed from the row's own month columns rather than from the
                ' arrays. Months before pStDt therefore keep their imported values and still count
                ' toward the yearly totals.
                nobj_01_FeesTotal = 0
                nobj_02_ReduceTotal = 0
                nobj_03_PayTotal = 0
                nobj_04_KasanTotal = 0
                nobj_05_AllTotal = 0

                ' Each month slot falls into one of three cases. Inside the change period it is
                ' overwritten, after pEdDt's month it is cleared, and before pStDt's month it is
                ' left exactly as imported.
                For intNo = 1 To 12
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(numTargetYear, intNo)) >= 0 AndAlso _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(numTargetYear, intNo)) <= 0 Then

                        dr.Item("FEES_AMOUNT_" + intNo.ToString) = nobj_01_FeesAmount(intNo)
                        dr.Item("REDUCE_AMOUNT_" + intNo.ToString) = nobj_02_ReduceAmount(intNo)

                        If _
                            funcCalcChkJKSDaityoState(numTargetYear, intNo, htJKSDaityoState) And _
                            funcCalcChkJKSDaityoTeishi(numTargetYear, intNo, htJKSDaityoTeishi) And _
                            funcCalcChkJKSDaityoKasan(numTargetYear, intNo, htJKSDaityoKasan) _
                        Then
                            ' The row may already hold pay values from the imported data. Failing
                            ' months are therefore set to DBNull explicitly, rather than left
                            ' unchanged as in funcCalcJKSDaityoDetail.
                            dr.Item("PAY_AMOUNT_" + intNo.ToString) = nobj_03_PayAmount(intNo)
                            dr.Item("ADD_AMOUNT_" + intNo.ToString) = nobj_04_KasanAmount(intNo)
                            dr.Item("TOTAL_AMOUNT_" + intNo.ToString) = nobj_05_AllTotal2(intNo)
                        Else
                            dr.Item("PAY_AMOUNT_" + intNo.ToString) = DBNull.Value
                            dr.Item("ADD_AMOUNT_" + intNo.ToString) = DBNull.Value
                            dr.Item("TOTAL_AMOUNT_" + intNo.ToString) = DBNull.Value
                        End If
                    ElseIf DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(numTargetYear, intNo)) > 0 Then
                        ' Months after the change's end month are cleared in all five columns, so
                        ' the detail for this year stops at pEdDt's month.
                        dr.Item("FEES_AMOUNT_" + intNo.ToString) = DBNull.Value
                        dr.Item("REDUCE_AMOUNT_" + intNo.ToString) = DBNull.Value

                        dr.Item("PAY_AMOUNT_" + intNo.ToString) = DBNull.Value
                        dr.Item("ADD_AMOUNT_" + intNo.ToString) = DBNull.Value
                        dr.Item("TOTAL_AMOUNT_" + intNo.ToString) = DBNull.Value
                    End If

                    ' 合計計算-------------------------------------------
                    nobj_01_FeesTotal = nobj_01_FeesTotal + clsCommon.convNullToZero(dr.Item("FEES_AMOUNT_" + intNo.ToString))
                    nobj_02_ReduceTotal = nobj_02_ReduceTotal + clsCommon.convNullToZero(dr.Item("REDUCE_AMOUNT_" + intNo.ToString))
                    nobj_03_PayTotal = nobj_03_PayTotal + clsCommon.convNullToZero(dr.Item("PAY_AMOUNT_" + intNo.ToString))
                    nobj_04_KasanTotal = nobj_04_KasanTotal + clsCommon.convNullToZero(dr.Item("ADD_AMOUNT_" + intNo.ToString))
                    nobj_05_AllTotal = nobj_05_AllTotal + clsCommon.convNullToZero(dr.Item("TOTAL_AMOUNT_" + intNo.ToString))

                Next

                dr.Item("FEES_TOTAL") = nobj_01_FeesTotal
                dr.Item("REDUCE_TOTAL") = nobj_02_ReduceTotal
                dr.Item("PAY_TOTAL") = nobj_03_PayTotal
                dr.Item("ADD_TOTAL") = nobj_04_KasanTotal
                dr.Item("ALL_TOTAL") = nobj_05_AllTotal


                ' Only a row created above is added here, because a row found by Select already
                ' belongs to dt.
                If InsFlag = True Then
                    dt.Rows.Add(dr)
                End If
            Next

            ' Rows for years after the end year are dropped from the copy, so the returned table
            ' ends with the change's end year.
            rows = dt.Select("TARGET_YEAR >'" & funcDate2year(pEdDt).ToString & "'")
            If rows.Count > 0 Then
                ' The loop walks the selected array rather than dt.Rows, which lets each row be
                ' removed during the loop without disturbing it.
                For Each dr2 In rows
                    dt.Rows.Remove(dr2)
                Next

            End If


            ' Only the selected certification's rows are returned. Rows of other certifications in
            ' dtDetail are left out of the result.
            Return dt

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' 月額ごとの請求月額を返します。
    ''' </summary>
    ''' <param name="pTrgDt">請求月額を取得するための月</param>
    ''' <param name="pJKSDaityoDetail">対象の日数内訳テーブル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcGetSikyuGetsugaku( _
                                              ByVal pTrgDt As Date, _
                                              ByVal pJKSDaityoDetail As DataTable, _
                                              ByVal type As Integer) As Decimal
        Dim i As Integer
        Dim nobj_01_SikyuGetsugaku As Decimal
        Dim TRG_YEAR As Integer
        Dim TRG_MONTH As Integer

        Try

            ' The result stays 0 when no row has the target year or no month slot matches. It also
            ' stays 0 when the value is DBNull, empty or not numeric, or when type is not 1 to 5.
            nobj_01_SikyuGetsugaku = 0

            ' Rows are scanned in table order, and the first row whose TARGET_YEAR is numeric and
            ' equals funcDate2year(pTrgDt) is used. Rows of different certifications are not told
            ' apart here.
            For i = 0 To pJKSDaityoDetail.Rows.Count - 1

                If _
                    (Not IsDBNull(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR"))) AndAlso _
                    (Not String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString)) AndAlso _
                    (IsNumeric(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString)) AndAlso _
                    (CInt(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString) = funcDate2year(pTrgDt)) _
                Then
                    ' The row's own year is then used to build each slot's date, so the month
                    ' search below works within that year's twelve slots.
                    TRG_YEAR = CInt(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString)

                    ' Each slot's date is compared with pTrgDt by month, and the first slot
                    ' falling in the same month as pTrgDt is read.
                    For TRG_MONTH = 1 To 12

                        If DateDiff(DateInterval.Month, pTrgDt, funcYearMhNo2Date(TRG_YEAR, TRG_MONTH)) = 0 Then
                            ' type picks the column family: 1 is FEES_AMOUNT_, 2 is
                            ' REDUCE_AMOUNT_, 3 is PAY_AMOUNT_, 4 is ADD_AMOUNT_ and 5 is
                            ' TOTAL_AMOUNT_. Each branch converts the value through its string
                            ' form with CDec.
                            If type = 1 Then
                                If _
                                    (IsDBNull(pJKSDaityoDetail.Rows(i).Item("FEES_AMOUNT_" + TRG_MONTH.ToString))) OrElse _
                                    (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("FEES_AMOUNT_" + TRG_MONTH.ToString).ToString)) OrElse _
                                    (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("FEES_AMOUNT_" + TRG_MONTH.ToString).ToString)) _
                                Then
                                    ' An unusable value ends the month search, and the result
                                    ' stays 0.
                                    Exit For
                                Else
                                    nobj_01_SikyuGetsugaku = CDec(pJKSDaityoDetail.Rows(i).Item("FEES_AMOUNT_" + TRG_MONTH.ToString).ToString)
                                    Exit For
                                End If
                            ElseIf type = 2 Then
                                If _
                                    (IsDBNull(pJKSDaityoDetail.Rows(i).Item("REDUCE_AMOUNT_" + TRG_MONTH.ToString))) OrElse _
                                    (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("REDUCE_AMOUNT_" + TRG_MONTH.ToString).ToString)) OrElse _
                                    (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("REDUCE_AMOUNT_" + TRG_MONTH.ToString).ToString)) _
                                Then
                                    Exit For
                                Else
                                    nobj_01_SikyuGetsugaku = CDec(pJKSDaityoDetail.Rows(i).Item("REDUCE_AMOUNT_" + TRG_MONTH.ToString).ToString)
                                    Exit For
                                End If
                            ElseIf type = 3 Then
                                If _
                                    (IsDBNull(pJKSDaityoDetail.Rows(i).Item("PAY_AMOUNT_" + TRG_MONTH.ToString))) OrElse _
                                    (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("PAY_AMOUNT_" + TRG_MONTH.ToString).ToString)) OrElse _
                                    (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("PAY_AMOUNT_" + TRG_MONTH.ToString).ToString)) _
                                Then
                                    Exit For
                                Else
                                    nobj_01_SikyuGetsugaku = CDec(pJKSDaityoDetail.Rows(i).Item("PAY_AMOUNT_" + TRG_MONTH.ToString).ToString)
                                    Exit For
                                End If
                            ElseIf type = 4 Then
                                If _
                                    (IsDBNull(pJKSDaityoDetail.Rows(i).Item("ADD_AMOUNT_" + TRG_MONTH.ToString))) OrElse _
                                    (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("ADD_AMOUNT_" + TRG_MONTH.ToString).ToString)) OrElse _
                                    (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("ADD_AMOUNT_" + TRG_MONTH.ToString).ToString)) _
                                Then
                                    Exit For
                                Else
                                    nobj_01_SikyuGetsugaku = CDec(pJKSDaityoDetail.Rows(i).Item("ADD_AMOUNT_" + TRG_MONTH.ToString).ToString)
                                    Exit For
                                End If
                            ElseIf type = 5 Then
                                ' The type 5 branch tests the opposite condition, but ends the
                                ' same way: a usable value is taken, and otherwise 0 remains.
                                If _
                                    (Not IsDBNull(pJKSDaityoDetail.Rows(i).Item("TOTAL_AMOUNT_" + TRG_MONTH.ToString))) AndAlso _
                                    (Not String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("TOTAL_AMOUNT_" + TRG_MONTH.ToString).ToString)) AndAlso _
                                    (IsNumeric(pJKSDaityoDetail.Rows(i).Item("TOTAL_AMOUNT_" + TRG_MONTH.ToString).ToString)) _
                                Then
                                    nobj_01_SikyuGetsugaku = CDec(pJKSDaityoDetail.Rows(i).Item("TOTAL_AMOUNT_" + TRG_MONTH.ToString).ToString)
                                End If
                                Exit For
                            End If
                        End If

                    Next

                    ' Leaves the row loop after the first row with the matching year, even when no
                    ' month slot matched. Later rows with the same year are never read.
                    Exit For
                End If


            Next

            Return nobj_01_SikyuGetsugaku


        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 障害認定単位の請求月額を返します。
    ''' </summary>
    ''' <param name="pTrgDt">請求月額を取得するための月</param>
    ''' <param name="pJKSDaityoDetail">対象の日数内訳テーブル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcGetSikyuGetsugaku(ByVal pTrgDt As Date, _
                                                           ByVal pJKSDaityoDetail As DataTable, _
                                                           ByVal type As Integer, _
                                                           ByVal pCertificationId As String) As Decimal

        Dim rows() As DataRow
        Dim dt As DataTable
        Dim nobj_01_SikyuGetsugaku As Decimal

        Try

            nobj_01_SikyuGetsugaku = 0

            ' dt receives the columns of pJKSDaityoDetail and, through ImportRow, copies of the
            ' matching rows only.
            dt = pJKSDaityoDetail.Clone()
            ' Narrowing to pCertificationId before delegating makes the first-matching-year rule
            ' pick this certification's row, instead of whichever certification comes first in the
            ' table.
            rows = pJKSDaityoDetail.Select("CERTIFICATION_ID='" & pCertificationId & "'")
            For Each dr1 As DataRow In rows
                dt.ImportRow(dr1)
            Next

            nobj_01_SikyuGetsugaku = funcGetSikyuGetsugaku(pTrgDt, dt, type)

            Return nobj_01_SikyuGetsugaku

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 年度ごとの請求月額を返します。
    ''' </summary>
    ''' <param name="pYear">請求額を取得するための年度</param>
    ''' <param name="pJKSDaityoDetail">対象の日数内訳テーブル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcGetSikyuNendogaku( _
                                              ByVal pYear As Integer, _
                                              ByVal pJKSDaityoDetail As DataTable, _
                                              ByVal type As Integer) As Decimal
        Dim i As Integer
        Dim nobj_01_SikyuNendogaku As Decimal

        Try

            ' The result stays 0 when no row has pYear, when the total is DBNull, empty or not
            ' numeric, or when type is not 1 to 5.
            nobj_01_SikyuNendogaku = 0

            ' This scan works like funcGetSikyuGetsugaku, but the year is compared directly with
            ' pYear and the value comes from the yearly total columns instead of a month slot.
            For i = 0 To pJKSDaityoDetail.Rows.Count - 1

                If _
                    (Not IsDBNull(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR"))) AndAlso _
                    (Not String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString)) AndAlso _
                    (IsNumeric(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString)) AndAlso _
                    (CInt(pJKSDaityoDetail.Rows(i).Item("TARGET_YEAR").ToString) = pYear) _
                Then
                    ' type 1 to 5 maps to FEES_TOTAL, REDUCE_TOTAL, PAY_TOTAL, ADD_TOTAL and
                    ' ALL_TOTAL. Every branch leaves the loop, so only the first row with pYear is
                    ' ever consulted.
                    If type = 1 Then
                        If _
                            (IsDBNull(pJKSDaityoDetail.Rows(i).Item("FEES_TOTAL"))) OrElse _
                            (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("FEES_TOTAL").ToString)) OrElse _
                            (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("FEES_TOTAL").ToString)) _
                        Then
                            Exit For
                        Else
                            nobj_01_SikyuNendogaku = CDec(pJKSDaityoDetail.Rows(i).Item("FEES_TOTAL").ToString)
                            Exit For
                        End If
                    ElseIf type = 2 Then
                        If _
                            (IsDBNull(pJKSDaityoDetail.Rows(i).Item("REDUCE_TOTAL"))) OrElse _
                            (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("REDUCE_TOTAL").ToString)) OrElse _
                            (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("REDUCE_TOTAL").ToString)) _
                        Then
                            Exit For
                        Else
                            nobj_01_SikyuNendogaku = CDec(pJKSDaityoDetail.Rows(i).Item("REDUCE_TOTAL").ToString)
                            Exit For
                        End If
                    ElseIf type = 3 Then
                        If _
                            (IsDBNull(pJKSDaityoDetail.Rows(i).Item("PAY_TOTAL"))) OrElse _
                            (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("PAY_TOTAL").ToString)) OrElse _
                            (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("PAY_TOTAL").ToString)) _
                        Then
                            Exit For
                        Else
                            nobj_01_SikyuNendogaku = CDec(pJKSDaityoDetail.Rows(i).Item("PAY_TOTAL").ToString)
                            Exit For
                        End If
                    ElseIf type = 4 Then
                        If _
                            (IsDBNull(pJKSDaityoDetail.Rows(i).Item("ADD_TOTAL"))) OrElse _
                            (String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("ADD_TOTAL").ToString)) OrElse _
                            (Not IsNumeric(pJKSDaityoDetail.Rows(i).Item("ADD_TOTAL").ToString)) _
                        Then
                            Exit For
                        Else
                            nobj_01_SikyuNendogaku = CDec(pJKSDaityoDetail.Rows(i).Item("ADD_TOTAL").ToString)
                            Exit For
                        End If
                    ElseIf type = 5 Then
                        If _
                            (Not IsDBNull(pJKSDaityoDetail.Rows(i).Item("ALL_TOTAL"))) AndAlso _
                            (Not String.IsNullOrEmpty(pJKSDaityoDetail.Rows(i).Item("ALL_TOTAL").ToString)) AndAlso _
                            (IsNumeric(pJKSDaityoDetail.Rows(i).Item("ALL_TOTAL").ToString)) _
                        Then
                            nobj_01_SikyuNendogaku = CDec(pJKSDaityoDetail.Rows(i).Item("ALL_TOTAL").ToString)
                        End If
                        Exit For
                    Else
                        ' Any other type stops the scan at the first matching row and returns 0.
                        Exit For
                    End If
                End If

            Next

            Return nobj_01_SikyuNendogaku

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 年度ごとの請求月額を返します。
    ''' </summary>
    ''' <param name="pYear">請求額を取得するための年度</param>
    ''' <param name="pJKSDaityoDetail">対象の日数内訳テーブル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcGetSikyuNendogaku( _
                                              ByVal pYear As Integer, _
                                              ByVal pJKSDaityoDetail As DataTable, _
                                              ByVal type As Integer, _
                                              ByVal pCertificationId As String) As Decimal
        Dim dt As DataTable
        Dim rows() As DataRow
        Dim dr As DataRow
        Dim nobj_01_SikyuNendogaku As Decimal

        Try

            nobj_01_SikyuNendogaku = 0

            ' dt has the same columns as the input table and, after the loop, holds copies of only
            ' this certification's rows.
            dt = pJKSDaityoDetail.Clone()
            rows = pJKSDaityoDetail.Select("CERTIFICATION_ID='" & pCertificationId & "'")
            For Each dr In rows
                dt.ImportRow(dr)
            Next

            ' Delegating after the filter means a yearly total from another certification with the
            ' same year cannot be returned.
            nobj_01_SikyuNendogaku = funcGetSikyuNendogaku(pYear, dt, type)

            Return nobj_01_SikyuNendogaku

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Fills ds with the result of the SQL built by CreateSQL_DBTableSchema, in a table named
    ''' pTBLName. It then returns that table's Clone, so the caller gets the columns without any
    ''' rows.
    ''' </summary>
    Public Overloads Shared Function funcGetDBTableSchema(ByVal DBFILE As String, ByVal pTBLName As String) As DataTable
        Dim ds As New DataSet
        Dim dt As DataTable = Nothing

        Try

            ' The Using block disposes the clsDBCommon even when Open or Fill throws, and Close is
            ' called explicitly on success.
            Using db As New clsDBCommon
                db.Open(DBFILE)
                db.Fill(CreateSQL_DBTableSchema(pTBLName), ds, pTBLName)
                db.Close()
            End Using

            ' ds.Tables(pTBLName) depends on Fill having created a table under exactly that name.
            dt = ds.Tables(pTBLName).Clone
            Return dt

        Catch ex As Exception

            Throw (ex)

        End Try

    End Function


    ''' <summary>
    ''' Runs the same schema query through Fill_Tran on the caller's clsDBCommon. That object is
    ''' neither opened nor closed here, so the caller owns its connection state.
    ''' </summary>
    Public Overloads Shared Function funcGetDBTableSchema_Trans(ByRef p_dbAcr As clsDBCommon, ByVal DBFILE As String, ByVal pTBLName As String) As DataTable
        Dim ds As New DataSet
        Dim dt As DataTable = Nothing

        Try

            p_dbAcr.Fill_Tran(CreateSQL_DBTableSchema(pTBLName), ds, pTBLName)
            ' As in funcGetDBTableSchema, Clone returns the columns only, and the fetched rows
            ' stay in the local DataSet.
            dt = ds.Tables(pTBLName).Clone
            Return dt

        Catch ex As Exception

            Throw (ex)

        End Try

    End Function


    ''' <summary>
    ''' 受給終了日を求める
    ''' </summary>
    ''' <param name="p_strDate2">設定されている受給終了年月日（引数が未設定の場合は、開始日から限度期間を求める）</param>
    ''' <param name="p_jukyuStartDate">開始年月日</param>
    ''' <param name="p_intGendoKikan">限度期間</param>
    ''' <returns>求めた受給終了日</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function funcGetJukyuEndDate(ByVal p_strDate2 As String, ByVal p_jukyuStartDate As Date, ByVal p_intGendoKikan As Integer) As Date

        Dim tmpDate2 As Date

        Try

            ' When CheckSetValue accepts p_strDate2, that string is used as the end date directly.
            ' Otherwise the end date is derived from the start date and the limit period.
            If (clsCommon.CheckSetValue(p_strDate2)) Then
                ' CDate parses the string with the current culture and throws on text it cannot
                ' read, and that exception is rethrown by the Catch.
                tmpDate2 = CDate(p_strDate2)
            Else
                ' Adds one month less than the limit, because the start month counts as the first
                ' month. A limit of 12 ends 11 months after the start on the same day number, and
                ' a limit of 1 returns the start date itself. DateAdd moves a day missing from the
                ' target month to that month's last day.
                tmpDate2 = DateAdd(DateInterval.Month, p_intGendoKikan - 1, p_jukyuStartDate)
            End If

            funcGetJukyuEndDate = tmpDate2

        Catch ex As Exception
            Throw ex
        Finally
        End Try

    End Function

End Class
