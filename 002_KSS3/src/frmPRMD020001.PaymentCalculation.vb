' Recalculates one certification's ledger data after a stop-type application and writes the
' results back into the shared dataset g_dstData, in a fee-based form (CalcData) and a credit-unit
' form (CalcDataUnit). Each method reads the application row by index, takes base values from both
' g_dstData and g_dstCopy, derives start and end dates, and builds per-year state, add and stop
' hashtables through clsCalcCommon. Those hashtables are then adjusted according to the
' APPLY_KUBUN code and fed into the amount calculations. Summary amounts go onto the g_dstData
' base row, and the per-ID state, detail and stop rows (plus unit and group rows in CalcDataUnit)
' are deleted and rebuilt before AcceptChanges. The calculations run before the deletions, so they
' still see the existing rows.
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section


Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region " Enum "


    ''' <summary>
    ''' 画面モード
    ''' </summary>
    Private Enum enDispMode

        ''' <summary>
        ''' Members take implicit values 0 through 3 in declaration order, so inserting or
        ''' reordering members changes the numbers stored for each mode.
        ''' </summary>
        eDefault

        eCsvIn

        eDecide

        eDisp

    End Enum

#End Region

#Region " 事由が『取消、死亡』の場合の計算時データ調整処理 - CalcData(Integer)/CalcDataUnit(Interger)"

    ''' <summary>
    ''' CalcData
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">T_SHINSEIINFOの行のインデックス</param>
    ''' <remarks>事由が『取消、死亡』の場合の計算時データ調整処理を行う</remarks>
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)

        ' Any exception is rethrown to the caller, and the Finally block writes the end trace log
        ' on both success and failure.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]CalcData：開始")
            ' p_intShinseiRowIndex must be a valid row index of T_SHINSEIINFO, otherwise the
            ' indexer throws before any data is touched.
            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strShinseiId As String = drShinseiInfo.Item("CERTIFICATION_ID").ToString()
            ' Base rows for the same ID are looked up in both datasets: g_dstData supplies the
            ' plan values that this method overwrites, and g_dstCopy supplies DATE2, FEES and
            ' REDUCE_AMOUNT as inputs.
            Dim drJksDaityoBase() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strShinseiId & "'")
            Dim drCopyBase() As DataRow = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strShinseiId & "'")
            ' Only the first matching base row is used; if either Select returns nothing, indexing
            ' (0) throws and the Catch rethrows it.
            Dim strRowId As String = drJksDaityoBase(0).Item("ROW_ID").ToString()
            Dim strApplyType As String = drShinseiInfo.Item("APPLY_KUBUN")
            Dim dtmStartDate As Date = CDate(drJksDaityoBase(0).Item("START_DT"))
            Dim intZankikan As Integer = CInt(drJksDaityoBase(0).Item("ZANKIKAN"))
            ' The end date is derived from g_dstCopy's DATE2, not from g_dstData, so overwriting
            ' DATE2 in g_dstData further down does not change this value.
            Dim dtmEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(drCopyBase(0).Item("DATE2").ToString(), dtmStartDate, intZankikan)
            Dim boolIsMaster1161Nashi As Boolean = False

            ' Only code "07" sets the flag, and the flag is used solely as an argument to
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku.
            If strApplyType = "07" Then
                boolIsMaster1161Nashi = True
            End If

            '支給停止情報作成
            'データ作成するためStartYMを求める（年度末に全体のデータが作成するため、支給停止期間を延長する)
            Dim dtmStartYMForData As Date
            ' Code "05" anchors the calculation at the ledger START_DT; every other code uses
            ' START_YM from the application row, which must then hold a valid date for CDate.
            If strApplyType = "05" Then
                dtmStartYMForData = dtmStartDate
            Else
                dtmStartYMForData = CDate(drShinseiInfo.Item("START_YM"))
            End If
            Dim dtmTeishiNendFinalDate As Date
            ' The anchor month is moved forward by clsDefine._intTeishiExtendMonth and then passed
            ' through funcGetNendFinalDate; the result is used only on the "02" branches below.
            dtmTeishiNendFinalDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth, dtmStartYMForData)
            dtmTeishiNendFinalDate = clsCalcCommon.funcGetNendFinalDate(dtmTeishiNendFinalDate)
            '料金
            Dim decFees As Decimal = CDec(drCopyBase(0).Item("FEES"))
            Dim decReduceAmount As Decimal = CDec(drCopyBase(0).Item("REDUCE_AMOUNT"))
            Dim decPlanFees As Decimal = CDec(drJksDaityoBase(0).Item("FEES"))
            Dim decPlanReduceAmount As Decimal = CDec(drJksDaityoBase(0).Item("REDUCE_AMOUNT"))

            ' g_strGendogaku must hold a numeric string, otherwise CDec throws.
            Dim decGendogaku As Decimal = CDec(g_strGendogaku)

            ' Each of these three hashtables is keyed by year, and each value is indexed by month
            ' 1 to 12, as the write-back loops below show. The same objects go to the adjustment
            ' and calculation calls and are then written out, so the written rows reflect whatever
            ' those calls change.
            Dim htJukyuState As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strShinseiId)
            Dim htKasan As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strShinseiId)
            Dim htHoikuTeishiFlg As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strShinseiId)
            ' This adjusted end date bounds most of the later calls, but the "06" state adjustment
            ' uses dtmEndDate and the "02" calls use dtmTeishiNendFinalDate instead.
            Dim dtmEndDateForHenkou As Date = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtmStartDate, dtmEndDate, dtmStartYMForData, intZankikan, strApplyType, htHoikuTeishiFlg)
            '料金消滅区分が「3」の場合は計算後、停止対象期間に合わせた結果を【プランベース】に表示させる
            If strApplyType = "03" OrElse strApplyType = "05" Then
                ' For "03" and "05" the plan row's DATE2 is replaced with the adjusted end date,
                ' so that row shows the adjusted end date.
                drJksDaityoBase(0).Item("DATE2") = dtmEndDateForHenkou
            End If
            '料金消滅区分が「2」の場合
            If strApplyType = "02" Then
                ' Stop flags are adjusted only for "02" (up to the extended fiscal-year end) and
                ' "03" (up to the adjusted end date); for any other code htHoikuTeishiFlg keeps
                ' the values it was built with.
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmStartDate, dtmTeishiNendFinalDate, dtmStartYMForData, strApplyType, htHoikuTeishiFlg)
            ElseIf strApplyType = "03" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmStartYMForData, strApplyType, htHoikuTeishiFlg)
            End If

            '受給状態に対する調整
            If strApplyType = "02" Then
                ' The end bound passed to the state adjustment depends on the code: "02" uses
                ' dtmTeishiNendFinalDate, "06" uses the unadjusted dtmEndDate, and all other codes
                ' use dtmEndDateForHenkou.
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmTeishiNendFinalDate, dtmStartYMForData, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            ElseIf strApplyType = "06" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDate, dtmStartYMForData, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmStartYMForData, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            End If

            ' htTekiyou and htNendo start empty. They are filled by the next call and read by the
            ' yearly calculation, so that call must come first.
            Dim htTekiyou As New Hashtable '適用ID

            Dim htNendo As New Hashtable '年度ID
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strShinseiId, _
                                                                         dtmStartDate, dtmEndDateForHenkou, dtmStartYMForData, _
                                                                         decFees, decReduceAmount, decPlanFees, decPlanReduceAmount, boolIsMaster1161Nashi, _
                                                                            htTekiyou, htNendo)

            '年額計算
            Dim dtTarget As DataTable = clsCalcCommon.funcCalcJKSDaityoDetailForHenkou(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), dtmStartYMForData, dtmEndDateForHenkou, htTekiyou, htNendo, decGendogaku, htJukyuState, htHoikuTeishiFlg, htKasan, strShinseiId)

            '計算結果を集計データにセット
            Dim decPlanAddAmount As Decimal
            Dim decPlanBaseAmount As Decimal
            Dim decPlanPayAmount As Decimal
            '計画台帳
            decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 3)
            drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = decPlanBaseAmount
            decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 4)
            drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = decPlanAddAmount
            decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 5)
            drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = decPlanPayAmount

            '既存情報削除
            Dim drState As DataRow
            Dim drDetail As DataRow
            Dim drTeishi As DataRow
            '受給状態情報
            For Each drState In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strShinseiId & "'")
                drState.Delete()
            Next

            '長期優待者台帳計算結果
            For Each drDetail In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strShinseiId & "'")
                drDetail.Delete()
            Next
            '保育料停止フラグ
            For Each drTeishi In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strShinseiId & "'")
                drTeishi.Delete()
            Next

            '計算結果のデータ作成
            Dim decTargetYear As Integer
            Dim decTargetTuki As Integer
            Dim newSikyuStateDr As DataRow
            '長期優待者台帳計算結果
            For i As Integer = 0 To htJukyuState.Keys.Count - 1 Step 1
                decTargetYear = CInt(htJukyuState.Keys(i))
                newSikyuStateDr = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow()

                newSikyuStateDr.Item("TARGET_YEAR") = decTargetYear
                For decTargetTuki = 1 To 12 Step 1
                    newSikyuStateDr.Item("JUKYU_STATE_" & decTargetTuki.ToString()) = htJukyuState(decTargetYear)(decTargetTuki)
                Next
                newSikyuStateDr.Item("ROW_ID") = strRowId
                newSikyuStateDr.Item("CERTIFICATION_ID") = strShinseiId
                'データセットにコピー
                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(newSikyuStateDr)

            Next


            '計算結果のデータ作成
            For r As Integer = 0 To dtTarget.Rows.Count - 1 Step 1

                ' The ID and ROW_ID are stamped on each calculated row before ImportRow, which
                ' copies the row's values and row state into T_JKSDAITYO_DETAIL.
                dtTarget.Rows(r).Item("ROW_ID") = strRowId
                dtTarget.Rows(r).Item("CERTIFICATION_ID") = strShinseiId
                '台帳計算結果データセット
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtTarget.Rows(r))

            Next

            '計算結果のデータ作成
            Dim decTargetKaInd As Integer
            Dim newSikyuTeishiFlgDr As DataRow
            ' The same year-by-month layout is used for stop flags: month 1 to 12 fill
            ' TEISHI_FLG_1 to TEISHI_FLG_12.
            For decTargetKaInd = 0 To htHoikuTeishiFlg.Keys.Count - 1 Step 1
                decTargetYear = CInt(htHoikuTeishiFlg.Keys(decTargetKaInd))
                newSikyuTeishiFlgDr = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow()

                newSikyuTeishiFlgDr.Item("TARGET_YEAR") = decTargetYear

                For decTargetTuki = 1 To 12 Step 1
                    newSikyuTeishiFlgDr.Item("TEISHI_FLG_" & decTargetTuki.ToString()) = htHoikuTeishiFlg(decTargetYear)(decTargetTuki)
                Next

                newSikyuTeishiFlgDr.Item("ROW_ID") = strRowId
                newSikyuTeishiFlgDr.Item("CERTIFICATION_ID") = strShinseiId
                'データセットにコピー
                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(newSikyuTeishiFlgDr)

            Next

            ' Accepts every pending change in g_dstData. The deleted rows are removed for good and
            ' the added or imported rows become Unchanged, so RowState no longer marks these
            ' edits.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            ' The exception is rethrown so that the caller sees the failure. Changes made before
            ' the failure remain unaccepted in g_dstData.
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]CalcData：終了")

        End Try

    End Sub
    ''' <summary>
    ''' CalcDataUnit
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">T_SHINSEIINFOの行のインデックス</param>
    ''' <remarks>事由が『取消、死亡』の場合の計算時データ調整処理を行う</remarks>
    Private Sub CalcDataUnit(ByVal p_intShinseiRowIndex As Integer)

        ' This is the credit-unit counterpart of CalcData. It also rebuilds T_JKSDAITYO_UNITS and
        ' T_GROUP_INFO and sets the unit totals on the base row.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]CalcDataUnit：開始")
            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationID As String = drShinseiInfo.Item("CERTIFICATION_ID").ToString()
            Dim drJksDaityoBase() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationID & "'")
            Dim drCopyBase() As DataRow = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationID & "'")
            Dim strRowId As String = drJksDaityoBase(0).Item("ROW_ID").ToString()

            ' The copy is taken before any table is changed, so the group calculation works from
            ' this ID's group rows as they were on entry.
            Dim dstWork As DataSet
            'グループマスタを手を加える前に取得　affect更新時使われている
            dstWork = g_dstData.Copy

            'グループデータをクリア(計画があった場合削除)
            dstWork.Tables("T_GROUP_INFO").Clear()
            'グループデータを取得
            Dim drGroupAfterSearch() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" + strCertificationID + "'")
            Dim intI As Integer
            For intI = 0 To drGroupAfterSearch.Length - 1
                dstWork.Tables("T_GROUP_INFO").ImportRow(drGroupAfterSearch(intI))
            Next
            Dim strApplyType As String = drShinseiInfo.Item("APPLY_KUBUN")
            Dim dtmStartDate As Date = CDate(drJksDaityoBase(0).Item("START_DT"))
            Dim intZankikan As Integer = CInt(drJksDaityoBase(0).Item("ZANKIKAN"))
            Dim dtmEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(drCopyBase(0).Item("DATE2").ToString(), dtmStartDate, intZankikan)
            Dim dtmAdjustYMFor43 As Date
            Dim boolIsMaster1161Nashi As Boolean = False

            ' boolIsMaster1161Nashi is still False here, so both "05" and "07" anchor at START_DT
            ' and every other code uses START_YM.
            If strApplyType = "05" OrElse _
               (strApplyType = "07" AndAlso Not boolIsMaster1161Nashi) Then
                dtmAdjustYMFor43 = dtmStartDate
            Else
                dtmAdjustYMFor43 = CDate(drShinseiInfo.Item("START_YM"))
            End If

            '支給停止情報作成
            'データ作成するためStartYMを求める（年度末に全体のデータが作成するため、支給停止期間を延長する)
            Dim dtmTeishiNendFinalDate As Date
            ' Unlike CalcData, the extension here is one month shorter (_intTeishiExtendMonth - 1)
            ' before the fiscal-year end is taken.
            dtmTeishiNendFinalDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dtmAdjustYMFor43)
            dtmTeishiNendFinalDate = clsCalcCommon.funcGetNendFinalDate(dtmTeishiNendFinalDate)

            ' This method uses the credit-unit fee columns, where CalcData uses FEES and
            ' REDUCE_AMOUNT; the copy and plan pairs come from the same two sources as in
            ' CalcData.
            Dim decCreditFees As Decimal = CDec(drCopyBase(0).Item("CREDIT_UNIT_FEES"))
            Dim decCreditReduceAmount As Decimal = CDec(drCopyBase(0).Item("CREDIT_REDUCE_FEES"))
            Dim decPlanCreditFees As Decimal = CDec(drJksDaityoBase(0).Item("CREDIT_UNIT_FEES"))
            Dim decPlanCreditReduceAmount As Decimal = CDec(drJksDaityoBase(0).Item("CREDIT_REDUCE_FEES"))

            Dim decGendogaku As Decimal = CDec(g_strGendogaku)

            Dim htJukyuState As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationID)
            Dim htKasan As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationID)
            Dim htHoikuTeishiFlg As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationID)
            Dim dtmEndDateForHenkou As Date = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtmStartDate, dtmEndDate, dtmAdjustYMFor43, intZankikan, strApplyType, htHoikuTeishiFlg)

            '取消の場合は計算後、停止対象期間に合わせた結果を【プランベース】に表示させる
            If strApplyType = "03" OrElse strApplyType = "05" Then
                drJksDaityoBase(0).Item("DATE2") = dtmEndDateForHenkou
            End If

            '料金消滅区分が「2」の場合
            If strApplyType = "02" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmStartDate, dtmTeishiNendFinalDate, dtmAdjustYMFor43, strApplyType, htHoikuTeishiFlg)
            ElseIf strApplyType = "03" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmAdjustYMFor43, strApplyType, htHoikuTeishiFlg)
            End If

            '受給状態に対する調整
            If strApplyType = "02" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmTeishiNendFinalDate, dtmAdjustYMFor43, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            ElseIf strApplyType = "06" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDate, dtmAdjustYMFor43, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmAdjustYMFor43, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)
            End If

            Dim htTekiyou As New Hashtable '適用ID
            Dim htNendo As New Hashtable '年度ID
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationID, _
                                                                      dtmStartDate, dtmEndDateForHenkou, dtmAdjustYMFor43, _
                                                                      decCreditFees, decCreditReduceAmount, _
                                                                      decPlanCreditFees, decPlanCreditReduceAmount, boolIsMaster1161Nashi, _
                                                                      htTekiyou, htNendo)

            'グループ計算
            Dim dtTarget As DataTable
            ' The group calculation uses the plan credit amounts, UNIT_GENDO and YEAR_GENDO_UNITS
            ' from the first g_drGendoMaster row, and ALL_UNITS. That master must therefore have
            ' at least one row with numeric values.
            dtTarget = clsCalcCommon.funcCalcGroup(decPlanCreditFees _
                                                   , decPlanCreditReduceAmount _
                                                   , CDec(g_drGendoMaster(0).Item("UNIT_GENDO").ToString()) _
                                                   , CInt(drJksDaityoBase(0).Item("ALL_UNITS")) _
                                                   , CInt(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString()) _
                                                   , dstWork.Tables("T_GROUP_INFO"))

            '単位計算
            Dim dtTargetUnit As DataTable
            ' The unit calculation receives g_dstData's T_JKSDAITYO_UNITS before this ID's rows
            ' are deleted below, together with the group result dtTarget.
            dtTargetUnit = clsCalcCommon.funcCalcJKSDaityoUnitsForHenkou(g_dstData.Tables("T_JKSDAITYO_UNITS") _
                                                                         , dtTarget _
                                                                         , htJukyuState _
                                                                         , htHoikuTeishiFlg _
                                                                         , htKasan _
                                                                         , dtmStartDate _
                                                                         , dtmEndDateForHenkou _
                                                                         , CDec(g_drGendoMaster(0).Item("UNIT_GENDO").ToString()) _
                                                                         , CInt(drJksDaityoBase(0).Item("ALL_UNITS")) _
                                                                         , CInt(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString()) _
                                                                         , htTekiyou _
                                                                         , htNendo)
            '年額計算
            Dim dtTarget_tani As DataTable
            ' The yearly detail is built from the unit result and reads g_dstData's
            ' T_JKSDAITYO_DETAIL before the deletion step runs.
            dtTarget_tani = clsCalcCommon.funcCalcJKSDaityoDetail_TaniForHenkou(g_dstData.Tables("T_JKSDAITYO_DETAIL") _
                                                                                , dtTargetUnit _
                                                                                , htJukyuState _
                                                                                , htHoikuTeishiFlg _
                                                                                , htKasan, _
                                                                                dtmStartDate, _
                                                                                dtmEndDateForHenkou, _
                                                                                strCertificationID)


            '計算結果を【台帳】【プランベース】にセット
            '月額ベース
            Dim decMonthFees As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 1)
            '月額減免額
            Dim decMonthReduceAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 2)

            '料金
            drJksDaityoBase(0).Item("FEES") = decMonthFees
            drJksDaityoBase(0).Item("REDUCE_AMOUNT") = decMonthReduceAmount

            '単位数が0でないときに計算を行う
            If decPlanCreditFees >= decPlanCreditReduceAmount Then
                '計画台帳
                Dim decPlanBaseAmount As Decimal
                Dim decPlanAddAmount As Decimal
                Dim decPlanPayAmount As Decimal
                decPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 3)
                drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = decPlanBaseAmount
                decPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 4)
                drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = decPlanAddAmount

                'プランベース総収入
                decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 5)
                drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = decPlanPayAmount
            Else
                '単位数0の場合は額を0として表示
                drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = 0
                drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = 0
                drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = 0
            End If

            '既存情報削除
            Dim drState As DataRow
            Dim drDetail As DataRow
            Dim drTeishi As DataRow
            Dim drUnits As DataRow
            '受給状態情報
            For Each drState In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationID & "'")
                drState.Delete()
            Next
            '長期優待者台帳計算結果
            For Each drDetail In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationID & "'")
                drDetail.Delete()
            Next
            '給付管理台帳単位数計算結果
            For Each drUnits In g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & strCertificationID & "'")
                drUnits.Delete()
            Next
            '保育料停止フラグ
            For Each drTeishi In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationID & "'")
                drTeishi.Delete()
            Next

            '計算結果のデータ作成
            Dim decTargetYear As Integer
            Dim decTargetTuki As Integer
            Dim newSikyuStateDr As DataRow
            '長期優待者台帳計算結果
            For i As Integer = 0 To htJukyuState.Keys.Count - 1 Step 1
                decTargetYear = CInt(htJukyuState.Keys(i))
                newSikyuStateDr = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow()

                newSikyuStateDr.Item("TARGET_YEAR") = decTargetYear
                For decTargetTuki = 1 To 12 Step 1
                    newSikyuStateDr.Item("JUKYU_STATE_" & decTargetTuki.ToString()) = htJukyuState(decTargetYear)(decTargetTuki)
                Next
                newSikyuStateDr.Item("ROW_ID") = strRowId
                newSikyuStateDr.Item("CERTIFICATION_ID") = strCertificationID
                'データセットにコピー
                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(newSikyuStateDr)

            Next

            '計算結果のデータ作成
            For r As Integer = 0 To dtTarget_tani.Rows.Count - 1 Step 1

                dtTarget_tani.Rows(r).Item("CERTIFICATION_ID") = strCertificationID
                dtTarget_tani.Rows(r).Item("ROW_ID") = strRowId
                '台帳計算結果データセット
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtTarget_tani.Rows(r))

            Next

            '一旦TEXTデータ取得　データが取得出来なかったばあい破棄
            Dim drGroupAffterSearch() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" + strCertificationID + "'")

            'グループマスタの処理を書く
            '以前のデータを削除し、計画データセットの内容をグループデータセットにセット

            If drGroupAffterSearch.Length <> 0 Then
                For Each drGroup As DataRow In g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationID & "'")
                    drGroup.Delete()
                Next
                'グループ
                Dim intR As Integer
                For intR = 0 To dtTarget.Rows.Count - 1

                    g_dstData.Tables("T_GROUP_INFO").ImportRow(dtTarget.Rows(intR))

                Next
            End If

            '単位数
            Dim intR1 As Integer
            For intR1 = 0 To dtTargetUnit.Rows.Count - 1 Step 1

                dtTargetUnit.Rows(intR1).Item("CERTIFICATION_ID") = strCertificationID
                dtTargetUnit.Rows(intR1).Item("ROW_ID") = strRowId
                '台帳計算結果データセット
                g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(dtTargetUnit.Rows(intR1))

            Next


            '累積単位数計算
            Dim intRuisekiUnits As Integer = 0
            '総単位数(通常単位数+加算単位数)計算
            Dim intUnits As Integer = 0
            '利用期間(月)計算
            Dim intRiyou As Integer = 0


            'グループ　0件時計算しない
            drGroupAfterSearch = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" + strCertificationID + "'")
            Dim intG As Integer
            For intG = 0 To drGroupAfterSearch.Count - 1
                ' Both columns are added to Integer totals through implicit conversion, so each
                ' value must convert to a number.
                intRuisekiUnits += drGroupAfterSearch(intG).Item("CREDIT_REGISTER_UNITS")
                intUnits += drGroupAfterSearch(intG).Item("UNITS")
            Next
            '利用期間
            intRiyou = clsCommon.funcCalcRisyuuKikan(dtTarget_tani)


            '累積単位数
            drJksDaityoBase(0).Item("RUISEKI_UNITS") = intRuisekiUnits

            '総単位数、利用期間
            If drGroupAfterSearch.Count = 0 Then

                drJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = ""
                drJksDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = ""

            Else

                drJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = intUnits
                drJksDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = intRiyou

            End If

            '計算結果のデータ作成
            Dim decTargetKaInd As Integer
            Dim newSikyuTeishiFlgDr As DataRow
            For decTargetKaInd = 0 To htHoikuTeishiFlg.Keys.Count - 1 Step 1
                decTargetYear = CInt(htHoikuTeishiFlg.Keys(decTargetKaInd))
                newSikyuTeishiFlgDr = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow()

                newSikyuTeishiFlgDr.Item("TARGET_YEAR") = decTargetYear

                For decTargetTuki = 1 To 12 Step 1
                    newSikyuTeishiFlgDr.Item("TEISHI_FLG_" & decTargetTuki.ToString()) = htHoikuTeishiFlg(decTargetYear)(decTargetTuki)
                Next

                newSikyuTeishiFlgDr.Item("ROW_ID") = strRowId
                newSikyuTeishiFlgDr.Item("CERTIFICATION_ID") = strCertificationID
                'データセットにコピー
                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(newSikyuTeishiFlgDr)

            Next

            ' Commits all the deletions, imports and new rows in g_dstData in one step, as in
            ' CalcData.
            g_dstData.AcceptChanges()

        Catch ex As Exception

            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD020001][支給停止登録]CalcDataUnit：終了")

        End Try

    End Sub


#End Region

End Class
