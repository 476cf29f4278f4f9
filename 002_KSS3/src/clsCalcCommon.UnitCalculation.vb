' Splits a student's registered course groups into credited units and spreads their monthly fee,
' reduction and payment amounts across years and months. funcCalcGroup sorts the group rows by
' start date and registration period and numbers them. It caps each group's credited units against
' a cumulative limit and a per-year limit, and fills in the fee, reduction and base-amount
' columns. funcCalcJKSDaityoUnits and funcCalcJKSDaityoUnitsForHenkou read the columns
' funcCalcGroup fills (GROUP_ID, CREDIT_REGISTER_UNITS, FEES, REDUCE_MONTH, PLAN_BASE_AMOUNT).
' They expand each group into one row per year with twelve monthly columns. A month's payment is
' set only when the three status checks below all return True for that year and month.
Partial Public Class clsCalcCommon

    ''' <summary>
    ''' Returns True only when pYear is a key and that year's entry for pMhNo equals "1" or "2"; a
    ''' missing year gives False. The value stored for a year must be indexable by month number.
    ''' </summary>
    Public Shared Function funcCalcChkJKSDaityoState(ByVal pYear As Integer, ByVal pMhNo As Integer, ByVal htJKSDaityoState As Hashtable) As Boolean
        Try

            If htJKSDaityoState.ContainsKey(pYear) Then

                ' The checks run in this order and the first match returns, so "1" and "2" are
                ' decided before any JUKYU_STATE constant is compared.
                If htJKSDaityoState(pYear)(pMhNo) = "0" Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = "1" Then
                    Return True
                End If
                If htJKSDaityoState(pYear)(pMhNo) = "2" Then
                    Return True
                End If

                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_TEISHI Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_SASHITOME Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_SASHITOME_TEISHI Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_SHOTOKUSEIGEN Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_SHOMETSU Then
                    Return False
                End If
                If htJKSDaityoState(pYear)(pMhNo) = JUKYU_STATE_FUNINKA Then
                    Return False
                End If

                ' A value matching none of the checks also gives False.
                Return False

            End If

            Return False

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' The default is the reverse of the other two checks: a year absent from the table, or any
    ''' month value other than 1, gives True. Only a month whose value is 1 returns False and so
    ''' keeps PAY_AMOUNT from being set.
    ''' </summary>
    Public Shared Function funcCalcChkJKSDaityoTeishi(ByVal pYear As Integer, ByVal pMhNo As Integer, ByVal htJKSDaityoTeishi As Hashtable) As Boolean

        Try
            If htJKSDaityoTeishi.ContainsKey(pYear) Then

                If htJKSDaityoTeishi(pYear)(pMhNo) = 1 Then
                    Return False
                End If

                Return True

            Else

                Return True

            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Returns True only when pYear is a key and the month's value is "2", "3", "4" or "5". The
    ''' value "1", any other value, or a missing year gives False.
    ''' </summary>
    Public Shared Function funcCalcChkJKSDaityoKasan(ByVal pYear As Integer, ByVal pMhNo As Integer, _
                                                     ByVal htJKSDaityoKasan As Hashtable) As Boolean

        Try
            If htJKSDaityoKasan.ContainsKey(pYear) Then

                If htJKSDaityoKasan(pYear)(pMhNo) = "1" Then
                    Return False
                End If

                If htJKSDaityoKasan(pYear)(pMhNo) = "2" Then
                    Return True
                End If

                If htJKSDaityoKasan(pYear)(pMhNo) = "3" Then
                    Return True
                End If

                If htJKSDaityoKasan(pYear)(pMhNo) = "4" Then
                    Return True
                End If

                If htJKSDaityoKasan(pYear)(pMhNo) = "5" Then
                    Return True
                End If

                Return False

            End If

            Return False

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    Public Shared Function funcCalcGroup(ByVal pJugyoRyo_tani As Decimal, ByVal pGenmenGaku_tani As Decimal, _
                                         ByVal pGendoGaku_tani As Decimal, ByVal pSikyuGendoTani_Zen As Integer, _
                                         ByVal pSikyuGendoTani_Year As Integer, ByVal pGroupInfo As DataTable) As DataTable
        Dim dtWork As DataTable = Nothing
        Dim groupInfo_orderbystartymreg As DataTable = Nothing
        Dim dataRowsarr_orderbystartymreg() As DataRow
        Dim iLoopIndex As Integer
        Dim iLoopIndex_secondary As Integer
        Dim dtstr As String
        Dim iregkikan As Integer

        Try


            ' dtWork takes only the schema, and the sorting is done on a full copy, so this
            ' function never writes to pGroupInfo itself.
            dtWork = pGroupInfo.Clone
            groupInfo_orderbystartymreg = pGroupInfo.Copy
            groupInfo_orderbystartymreg.Columns.Add("START_YM_SORT", Type.GetType("System.DateTime"))
            groupInfo_orderbystartymreg.Columns.Add("REGISTER_KIKAN_SORT", Type.GetType("System.Int32"))
            ' dtWork gets the same two extra columns, in the same order, so each sorted row's
            ' ItemArray lines up column for column when it is added. The columns are removed again
            ' once the rows are in.
            dtWork.Columns.Add("START_YM_SORT", Type.GetType("System.DateTime"))
            dtWork.Columns.Add("REGISTER_KIKAN_SORT", Type.GetType("System.Int32"))


            Dim InitValue_secondary As Integer = 0
            Dim FinalValue_secondary As Integer = groupInfo_orderbystartymreg.Rows.Count - 1
            For iLoopIndex_secondary = InitValue_secondary To FinalValue_secondary
                Dim drcurrent_secondary As DataRow
                drcurrent_secondary = groupInfo_orderbystartymreg.Rows(iLoopIndex_secondary)
                ' START_YM is formatted to a date-only string and parsed back, which drops any
                ' time part so the sort compares whole days.
                dtstr = CDate(drcurrent_secondary("START_YM").ToString()).ToString("yyyy/MM/dd")
                iregkikan = drcurrent_secondary("REGISTER_KIKAN")
                drcurrent_secondary("START_YM_SORT") = CDate(dtstr)
                drcurrent_secondary("REGISTER_KIKAN_SORT") = iregkikan
                drcurrent_secondary = Nothing
            Next
            dataRowsarr_orderbystartymreg = Nothing

            ' The empty filter selects every row. Rows sort by start date, and rows with the same
            ' start date put the shorter REGISTER_KIKAN first.
            dataRowsarr_orderbystartymreg = groupInfo_orderbystartymreg.Select(String.Empty, "START_YM_SORT ASC,REGISTER_KIKAN_SORT ASC")
            Dim InitValue As Integer = 0
            Dim FinalValue As Integer = dataRowsarr_orderbystartymreg.Length - 1
            For i As Integer = InitValue To FinalValue
                dtWork.Rows.Add(dataRowsarr_orderbystartymreg(i).ItemArray)
            Next
            dtWork.Columns.Remove("START_YM_SORT")
            dtWork.Columns.Remove("REGISTER_KIKAN_SORT")
            groupInfo_orderbystartymreg.Clear()
            groupInfo_orderbystartymreg = Nothing


            ' Kasan counts units credited within the current year, and RUISEKI_UNITS counts units
            ' credited over all rows so far.
            Dim YearWork As Integer = 0
            Dim Kasan As Integer = 0
            Dim RUISEKI_UNITS As Integer = 0

            For iLoopIndex = 0 To dtWork.Rows.Count - 1
                Dim drCurrent As DataRow
                Dim regUnits As Integer
                Dim startYm As Date
                Dim regkikan As Integer
                drCurrent = dtWork.Rows(iLoopIndex)
                regUnits = drCurrent.Item("UNITS")
                startYm = drCurrent.Item("START_YM")
                regkikan = drCurrent.Item("REGISTER_KIKAN")

                ' The yearly count restarts whenever funcDate2year gives a different year from the
                ' previous row's. The first row always resets it, because YearWork starts at 0.
                If YearWork <> funcDate2year(startYm) Then
                    Kasan = 0
                    YearWork = funcDate2year(startYm)
                End If

                Dim groupID As Integer
                Dim feesTani As Decimal
                Dim reduce_Tani As Decimal
                Dim planbaseamt As Decimal
                Dim creditRegkikan As Integer
                Dim ruisekiWork As Integer

                ' GROUP_ID is the 1-based position in the sorted order, so a group's ID depends on
                ' where it sorts among the others.
                groupID = iLoopIndex + 1
                feesTani = funcGetJyugyouryouTani(pJugyoRyo_tani, regUnits, regkikan)
                reduce_Tani = funcGetGenmengakuTani(pGenmenGaku_tani, regUnits, regkikan)

                ' Credited units are capped first so the running total stays within
                ' pSikyuGendoTani_Zen, then so the year's total stays within pSikyuGendoTani_Year.
                ' Example with Zen=124 and Year=48, two 30-unit rows in one year: the first is
                ' credited 30; the second passes the Zen cap (60≤124), but 30+30 exceeds 48, so it
                ' is credited 18. A 30-unit row in the next year gets the full 30, because Kasan
                ' resets, bringing the total to 78.
                If pSikyuGendoTani_Zen < RUISEKI_UNITS + regUnits Then
                    creditRegkikan = pSikyuGendoTani_Zen - RUISEKI_UNITS
                Else
                    creditRegkikan = regUnits
                End If

                If pSikyuGendoTani_Year < Kasan + creditRegkikan Then
                    creditRegkikan = pSikyuGendoTani_Year - Kasan
                End If

                RUISEKI_UNITS += creditRegkikan
                Kasan += creditRegkikan

                ruisekiWork = RUISEKI_UNITS
                ' The base amount is derived from the capped credit, not from the registered
                ' units, together with the rates and the period.
                planbaseamt = funcGetRitubunJyugyouryouTani(pJugyoRyo_tani, pGenmenGaku_tani, pGendoGaku_tani, regkikan, creditRegkikan)

                drCurrent("GROUP_ID") = groupID
                drCurrent("CREDIT_REGISTER_UNITS") = creditRegkikan
                drCurrent("PLAN_BASE_AMOUNT") = planbaseamt
                drCurrent("FEES") = feesTani
                drCurrent("REDUCE_MONTH") = reduce_Tani
                drCurrent("RUISEKI_UNITS") = ruisekiWork
                drCurrent = Nothing
            Next

            Return dtWork

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' For each group row, writes one row per year covered by its months. A month gets fee and
    ''' reduction amounts when it falls inside both the given window and the group's registration
    ''' span. PAY_AMOUNT is added only when all three status checks pass.
    ''' </summary>
    Public Shared Function funcCalcJKSDaityoUnits(ByVal dtSchema As DataTable, ByVal pGroupInfo As DataTable, ByVal htJKSDaityoState As Hashtable, _
                                                   ByVal htJKSDaityoTeishi As Hashtable, ByVal htJKSDaityoKasan As Hashtable, _
                                                   ByVal pStDt As Date, ByVal pEdDt As Date) As DataTable

        Dim dtWork As DataTable = Nothing
        Dim drWork As DataRow = Nothing
        Dim Index As Integer
        Dim endDt As Date
        Dim iGroupID As Integer
        Dim iTgtYearMonth As Integer
        Dim iRegKikan As Integer
        Dim decFees As Decimal
        Dim decReduce As Decimal
        Dim decPlanBase As Decimal
        Dim dt_lastday_targetym As Date

        Try
            dtWork = dtSchema.Clone

            For Index = 0 To pGroupInfo.Rows.Count - 1
                Dim drCurrent As DataRow
                drCurrent = pGroupInfo.Rows(Index)

                iGroupID = drCurrent.Item("GROUP_ID")
                dt_lastday_targetym = drCurrent.Item("START_YM")
                iRegKikan = drCurrent.Item("REGISTER_KIKAN")
                ' The end month is inclusive: a 6-month period starting in April ends in
                ' September.
                endDt = dt_lastday_targetym.AddMonths(iRegKikan - 1)
                decFees = drCurrent.Item("FEES")
                decReduce = drCurrent.Item("REDUCE_MONTH")
                decPlanBase = drCurrent.Item("PLAN_BASE_AMOUNT")
                drCurrent = Nothing

                ' A group whose months cross a year boundary from funcDate2year produces one row
                ' for each year, all with the same GROUP_ID.
                For iTgtYearMonth = funcDate2year(dt_lastday_targetym) To funcDate2year(endDt)
                    drWork = dtWork.NewRow


                    drWork.Item("GROUP_ID") = iGroupID

                    drWork.Item("TARGET_YEAR") = iTgtYearMonth

                    For iMhNo As Integer = 1 To 12


                        ' DateDiff by month counts only calendar-month boundaries and ignores
                        ' days. A month is included when it lies between pStDt and pEdDt and
                        ' between the group's start and end months, with the bounds included.
                        ' Months outside keep dtSchema's column defaults.
                        If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) <= 0 _
                            AndAlso DateDiff(DateInterval.Month, dt_lastday_targetym, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, endDt, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) <= 0 Then


                            drWork.Item("FEES_AMOUNT_" & iMhNo.ToString) = decFees
                            drWork.Item("REDUCE_AMOUNT_" & iMhNo.ToString) = decReduce



                            ' And is used rather than AndAlso, so all three checks always run.
                            ' Fees and reductions were already written above, so a month can have
                            ' amounts but no PAY_AMOUNT.
                            If funcCalcChkJKSDaityoState(iTgtYearMonth, iMhNo, htJKSDaityoState) _
                                And funcCalcChkJKSDaityoTeishi(iTgtYearMonth, iMhNo, htJKSDaityoTeishi) _
                                And funcCalcChkJKSDaityoKasan(iTgtYearMonth, iMhNo, htJKSDaityoKasan) Then

                                drWork.Item("PAY_AMOUNT_" & iMhNo.ToString) = decPlanBase
                            End If
                        End If

                    Next

                    dtWork.Rows.Add(drWork)
                Next
            Next

            Return dtWork

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Does the same year-by-month expansion as funcCalcJKSDaityoUnits, bounded by pJukyuStaDt and
    ''' pJukyuEndDtTeishi. The difference is that the fee, reduction and base amount are recomputed
    ''' for each month from that month's rates in pHtJugyoryo and pHtGenmengaku, instead of being
    ''' read from the group row.
    ''' </summary>
    Public Shared Function funcCalcJKSDaityoUnitsForHenkou(ByVal dtSchema As DataTable, ByVal pGroupInfo As DataTable, ByVal htJKSDaityoState As Hashtable, _
                                                       ByVal htJKSDaityoTeishi As Hashtable, ByVal htJKSDaityoKasan As Hashtable, _
                                                       ByVal pJukyuStaDt As Date, ByVal pJukyuEndDtTeishi As Date, _
                                                       ByVal pGendoGaku_tani As Decimal, ByVal pSikyuGendoTani_Zen As Integer, ByVal pSikyuGendoTani_Year As Integer, _
                                                       ByRef pHtJugyoryo As Hashtable, ByRef pHtGenmengaku As Hashtable) As DataTable
        Dim dtWork As DataTable = Nothing
        Dim drWork As DataRow = Nothing
        Dim Index As Integer
        Dim endDt As Date
        Dim CREDIT_REGISTER_UNITS As Integer
        Dim iGroupID As Integer
        Dim iTgtYearMonth As Integer
        Dim iRegKikan As Integer
        Dim iunits As Integer
        Dim ifeeTani As Decimal
        Dim ireduceTani As Decimal
        Dim iBaseAmt As Decimal
        Dim decJugyoryo As Decimal
        Dim decGenmengaku As Decimal
        Dim dt_firstday_targetym As Date

        Try
            dtWork = dtSchema.Clone

            For Index = 0 To pGroupInfo.Rows.Count - 1
                Dim drCurrent As DataRow
                drCurrent = pGroupInfo.Rows(Index)

                iGroupID = drCurrent.Item("GROUP_ID")
                iunits = drCurrent.Item("UNITS")
                dt_firstday_targetym = drCurrent.Item("START_YM")
                iRegKikan = drCurrent.Item("REGISTER_KIKAN")
                ' The credit already capped in CREDIT_REGISTER_UNITS is reused as it stands; no
                ' cumulative or yearly cap is recomputed here.
                CREDIT_REGISTER_UNITS = drCurrent.Item("CREDIT_REGISTER_UNITS")
                endDt = dt_firstday_targetym.AddMonths(iRegKikan - 1)
                drCurrent = Nothing

                For iTgtYearMonth = funcDate2year(dt_firstday_targetym) To funcDate2year(endDt)
                    drWork = dtWork.NewRow


                    drWork.Item("GROUP_ID") = iGroupID

                    drWork.Item("TARGET_YEAR") = iTgtYearMonth


                    For iMhNo As Integer = 1 To 12


                        If DateDiff(DateInterval.Month, pJukyuStaDt, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, pJukyuEndDtTeishi, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) <= 0 _
                            AndAlso DateDiff(DateInterval.Month, dt_firstday_targetym, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) >= 0 _
                            AndAlso DateDiff(DateInterval.Month, endDt, funcYearMhNo2Date(iTgtYearMonth, iMhNo)) <= 0 Then

                            ' Every included year must be a key in both rate tables, with a value
                            ' indexable by month. For a missing year the Hashtable returns
                            ' Nothing, and indexing it throws, which the Catch rethrows.
                            decJugyoryo = pHtJugyoryo(iTgtYearMonth)(iMhNo)
                            decGenmengaku = pHtGenmengaku(iTgtYearMonth)(iMhNo)
                            ifeeTani = funcGetJyugyouryouTani(decJugyoryo, iunits, iRegKikan)
                            ireduceTani = funcGetGenmengakuTani(decGenmengaku, iunits, iRegKikan)
                            iBaseAmt = funcGetRitubunJyugyouryouTani(decJugyoryo, _
                                                                     decGenmengaku, _
                                                                     pGendoGaku_tani, iRegKikan, CREDIT_REGISTER_UNITS)
                            drWork.Item("FEES_AMOUNT_" & iMhNo.ToString) = ifeeTani
                            drWork.Item("REDUCE_AMOUNT_" & iMhNo.ToString) = ireduceTani

                            ' This is the same three-way gate as in funcCalcJKSDaityoUnits: all
                            ' three checks run, and only the payment depends on them.
                            If funcCalcChkJKSDaityoState(iTgtYearMonth, iMhNo, htJKSDaityoState) _
                                And funcCalcChkJKSDaityoTeishi(iTgtYearMonth, iMhNo, htJKSDaityoTeishi) _
                                And funcCalcChkJKSDaityoKasan(iTgtYearMonth, iMhNo, htJKSDaityoKasan) Then
                                drWork.Item("PAY_AMOUNT_" & iMhNo.ToString) = iBaseAmt
                            End If
                        End If
                    Next

                    dtWork.Rows.Add(drWork)
                Next
            Next

            Return dtWork

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
