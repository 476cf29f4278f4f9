' Recalculates one applicant's income-based subsidy data in place. It takes the application row at
' pIntIndex and finds the base and income rows with the same certification ID in pDstData, plus
' the base row in pDstCopy. It re-judges the guardian incomes and sets the grid status. It then
' builds per-year, per-month tables of receipt state, suspension and addition class, recalculating
' months in the application window and taking earlier or later months from the copy. From these it
' computes the monthly detail and the planned amounts, replaces the state, addition and detail
' rows for that ID, and accepts all changes. pDstCopy acts as the earlier snapshot that supplies
' history and prior fees, while pDstData receives every result.
Option Strict Off
Imports KSS3.clsDefine
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Runtime.InteropServices
Partial Public Class clsCalcCommon

    '****************************************************************
    '* 【関数名】subCalcDataForSyunyu
    '* 【機能】　 補助金収入の再計算
    '* 【備考】　なし
    '****************************************************************
    Public Shared Sub subCalcDataForSyunyu(ByRef pDstData As DataSet, _
                                           pDstCopy As DataSet, _
                                           pDrGendoMaster As DataRow(), _
                                           pStrSchoolFile As String, _
                                           pStrFormId As String, _
                                           pIntIndex As Integer, _
                                           pBDataSetDelete As Boolean)
        Try
            Dim blnFoundBase As Boolean
            Dim blnFoundSyunyu As Boolean
            Dim drBase As DataRow
            Dim drCopyBase As DataRow
            Dim drSyunyu As DataRow
            Dim drShinsei As DataRow
            Dim strCertificationId As String
            Dim drBase_wk As DataRow
            Dim drCopyBase_wk As DataRow
            Dim drSyunyu_wk As DataRow


            ' pIntIndex must be a valid row index of T_SHINSEIINFO. Its CERTIFICATION_ID is the
            ' key for every lookup below, compared against the string form of each table's first
            ' column.
            drShinsei = pDstData.Tables("T_SHINSEIINFO").Rows(pIntIndex)
            strCertificationId = drShinsei("CERTIFICATION_ID")
            drBase = Nothing
            drCopyBase = Nothing
            drSyunyu = Nothing
            ' This is a linear scan in which the first match wins. If no row matches, blnFoundBase
            ' stays False and the whole recalculation is skipped.
            For Each drBase_wk In pDstData.Tables("T_JKSDAITYO_BASE").Rows
                If drBase_wk.Item(0).ToString.Equals(strCertificationId) Then
                    drBase = drBase_wk
                    blnFoundBase = True
                    Exit For
                End If
            Next
            ' The matching base row in the copy supplies the prior FEES and REDUCE_AMOUNT used
            ' later. Unlike the other lookups, no flag records whether it was found.
            For Each drCopyBase_wk In pDstCopy.Tables("T_JKSDAITYO_BASE").Rows
                If drCopyBase_wk.Item(0).ToString.Equals(strCertificationId) Then
                    drCopyBase = drCopyBase_wk
                    Exit For
                End If
            Next

            ' The income row holds the guardian incomes, KASAN_KBN and SHINSEI_SHINAI_FLG. Without
            ' it nothing in pDstData changes, and AcceptChanges is not called.
            For Each drSyunyu_wk In pDstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                If drSyunyu_wk.Item(0).ToString.Equals(strCertificationId) Then
                    drSyunyu = drSyunyu_wk
                    blnFoundSyunyu = True
                    Exit For
                End If
            Next

            '■補助金状況、収入状況テーブルが存在する場合
            If blnFoundBase = True Then
                If blnFoundSyunyu = True Then
                    '保護者の認定状況を集計する。
                    If drSyunyu("SHINSEI_SHINAI_FLG").ToString() <> "1" Then
                        Dim strYM2 As String
                        Dim lisRsltIncome2 As ArrayList
                        strYM2 = String.Empty
                        ' START_YM is read as text and converted to DateTime through the implicit
                        ' conversion allowed by Option Strict Off. It is then formatted as a
                        ' six-digit year-month string, so April gives "yyyy04".
                        Dim strYM As DateTime = drShinsei("START_YM").ToString()
                        strYM2 = strYM.ToString("yyyyMM")


                        ' funcRsltSyotokuGendo receives the school kind and course constants, the
                        ' year-month, each guardian's confirmation flag and two incomes, and the
                        ' base row's CERTIFICATION_ID_FLG. Items 0 to 3 of its result replace the
                        ' four income values, and item 4 is the recomputed addition class.
                        lisRsltIncome2 = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strYM2, drSyunyu.Item("GUARDIAN_1_KAKUNIN"), drSyunyu.Item("GUARDIAN_1_INCOME"), drSyunyu.Item("GUARDIAN_1_INCOME_2"), drSyunyu.Item("GUARDIAN_2_KAKUNIN"), drSyunyu.Item("GUARDIAN_2_INCOME"), drSyunyu.Item("GUARDIAN_2_INCOME_2"), drBase.Item("CERTIFICATION_ID_FLG"))
                        drSyunyu.Item("GUARDIAN_1_INCOME") = lisRsltIncome2(0).ToString
                        drSyunyu.Item("GUARDIAN_1_INCOME_2") = lisRsltIncome2(1).ToString
                        drSyunyu.Item("GUARDIAN_2_INCOME") = lisRsltIncome2(2).ToString
                        drSyunyu.Item("GUARDIAN_2_INCOME_2") = lisRsltIncome2(3).ToString

                        ' DGV_STATUS becomes 3 when the recomputed class differs from the stored
                        ' KASAN_KBN and 1 otherwise. KASAN_KBN itself keeps its stored value, and
                        ' that value is what the monthly logic below uses.
                        If drSyunyu.Item("KASAN_KBN").ToString <> lisRsltIncome2(4).ToString Then
                            drShinsei("DGV_STATUS") = 3
                        Else
                            drShinsei("DGV_STATUS") = 1
                        End If
                    Else
                        ' When SHINSEI_SHINAI_FLG is "1", incomes are not re-judged, the addition
                        ' class is cleared to empty and the status is 1.
                        drSyunyu.Item("KASAN_KBN") = ""
                        drShinsei("DGV_STATUS") = 1
                    End If

                    Dim dtmShinseiStart As DateTime = drShinsei("START_YM").ToString()
                    Dim intZankikan As Integer = drBase.Item("ZANKIKAN")
                    Dim dtmLastYM As DateTime
                    Dim dtmCertificationDate As DateTime

                    ' For the stopped statuses, including "98", the receipt end month comes from
                    ' the copy's history via funcGetJukyuLastDate. Otherwise it is projected from
                    ' DATE2, START_DT and ZANKIKAN.
                    If (drBase.Item("CERTIFICATE_STATUS") = JUKYU_STATE_TEISHI OrElse _
                        drBase.Item("CERTIFICATE_STATUS") = "98" OrElse _
                        drBase.Item("CERTIFICATE_STATUS") = JUKYU_STATE_SASHITOME_TEISHI OrElse _
                        drBase.Item("CERTIFICATE_STATUS") = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI) Then
                        '受給終了日
                        dtmLastYM = funcGetJukyuLastDate(pDstCopy, strCertificationId)
                    Else
                        '受給終了日
                        dtmLastYM = funcGetJukyuEndDate(drBase.Item("DATE2").ToString, drBase.Item("START_DT").ToString, drBase.Item("ZANKIKAN"))
                    End If
                    dtmCertificationDate = drBase.Item("START_DT")

                    Dim decCopyFees As Decimal = drCopyBase.Item("FEES")
                    Dim decCopyReduceAmount As Decimal = drCopyBase.Item("REDUCE_AMOUNT")
                    Dim decFees As Decimal = drBase.Item("FEES")
                    Dim decReduceAmount As Decimal = drBase.Item("REDUCE_AMOUNT")

                    ' Only the first row of pDrGendoMaster is read. Its MONTH_GENDO is converted
                    ' to Decimal through its string form.
                    Dim decMonthGendo As Decimal = pDrGendoMaster(0).Item("MONTH_GENDO").ToString

                    ' funcStartKikan and funcEndKikan bound the period that contains the
                    ' application start. funcCompEndKikan reconciles the receipt end with the
                    ' period end, and the result, dtmWrkLastYM, is the last month processed.
                    Dim dtmStartMonth As Date = clsCommon.funcStartKikan(dtmShinseiStart)
                    Dim dtmEndMonth As Date = clsCommon.funcEndKikan(dtmShinseiStart)
                    Dim dtmWrkLastYM As DateTime = clsCommon.funcCompEndKikan(dtmLastYM, dtmEndMonth)

                    Dim htJuugyoNyuukin As Hashtable
                    Dim htGenmengaku As Hashtable
                    Dim htDaityoState As Hashtable
                    Dim htDaityoTeishi As Hashtable
                    Dim htDaityoKasan As Hashtable

                    Dim drBaseCopy As DataRow
                    Dim drDaityoState As DataRow
                    Dim drDaityoStateCopy As DataRow
                    Dim drDaityoTeishi As DataRow
                    Dim drDaityoTeishiCopy As DataRow
                    Dim drDaityoKasan As DataRow
                    Dim drDaityoKasanCopy As DataRow

                    Dim bJkyuFound As Boolean
                    Dim bJkyuTeishiFound As Boolean
                    Dim bJkyuKasanFound As Boolean
                    Dim intYY As Integer

                    Dim strJkyu As String

                    Dim dtbJiritsuShukei As DataTable

                    Dim strFlg As String

                    ' Each hashtable is keyed by year, and each value is indexed by month 1 to 12.
                    ' They are seeded for the span from the start month to dtmWrkLastYM with the
                    ' defaults "0" for state, 0 for suspension and "1" for addition class.
                    htDaityoState = funcMakeJKSDaityoState(dtmShinseiStart, dtmWrkLastYM, "0")
                    htDaityoTeishi = funcMakeJKSDaityoTeishi(dtmShinseiStart, dtmWrkLastYM, 0)
                    htDaityoKasan = funcMakeJKSDaityoKasan(dtmShinseiStart, dtmWrkLastYM, "1")

                    '該当データを取得する
                    For intYY = funcDate2year(dtmShinseiStart) To funcDate2year(dtmWrkLastYM)
                        drBaseCopy = Nothing
                        bJkyuFound = False
                        '■ 都度の判断をする。
                        For Each drDaityoStateCopy In pDstCopy.Tables("T_JKSDAITYO_STATE").Rows
                            If drDaityoStateCopy.Item(0).ToString.Equals(strCertificationId) Then
                                If drDaityoStateCopy.Item(1).ToString >= intYY.ToString Then
                                    drBaseCopy = drDaityoStateCopy
                                    bJkyuFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' Suspension rows are found the same way, and their TEISHI_FLG_n columns
                        ' overwrite the seeded suspension flags.
                        drDaityoTeishi = Nothing
                        bJkyuTeishiFound = False
                        '■ 都度の判断をする。
                        For Each drDaityoTeishiCopy In pDstCopy.Tables("T_JKSDAITYO_TEISHI").Rows
                            If drDaityoTeishiCopy.Item(0).ToString.Equals(strCertificationId) Then
                                If drDaityoTeishiCopy.Item(1).ToString >= intYY.ToString Then
                                    drDaityoTeishi = drDaityoTeishiCopy
                                    bJkyuTeishiFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Addition rows are found the same way, and their KASAN_KBN_n columns
                        ' supply the addition class for months outside the window.
                        drDaityoKasan = Nothing
                        bJkyuKasanFound = False
                        '■ 都度の判断をする。
                        For Each drDaityoKasanCopy In pDstCopy.Tables("T_JKSDAITYO_KASAN").Rows
                            If drDaityoKasanCopy.Item(0).ToString.Equals(strCertificationId) Then
                                If drDaityoKasanCopy.Item(1).ToString >= intYY.ToString Then
                                    drDaityoKasan = drDaityoKasanCopy
                                    bJkyuKasanFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Only years that are seeded in htDaityoState are touched, and only when a
                        ' copy state row was found. Otherwise that year keeps the seeded defaults.
                        If htDaityoState.ContainsKey(intYY) = True Then

                            '■ 前月の料金状態を格納するハッシュテーブルに都度料金状態をセットする。
                            If bJkyuFound = True Then
                                For Mh As Integer = 1 To 12
                                    ' A null suspension flag becomes 0 through convNullToZero. The
                                    ' flag is stored before the state for the same month is
                                    ' derived, because funcCnvKasanKbnToJukyuState reads it.
                                    If bJkyuTeishiFound = True Then
                                        htDaityoTeishi(intYY)(Mh) = clsCommon.convNullToZero(drDaityoTeishi("TEISHI_FLG_" & Mh))
                                    End If

                                    ' Months from the application start through dtmWrkLastYM,
                                    ' inclusive, are recalculated. For a start in month 4 with a
                                    ' last month of 3 in the next year, month 3 of the start year
                                    ' gives a DateDiff of -1, so it takes the past-month branch.
                                    If DateDiff(DateInterval.Month, dtmShinseiStart, funcYearMhNo2Date(intYY, Mh)) >= 0 And _
                                       DateDiff(DateInterval.Month, dtmWrkLastYM, funcYearMhNo2Date(intYY, Mh)) <= 0 Then

                                        strFlg = String.Empty
                                        ' Forms SCRA050001 and SCRA050002 always set state "1".
                                        ' Forms PRPD010001, PRPD010002 and SCRA060001 derive the
                                        ' state. Any other form also gets "1", through the final
                                        ' Else branch.
                                        If pStrFormId = "frmSCRA050001" OrElse pStrFormId = "frmSCRA050002" Then
                                            strFlg = "1"
                                        ElseIf pStrFormId = "frmPRPD010001" OrElse pStrFormId = "frmPRPD010002" OrElse pStrFormId = "frmSCRA060001" Then
                                            ' With apply kind "01" and an empty or null SETVALUE,
                                            ' the candidate state is JUKYU_STATE_FUNINKA when
                                            ' KASAN_KBN is "1" or empty, and "2" otherwise. When
                                            ' KASAN_KBN is "1", an income-limit or
                                            ' income-limit-stopped base status replaces the
                                            ' candidate.
                                            If drShinsei.Item("CURRENT_APPLY_KUBUN") = "01" Then
                                                If IsDBNull(drShinsei.Item("SETVALUE")) = True OrElse IsNothing(drShinsei.Item("SETVALUE")) = True OrElse drShinsei.Item("SETVALUE") = "" Then
                                                    If drSyunyu.Item("KASAN_KBN").ToString = "1" OrElse _
                                                       drSyunyu.Item("KASAN_KBN").ToString = "" Then
                                                        strJkyu = JUKYU_STATE_FUNINKA
                                                        If drSyunyu.Item("KASAN_KBN").ToString = "1" Then
                                                            If drBase.Item("CERTIFICATE_STATUS").ToString = JUKYU_STATE_SHOTOKUSEIGEN Then
                                                                strJkyu = JUKYU_STATE_SHOTOKUSEIGEN
                                                            ElseIf drBase.Item("CERTIFICATE_STATUS").ToString = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                                                                strJkyu = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                                                            End If
                                                        End If
                                                    Else
                                                        strJkyu = "2"
                                                    End If
                                                Else
                                                    ' An explicit SETVALUE becomes the candidate
                                                    ' instead. It is still replaced by the income-limit
                                                    ' statuses under the same KASAN_KBN "1" rule.
                                                    strJkyu = drShinsei.Item("SETVALUE")
                                                    If drSyunyu.Item("KASAN_KBN").ToString = "1" Then
                                                        If drBase.Item("CERTIFICATE_STATUS").ToString = JUKYU_STATE_SHOTOKUSEIGEN Then
                                                            strJkyu = JUKYU_STATE_SHOTOKUSEIGEN
                                                        ElseIf drBase.Item("CERTIFICATE_STATUS").ToString = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                                                            strJkyu = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                                                        End If
                                                    End If
                                                End If
                                                '認定内->支給可能
                                                Dim strCheck As String
                                                ' strCheck is "1" only for SCRA060001 and "0" for
                                                ' the other two forms. It goes to
                                                ' funcCnvKasanKbnToJukyuState together with
                                                ' KASAN_KBN, the month's suspension flag and the
                                                ' candidate state.
                                                strCheck = "0"
                                                If pStrFormId = "frmPRPD010001" Or pStrFormId = "frmPRPD010002" Then
                                                    strCheck = "0"
                                                ElseIf pStrFormId = "frmSCRA060001" Then
                                                    strCheck = "1"
                                                End If

                                                strFlg = funcCnvKasanKbnToJukyuState(strCheck, drSyunyu.Item("KASAN_KBN").ToString, htDaityoTeishi(intYY)(Mh), strJkyu)


                                            Else
                                                '申請内/不認定->支給可能
                                                Dim strCheck As String
                                                ' For apply kinds other than "01", the candidate
                                                ' passed to the conversion is always "2", and the
                                                ' same strCheck rule applies.
                                                strCheck = "0"
                                                If pStrFormId = "frmPRPD010001" Or pStrFormId = "frmPRPD010002" Then
                                                    strCheck = "0"
                                                ElseIf pStrFormId = "frmSCRA060001" Then
                                                    strCheck = "1"
                                                End If

                                                strFlg = funcCnvKasanKbnToJukyuState(strCheck, drSyunyu.Item("KASAN_KBN").ToString, htDaityoTeishi(intYY)(Mh), "2")
                                            End If
                                        Else
                                            strFlg = "1"
                                        End If
                                        ' Each recalculated month stores the derived state and the
                                        ' income row's current KASAN_KBN.
                                        htDaityoState(intYY)(Mh) = strFlg
                                        htDaityoKasan(intYY)(Mh) = drSyunyu.Item("KASAN_KBN").ToString
                                    Else
                                        ' Months outside the window take JUKYU_STATE_n and
                                        ' KASAN_KBN_n from the copy rows found for this year, when
                                        ' those rows exist. Otherwise the seeded value stays.
                                        If bJkyuFound = True Then
                                            '過去月
                                            htDaityoState(intYY)(Mh) = drBaseCopy("JUKYU_STATE_" & Mh).ToString
                                        End If
                                        If bJkyuKasanFound = True Then
                                            htDaityoKasan(intYY)(Mh) = drDaityoKasan("KASAN_KBN_" & Mh).ToString
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    Next

                    '返戻金状態を格納するハッシュテーブルを返す。
                    htGenmengaku = New Hashtable
                    ' Both hashtables start empty and are filled by
                    ' funcCreateShinseiInfo_JugyoryoAndGenmengaku. Its inputs are the
                    ' certification start, the last processed month, the application start, and
                    ' the prior and current fees and reduction amounts.
                    htJuugyoNyuukin = New Hashtable

                    '保護者１、２・就学児から住民税額１、２・限度額１、２
                    funcCreateShinseiInfo_JugyoryoAndGenmengaku(pStrSchoolFile,
                                                                strCertificationId,
                                                               dtmCertificationDate,
                                                               dtmWrkLastYM,
                                                               dtmShinseiStart,
                                                               decCopyFees,
                                                               decCopyReduceAmount,
                                                               decFees,
                                                               decReduceAmount,
                                                               False,
                                                               htJuugyoNyuukin,
                                                               htGenmengaku)

                    ' The detail table is computed from the copy's T_JKSDAITYO_DETAIL, the filled
                    ' hashtables, the monthly limit and the three monthly tables built above.
                    dtbJiritsuShukei = funcCalcJKSDaityoDetailForHenkou(pDstCopy.Tables("T_JKSDAITYO_DETAIL"), dtmShinseiStart, dtmWrkLastYM, htJuugyoNyuukin, htGenmengaku, decMonthGendo, htDaityoState, htDaityoTeishi, htDaityoKasan, strCertificationId)

                    Dim decSikyuuBaseGaku As Decimal
                    Dim decSikyuuAddGaku As Decimal
                    Dim decSikyuuPayGaku As Decimal
                    ' funcGetSikyuGetsugaku reads an amount for the application start from the
                    ' detail table. Selectors 3, 4 and 5 feed PLAN_BASE_AMOUNT, PLAN_ADD_AMOUNT
                    ' and PLAN_PAY_AMOUNT respectively.
                    decSikyuuBaseGaku = funcGetSikyuGetsugaku(dtmShinseiStart, dtbJiritsuShukei, 3)
                    drBase("PLAN_BASE_AMOUNT") = decSikyuuBaseGaku
                    decSikyuuAddGaku = funcGetSikyuGetsugaku(dtmShinseiStart, dtbJiritsuShukei, 4)
                    drBase("PLAN_ADD_AMOUNT") = decSikyuuAddGaku
                    decSikyuuPayGaku = funcGetSikyuGetsugaku(dtmShinseiStart, dtbJiritsuShukei, 5)
                    drBase("PLAN_PAY_AMOUNT") = decSikyuuPayGaku

                    ' When KASAN_KBN equals JUKYU_STATE_FUNINKA, the withholding window runs from
                    ' the application start to the end of its period. Otherwise both dates are
                    ' cleared to DBNull.
                    If drSyunyu("KASAN_KBN") = JUKYU_STATE_FUNINKA Then
                        drBase("SASHITOME_START_DT") = dtmShinseiStart
                        drBase("SASHITOME_END_DT") = dtmEndMonth
                    Else
                        drBase("SASHITOME_START_DT") = DBNull.Value
                        drBase("SASHITOME_END_DT") = DBNull.Value
                    End If

                    ' The target year comes from the shared _intShoriNendo field. The period class
                    ' and income period are derived from the application start.
                    drSyunyu("TARGET_YEAR") = _intShoriNendo
                    drSyunyu("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dtmShinseiStart)
                    drSyunyu("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtmShinseiStart)


                    ' With pBDataSetDelete set, every existing state, addition and detail row for
                    ' this ID is deleted first. Apostrophes are doubled so that the Select filter
                    ' literal stays valid. Without the flag, the new rows are added alongside any
                    ' existing ones.
                    If pBDataSetDelete = True Then
                        For Each drDaityoState In pDstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & Replace(strCertificationId, "'", "''") & "'")
                            drDaityoState.Delete()
                        Next
                        For Each drDaityoKasan In pDstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID= '" & Replace(strCertificationId, "'", "''") & "'")
                            drDaityoKasan.Delete()
                        Next
                        For Each drDaityoKasan In pDstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & Replace(strCertificationId, "'", "''") & "'")
                            drDaityoKasan.Delete()
                        Next
                    End If

                    ' One new state row is added per year key, with JUKYU_STATE_1 to
                    ' JUKYU_STATE_12 taken from months 1 to 12. Hashtable key order is not
                    ' defined, so rows may not be added in year order.
                    For Mh As Integer = 0 To htDaityoState.Keys.Count - 1
                        Dim intYear As Integer = CType(htDaityoState.Keys(Mh), Integer)

                        Dim dr As DataRow
                        dr = pDstData.Tables("T_JKSDAITYO_STATE").NewRow

                        dr("TARGET_YEAR") = intYear
                        For Mh2 As Integer = 1 To 12
                            dr("JUKYU_STATE_" & Mh2.ToString) = htDaityoState(intYear)(Mh2)
                        Next
                        dr("CERTIFICATION_ID") = strCertificationId
                        pDstData.Tables("T_JKSDAITYO_STATE").Rows.Add(dr)
                    Next
                    ' Addition rows are rebuilt the same way, one per year key, from
                    ' htDaityoKasan.
                    For Mh As Integer = 0 To htDaityoKasan.Keys.Count - 1
                        Dim intYear As Integer = CType(htDaityoKasan.Keys(Mh), Integer)

                        Dim dr As DataRow
                        dr = pDstData.Tables("T_JKSDAITYO_KASAN").NewRow

                        dr("TARGET_YEAR") = intYear
                        For Mh2 As Integer = 1 To 12
                            dr("KASAN_KBN_" & Mh2.ToString) = htDaityoKasan(intYear)(Mh2)
                        Next
                        dr("CERTIFICATION_ID") = strCertificationId
                        pDstData.Tables("T_JKSDAITYO_KASAN").Rows.Add(dr)
                    Next

                    ' Each computed detail row is stamped with the certification ID before
                    ' ImportRow copies it into pDstData. ImportRow keeps the row's values and row
                    ' state.
                    For Mh As Integer = 0 To dtbJiritsuShukei.Rows.Count - 1
                        dtbJiritsuShukei.Rows(Mh)("CERTIFICATION_ID") = strCertificationId
                        pDstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtbJiritsuShukei.Rows(Mh))
                    Next

                    ' This applies to the whole dataset. Deleted rows are removed, added and
                    ' modified rows become Unchanged, and nothing changed here or earlier in
                    ' pDstData remains marked as pending.
                    pDstData.AcceptChanges()

                End If
            End If
        Catch ex As Exception
            ' Any failure goes back to the caller. Rows already changed before the failure stay
            ' changed, because nothing is rolled back.
            Throw ex
        End Try

    End Sub

End Class
