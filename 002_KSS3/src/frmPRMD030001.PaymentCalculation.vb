' Recalculates one certification's payment schedule after a change application, either by monthly
' fees (CalcData) or by credit units (CalcDataUnit). Both methods take a row index into
' T_SHINSEIINFO of the shared g_dstData set and find the matching T_JKSDAITYO_BASE rows in
' g_dstData (the current values, which get written back) and in g_dstCopy (the copy, which is only
' read). They then load the per-year hashtables for hsJukyuState, hsKasan and hsTeishi through
' clsCalcCommon, adjust them by APPLY_KUBUN, and compute a detail table from which the plan
' amounts on the current base row are set. Each method finishes by deleting this certification's
' old rows in the dependent tables and adding the recalculated ones. Last comes AcceptChanges on
' all of g_dstData. The order matters: hsTeishi is adjusted before hsJukyuState, the hashtables
' before the detail calculation, and deletions before inserts.
Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

#Region " 列挙型 "

    ''' <summary>
    ''' 処理モード列挙
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enDispMode
        eDefault = 0                '指定なし(全ての自動処理を行う)
        eCsvIn = 1                  '【支給再開】(2014/05/07)
        eDecide = 2                 '【支給停止】'決定処理
        eDisp = 3                   '内容確認
    End Enum

#End Region

#Region "メンバー変数"

#End Region

    ''' <summary>
    ''' 計算処理
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">データロウインデックス</param>
    ''' <remarks>変更伴う再計算</remarks>
    Private Sub CalcData(p_intShinseiRowIndex As Integer)

        ' Any exception is rethrown, and the Finally block still writes the end trace, so every
        ' start log entry gets a matching end entry even on failure.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CalcData：開始", Nothing)
            ' An index outside the T_SHINSEIINFO row range throws here, and the exception reaches
            ' the caller through the Catch.
            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)

            Dim strCertificationId As String = drShinseiInfo("CERTIFICATION_ID").ToString()
            '認定情報（Ｔ＿ＪＫＳＤＡＩＴＹＯ＿ＢＡＳＥ）
            Dim drJKSDaityoBase_Uc As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' Index 0 of both Select results is used below, so g_dstData and g_dstCopy must each
            ' hold a base row for this CERTIFICATION_ID, or an index error is raised. _Uc rows
            ' come from g_dstData and are written to; _Cp rows come from g_dstCopy and are only
            ' read for DATE2, FEES and REDUCE_AMOUNT.
            Dim drJKSDaityoBase_Cp As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' This ROW_ID is stamped on every rebuilt state, detail and teishi row, which ties
            ' them to the current base row.
            Dim strRowID As String = drJKSDaityoBase_Uc(0)("ROW_ID").ToString()
            Dim strApply_Kubun As String = drShinseiInfo.Item("APPLY_KUBUN")
            Dim int_intZankikan As Integer
            Dim dateWKSTartDt As Date               '支給開始日（仮）
            Dim dateShinseiStartDt As Date          '申請事由の開始時点(この日から再延長ができるように画面で制御する）
            Dim dateHenkouEndDt As Date             '変更後支給終了日
            Dim dateTeishiEndDT_Cp As Date          '一時支給停止解除日（コピーデータ）
            Dim dateNendEndDt As Date               '前年度最終日
            Dim intFees_Cp As Decimal               '授業料（コピーデータ）
            Dim intReduce_Cp As Decimal             '減免額（コピーデータ）
            Dim intFees_Uc As Decimal               '授業料（元データ）
            Dim intReduce_Uc As Decimal             '減免額（元データ）
            Dim intGendogaku As Decimal             '限度額 2014_12_24

            Dim hsJukyuState As Hashtable
            Dim hsKasan As Hashtable
            Dim hsTeishi As Hashtable
            Dim hsTargetYear_1 As Hashtable
            Dim hsTargetYear_2 As Hashtable
            Dim dataTableJugyoryo As DataTable
            Dim intFlg As Boolean

            ' intFlg is True only for kubun "07". Its one use is as an argument to
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku.
            If strApply_Kubun = "07" Then
                intFlg = True
            Else
                intFlg = False
            End If

            ' dateHenkouEndDt combines the copy's DATE2 with the current row's START_DT and
            ' ZANKIKAN.
            dateWKSTartDt = drJKSDaityoBase_Uc(0)("START_DT")
            int_intZankikan = drJKSDaityoBase_Uc(0)("ZANKIKAN")
            dateHenkouEndDt = clsCalcCommon.funcGetJukyuEndDate(drJKSDaityoBase_Cp(0)("DATE2").ToString, dateWKSTartDt, int_intZankikan)

            ' Kubun "05" starts from the base START_DT and every other kubun from the
            ' application's START_YM. The chosen date also seeds dateNendEndDt:
            ' clsDefine._intTeishiExtendMonth months later, then moved by funcGetNendFinalDate.
            If strApply_Kubun = "05" Then
                dateShinseiStartDt = dateWKSTartDt
            Else
                dateShinseiStartDt = drShinseiInfo("START_YM")
            End If

            'Bug_527_148_複数情報エラー_Val_2014_12_04 Start
            dateNendEndDt = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth, dateShinseiStartDt)
            'Bug_527_148_複数情報エラー_Val_2014_12_04 End

            dateNendEndDt = clsCalcCommon.funcGetNendFinalDate(dateNendEndDt)

            ' Fees and reductions are read from both sources, _Cp from g_dstCopy and _Uc from
            ' g_dstData, and all four go into the per-year fee calculation below.
            intFees_Cp = drJKSDaityoBase_Cp(0)("FEES")
            intReduce_Cp = drJKSDaityoBase_Cp(0)("REDUCE_AMOUNT")
            intFees_Uc = drJKSDaityoBase_Uc(0)("FEES")
            intReduce_Uc = drJKSDaityoBase_Uc(0)("REDUCE_AMOUNT")
            ' g_strGendogaku is converted with CDec, so a value that is not numeric throws at this
            ' point.
            intGendogaku = CDec(g_strGendogaku)

            ' Each hashtable is keyed by an Integer target year, and each value is indexed by
            ' months 1 to 12, as the insert loops below read them. They start from the
            ' g_strSchoolFile data and are changed by the calls that follow.
            hsJukyuState = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationId)    '各月適用支給月または全額支払済年月
            hsKasan = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationId)         '委託料
            hsTeishi = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationId)       '各月停止年月

            ' The end date is derived from hsTeishi before that table is modified. It must come
            ' first because both modification calls below take it as an input.
            dateTeishiEndDT_Cp = clsCalcCommon.funcGetJukyuEndDateForHenkou(dateWKSTartDt, dateHenkouEndDt, dateShinseiStartDt, int_intZankikan, strApply_Kubun, hsTeishi)

            ' Only kubun "03" and "05" write the derived end date into DATE2 of the current base
            ' row. Other kubun leave DATE2 unchanged.
            If strApply_Kubun = "03" OrElse strApply_Kubun = "05" Then
                drJKSDaityoBase_Uc(0)("DATE2") = dateTeishiEndDT_Cp
            End If
            ' Kubun "02" rewrites hsTeishi up to dateNendEndDt, and "03" up to dateTeishiEndDT_Cp.
            ' Every other kubun keeps hsTeishi as loaded. This runs before the state step because
            ' that step also receives hsTeishi.
            If strApply_Kubun = "02" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dateWKSTartDt, dateNendEndDt, dateShinseiStartDt, strApply_Kubun, hsTeishi)
            ElseIf strApply_Kubun = "03" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, strApply_Kubun, hsTeishi)
            End If

            ' The end date for the state and kasan adjustment depends on kubun: "02" uses
            ' dateNendEndDt, "06" uses dateHenkouEndDt, and any other kubun uses
            ' dateTeishiEndDT_Cp.
            If strApply_Kubun = "02" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateNendEndDt, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            ElseIf strApply_Kubun = "06" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateHenkouEndDt, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            End If

            'Bug_526_補助額一覧追加_Val_2014_12_04 Start
            hsTargetYear_1 = New Hashtable
            ' Both year tables are created empty here, handed to
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku, and then passed on to the detail
            ' calculation.
            hsTargetYear_2 = New Hashtable
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationId, dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, intFees_Cp, intReduce_Cp, intFees_Uc, intReduce_Uc, intFlg, hsTargetYear_1, hsTargetYear_2)
            'Bug_526_補助額一覧追加_Val_2014_12_04 End
            dataTableJugyoryo = clsCalcCommon.funcCalcJKSDaityoDetailForHenkou(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), dateShinseiStartDt, dateTeishiEndDT_Cp, hsTargetYear_1, hsTargetYear_2, intGendogaku, hsJukyuState, hsTeishi, hsKasan, strCertificationId)

            '支給額
            Dim dcPlanBaseAmount As Decimal
            ' funcGetSikyuGetsugaku reads the same detail table at dateShinseiStartDt with a
            ' different column selector each time. Selector 3 gives PLAN_BASE_AMOUNT, 4 gives
            ' PLAN_ADD_AMOUNT and 5 gives PLAN_PAY_AMOUNT.
            dcPlanBaseAmount = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 3)
            drJKSDaityoBase_Uc(0)("PLAN_BASE_AMOUNT") = dcPlanBaseAmount

            '減免額
            Dim dcPlanAddAmount As Decimal
            dcPlanAddAmount = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 4)
            drJKSDaityoBase_Uc(0)("PLAN_ADD_AMOUNT") = dcPlanAddAmount

            '支払額
            Dim dcPayAmount As Decimal
            dcPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 5)
            drJKSDaityoBase_Uc(0)("PLAN_PAY_AMOUNT") = dcPayAmount

            'ーーーーーーーー状況マスタ、委託料テーブル、一時支給するテーブルをいったん内容削除ーーーーーー
            Dim rows() As DataRow
            Dim drNewState As DataRow
            ' Select returns an array of matching rows, so deleting while walking it is allowed.
            ' Delete only marks each row, and the final AcceptChanges removes it.
            rows = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewState = rows(i)
                drNewState.Delete()
            Next

            Dim drNewDetail As DataRow
            rows = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewDetail = rows(i)
                drNewDetail.Delete()
            Next

            Dim drNewTeishi As DataRow
            rows = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewTeishi = rows(i)
                drNewTeishi.Delete()
            Next

            '状況マスタ、委託料テーブル、一時支給するテーブルを作成
            Dim drInsJKSDaityoState As DataRow
            ' One state row is added per year key. JUKYU_STATE_1 to JUKYU_STATE_12 take elements 1
            ' to 12 of that year's array, so element 0 is never written. Years are inserted in
            ' Hashtable key order, which is not sorted.
            For Each i As Integer In hsJukyuState.Keys
                drInsJKSDaityoState = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow()
                drInsJKSDaityoState("TARGET_YEAR") = i
                For intCount As Integer = 1 To 12
                    drInsJKSDaityoState("JUKYU_STATE_" & intCount.ToString) = hsJukyuState.Item(i)(intCount)
                Next
                drInsJKSDaityoState("ROW_ID") = strRowID
                drInsJKSDaityoState("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drInsJKSDaityoState)
            Next

            ' ROW_ID and CERTIFICATION_ID are set on the calculated row first, because ImportRow
            ' copies the row's values as they are at that moment.
            For i As Integer = 0 To dataTableJugyoryo.Rows.Count - 1 Step 1
                dataTableJugyoryo.Rows(i)("ROW_ID") = strRowID
                dataTableJugyoryo.Rows(i)("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dataTableJugyoryo.Rows(i))
            Next

            Dim drInsJKSDaityoTeishi As DataRow
            ' hsTeishi is written the same way as the state table, into TEISHI_FLG_1 to
            ' TEISHI_FLG_12.
            For Each i As Integer In hsTeishi.Keys
                drInsJKSDaityoTeishi = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow()
                drInsJKSDaityoTeishi("TARGET_YEAR") = i
                For intCount As Integer = 1 To 12
                    drInsJKSDaityoTeishi("TEISHI_FLG_" & intCount.ToString) = hsTeishi.Item(i)(intCount)
                Next
                drInsJKSDaityoTeishi("ROW_ID") = strRowID
                drInsJKSDaityoTeishi("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drInsJKSDaityoTeishi)
            Next

            ' AcceptChanges applies to the whole of g_dstData, not just this certification.
            ' Deleted rows are dropped, and every other row becomes Unchanged with no pending
            ' change left.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CalcData：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 単位制計算処理
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">データロウインデックス</param>
    ''' <remarks></remarks>
    Private Sub CalcDataUnit(p_intShinseiRowIndex As Integer)

        ' This is the credit-unit variant of CalcData. It additionally rebuilds group info and
        ' unit rows, overwrites FEES and REDUCE_AMOUNT, and totals the registered units.
        Try

            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CalcDataUnit：開始", Nothing)

            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationId As String = drShinseiInfo("CERTIFICATION_ID").ToString()
            '認定情報（Ｔ＿ＪＫＳＤＡＩＴＹＯ＿ＢＡＳＥ）
            Dim drJKSDaityoBase_Uc As DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            Dim drJKSDaityoBase_Cp As DataRow() = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' As in CalcData, both base rows must exist, and only the g_dstData row is written.
            Dim strRowID As String = drJKSDaityoBase_Uc(0)("ROW_ID").ToString()

            '計算用にコピーしたデータセット作成
            Dim matchRows As DataRow()
            Dim dtsGroupInfo As DataSet
            ' Copy duplicates the whole g_dstData set, schema and rows. Its T_GROUP_INFO is then
            ' emptied and refilled with only this certification's rows, so funcCalcGroup sees just
            ' those rows while g_dstData stays untouched until the rebuild below.
            dtsGroupInfo = g_dstData.Copy()
            dtsGroupInfo.Tables("T_GROUP_INFO").Clear()

            matchRows = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To matchRows.Length - 1 Step 1
                dtsGroupInfo.Tables("T_GROUP_INFO").ImportRow(matchRows(i))
            Next

            Dim intCreditRegisterUnits As Integer
            Dim strApply_Kubun As String = drShinseiInfo("APPLY_KUBUN")
            Dim int_intZankikan As Integer
            Dim dateWKSTartDt As Date               '支給開始日（仮）
            Dim dateShinseiStartDt As Date          '申請事由の開始時点(この日から再延長ができるように画面で制御する）
            Dim dateHenkouEndDt As Date             '変更後支給終了日
            Dim dateTeishiEndDT_Cp As Date          '一時支給停止解除日（コピーデータ）
            Dim dateNendEndDt As Date               '前年度最終日
            Dim intFees_Cp As Decimal               '授業料（コピーデータ）
            Dim intReduce_Cp As Decimal             '減免額（コピーデータ）
            Dim intFees_Uc As Decimal               '授業料（元データ）
            Dim intReduce_Uc As Decimal             '減免額（元データ）
            Dim intGendogaku As Decimal             '限度額 2014_12_24
            Dim hsJukyuState As Hashtable
            Dim hsKasan As Hashtable
            Dim hsTeishi As Hashtable
            Dim hsTargetYear_1 As Hashtable
            Dim hsTargetYear_2 As Hashtable
            Dim dataTableGroupInfo As DataTable
            Dim dataTableUnit As DataTable
            Dim dataTableJugyoryo As DataTable
            Dim intFlg As Boolean

            ' 現認定情報より
            dateWKSTartDt = drJKSDaityoBase_Uc(0)("START_DT")
            ' START_DT and ZANKIKAN come from the current row. Together with the copy's DATE2 they
            ' give dateHenkouEndDt, as in CalcData.
            int_intZankikan = drJKSDaityoBase_Uc(0)("ZANKIKAN")

            'Bug_559_支給再開の支給終了日_Val_2014_12_08_Start
            dateHenkouEndDt = clsCalcCommon.funcGetJukyuEndDate(drJKSDaityoBase_Cp(0)("DATE2").ToString, dateWKSTartDt, int_intZankikan)
            'Bug_559_支給再開の支給終了日_Val_2014_12_08_End

            intFlg = False

            '中止事由の時始期を前の支給終了日次の日に捕らえる

            'Bug_527_148_複数情報エラー_Val_2014_12_04 Start
            If strApply_Kubun = "05" OrElse (strApply_Kubun = "07" AndAlso Not intFlg) Then

                ' intFlg was set to False just above, so this branch is taken for kubun "05" and
                ' also for "07", and both start from START_DT. Any other kubun uses START_YM. Here
                ' dateNendEndDt is offset by clsDefine._intTeishiExtendMonth minus one month, one
                ' month less than in CalcData, before funcGetNendFinalDate.
                dateShinseiStartDt = dateWKSTartDt
            Else
                dateShinseiStartDt = drShinseiInfo("START_YM")
            End If
            'Bug_527_148_複数情報エラー_Val_2014_12_04 End

            '一時支給停止終年度
            'Bug_527_148_複数情報エラー_Val_2014_12_04 Start
            dateNendEndDt = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dateShinseiStartDt)
            'Bug_527_148_複数情報エラー_Val_2014_12_04 End

            dateNendEndDt = clsCalcCommon.funcGetNendFinalDate(dateNendEndDt)

            '計算に使用する各項目を定義（仮）
            intFees_Cp = drJKSDaityoBase_Cp(0)("CREDIT_UNIT_FEES")
            ' Credit-unit fields CREDIT_UNIT_FEES and CREDIT_REDUCE_FEES replace FEES and
            ' REDUCE_AMOUNT as the calculation inputs, with _Cp from the copy and _Uc from the
            ' current row.
            intReduce_Cp = drJKSDaityoBase_Cp(0)("CREDIT_REDUCE_FEES")
            intFees_Uc = drJKSDaityoBase_Uc(0)("CREDIT_UNIT_FEES")
            intReduce_Uc = drJKSDaityoBase_Uc(0)("CREDIT_REDUCE_FEES")

            '支給限度額を定義 2014_06_27
            intGendogaku = CDec(g_strGendogaku)

            '各月適用支給月または全額支払済年月を求める
            hsJukyuState = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationId)
            '委託料Ｈａｓｈを取得
            hsKasan = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationId)
            '各月停止年月のHashtableを求める
            hsTeishi = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationId)

            '一時支給停止解除日
            'Bug_1077_1079_evaluate関数エラー_Val_2015_01_15_Start
            dateTeishiEndDT_Cp = clsCalcCommon.funcGetJukyuEndDateForHenkou(dateWKSTartDt, dateHenkouEndDt, dateShinseiStartDt, int_intZankikan, strApply_Kubun, hsTeishi)
            'Bug_1077_1079_evaluate関数エラー_Val_2015_01_15_End

            If strApply_Kubun = "03" OrElse strApply_Kubun = "05" Then
                ' DATE2 is updated only for kubun "03" and "05", exactly as in CalcData.
                drJKSDaityoBase_Uc(0)("DATE2") = dateTeishiEndDT_Cp
            End If

            ' hsTeishi is adjusted per kubun before hsJukyuState, because the state adjustment
            ' below receives hsTeishi.
            If strApply_Kubun = "02" Then
                '一時支給停止年度HashTableの再設定
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dateWKSTartDt, dateNendEndDt, dateShinseiStartDt, strApply_Kubun, hsTeishi)
            ElseIf strApply_Kubun = "03" Then
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, strApply_Kubun, hsTeishi)
            End If

            ' The end-date choice per kubun is the same as in CalcData: "02" uses the fiscal-year
            ' end, "06" the changed end date, and all others the derived end date.
            If strApply_Kubun = "02" Then
                '各月適用支給月または全額支払済年月の再設定 / 委託料の再設定
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateNendEndDt, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            ElseIf strApply_Kubun = "06" Then
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateHenkouEndDt, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            Else
                '各月適用支給月または全額支払済年月の再設定 / 委託料の再設定
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, strApply_Kubun, hsJukyuState, hsKasan, hsTeishi)
            End If

            'Bug_526_補助額一覧追加_Val_2014_12_04 Start
            hsTargetYear_1 = New Hashtable()
            ' Both year tables start empty and are passed first to the fee calculation and then to
            ' funcCalcJKSDaityoUnitsForHenkou.
            hsTargetYear_2 = New Hashtable()
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationId, dateWKSTartDt, dateTeishiEndDT_Cp, dateShinseiStartDt, intFees_Cp, intReduce_Cp, intFees_Uc, intReduce_Uc, intFlg, hsTargetYear_1, hsTargetYear_2)
            'Bug_526_補助額一覧追加_Val_2014_12_04 End

            'グループ情報を計算 2014/10/27
            dataTableGroupInfo = clsCalcCommon.funcCalcGroup(intFees_Uc, intReduce_Uc, CType(g_drGendoMaster(0)("UNIT_GENDO").ToString(), Decimal), CType(drJKSDaityoBase_Uc(0)("ALL_UNITS"), Integer), CType(g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString(), Integer), dtsGroupInfo.Tables("T_GROUP_INFO"))

            '各月適用支給月または全額支払済年月の再設定 / ＲＤテーブルを作成し計算する
            dataTableUnit = clsCalcCommon.funcCalcJKSDaityoUnitsForHenkou(g_dstData.Tables("T_JKSDAITYO_UNITS"), dataTableGroupInfo, hsJukyuState, hsTeishi, hsKasan, dateWKSTartDt, dateTeishiEndDT_Cp, CType(g_drGendoMaster(0)("UNIT_GENDO").ToString(), Decimal), CType(drJKSDaityoBase_Uc(0)("ALL_UNITS"), Integer), CType(g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString(), Integer), hsTargetYear_1, hsTargetYear_2)

            ' The calculations run in a fixed order: funcCalcGroup builds dataTableGroupInfo,
            ' funcCalcJKSDaityoUnitsForHenkou uses it to build dataTableUnit, and this call builds
            ' the detail rows from dataTableUnit. The first two read UNIT_GENDO and
            ' YEAR_GENDO_UNITS from g_drGendoMaster(0), so that array must hold at least one row.
            dataTableJugyoryo = clsCalcCommon.funcCalcJKSDaityoDetail_TaniForHenkou(g_dstData.Tables("T_JKSDAITYO_DETAIL"), dataTableUnit, hsJukyuState, hsTeishi, hsKasan, dateWKSTartDt, dateTeishiEndDT_Cp, strCertificationId)

            '授業料計算イベントの代用
            Dim decFees As Decimal
            Dim decReduce As Decimal
            ' Selectors 1 and 2 return the fee and reduction in effect at dateShinseiStartDt. They
            ' are written to FEES and REDUCE_AMOUNT just below.
            decFees = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 1)
            decReduce = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 2)

            drJKSDaityoBase_Uc(0)("FEES") = decFees
            drJKSDaityoBase_Uc(0)("REDUCE_AMOUNT") = decReduce
            '個別単価＝個別減免単価の時 2014_12_24
            If intFees_Uc >= intReduce_Uc Then
                '各月の状況を求める
                Dim dcPlanBaseAmount_1 As Decimal
                Dim dcPlanAddAmount_1 As Decimal
                Dim dcPayAmount_1 As Decimal

                ' This branch is chosen by the current CREDIT_UNIT_FEES against
                ' CREDIT_REDUCE_FEES, which were read before FEES was overwritten. For example,
                ' 9000 against 9000 computes the three plan amounts with selectors 3 to 5, while
                ' 8000 against 9000 sets all three to 0.
                dcPlanBaseAmount_1 = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 3)
                drJKSDaityoBase_Uc(0)("PLAN_BASE_AMOUNT") = dcPlanBaseAmount_1

                dcPlanAddAmount_1 = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 4)
                drJKSDaityoBase_Uc(0)("PLAN_ADD_AMOUNT") = dcPlanAddAmount_1

                dcPayAmount_1 = clsCalcCommon.funcGetSikyuGetsugaku(dateShinseiStartDt, dataTableJugyoryo, 5)
                drJKSDaityoBase_Uc(0)("PLAN_PAY_AMOUNT") = dcPayAmount_1
            Else
                ' When the unit fee is below the reduction, all three plan amounts are zeroed
                ' instead of calculated.
                drJKSDaityoBase_Uc(0)("PLAN_BASE_AMOUNT") = 0
                drJKSDaityoBase_Uc(0)("PLAN_ADD_AMOUNT") = 0
                drJKSDaityoBase_Uc(0)("PLAN_PAY_AMOUNT") = 0
            End If


            '前ＴBLを削除
            Dim rows() As DataRow
            Dim drNewState As DataRow
            ' Old rows for this certification are marked deleted in four tables, including
            ' T_JKSDAITYO_UNITS, which CalcData does not touch.
            rows = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewState = rows(i)
                drNewState.Delete()
            Next

            Dim drNewDetail As DataRow
            rows = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewDetail = rows(i)
                drNewDetail.Delete()
            Next

            Dim drNewUnit As DataRow
            rows = g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewUnit = rows(i)
                drNewUnit.Delete()
            Next

            Dim drNewTeishi As DataRow
            rows = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For i As Integer = 0 To rows.Length - 1 Step 1
                drNewTeishi = rows(i)
                drNewTeishi.Delete()
            Next

            '状況マスタ作成
            Dim drInsJKSDaityoState As DataRow
            ' State rows are rebuilt from hsJukyuState exactly as in CalcData.
            For Each i As Integer In hsJukyuState.Keys
                drInsJKSDaityoState = g_dstData.Tables("T_JKSDAITYO_STATE").NewRow()
                drInsJKSDaityoState("TARGET_YEAR") = i
                For intCount As Integer = 1 To 12
                    drInsJKSDaityoState("JUKYU_STATE_" & intCount.ToString) = hsJukyuState.Item(i)(intCount)
                Next
                drInsJKSDaityoState("ROW_ID") = strRowID
                drInsJKSDaityoState("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drInsJKSDaityoState)
            Next

            '進捗状況マスタ作成
            For i As Integer = 0 To dataTableJugyoryo.Rows.Count - 1 Step 1
                ' Keys are set before ImportRow so that the imported copy carries them.
                dataTableJugyoryo.Rows(i)("CERTIFICATION_ID") = strCertificationId
                dataTableJugyoryo.Rows(i)("ROW_ID") = strRowID
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dataTableJugyoryo.Rows(i))
            Next

            Dim drGroupInfo As DataRow()

            'グループ情報作成
            drGroupInfo = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            ' Group rows are replaced only when this certification already had group rows in
            ' g_dstData. If it had none, the calculated dataTableGroupInfo is not imported, and
            ' the totals below see no rows.
            If drGroupInfo.Length <> 0 Then
                rows = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                For i As Integer = 0 To rows.Length - 1 Step 1
                    rows(i).Delete()
                Next
                For j As Integer = 0 To dataTableGroupInfo.Rows.Count - 1 Step 1
                    g_dstData.Tables("T_GROUP_INFO").ImportRow(dataTableGroupInfo.Rows(j))
                Next
            End If

            'RDテーブル作成
            For j As Integer = 0 To dataTableUnit.Rows.Count - 1 Step 1
                ' The unit rows have no key of their own until they get this certification's ID
                ' and ROW_ID here, just before import.
                dataTableUnit.Rows(j)("CERTIFICATION_ID") = strCertificationId
                dataTableUnit.Rows(j)("ROW_ID") = strRowID
                g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(dataTableUnit.Rows(j))
            Next

            Dim dataRowGroupInfo As DataRow()
            Dim intKikan As Integer
            Dim intRuiseki As Integer
            ' All three counters start at zero, so a certification without group rows keeps zero
            ' totals.
            intRuiseki = 0
            intCreditRegisterUnits = 0
            intKikan = 0

            ' Select skips rows marked deleted, so this reads only the group rows just imported.
            dataRowGroupInfo = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")

            For i As Integer = 0 To dataRowGroupInfo.Count - 1
                ' RUISEKI_UNITS is the sum of CREDIT_REGISTER_UNITS, while CREDIT_REGISTER_UNITS
                ' on the base row is the sum of UNITS. For example, two groups with
                ' CREDIT_REGISTER_UNITS 10 and 6 and UNITS 4 and 2 give RUISEKI_UNITS 16 and
                ' CREDIT_REGISTER_UNITS 6.
                intRuiseki += dataRowGroupInfo(i)("CREDIT_REGISTER_UNITS")
                intCreditRegisterUnits += dataRowGroupInfo(i)("UNITS")
            Next

            '累積期間数を求める
            intKikan = clsCommon.funcCalcRisyuuKikan(dataTableJugyoryo)

            ' intKikan was derived from the new detail rows by clsCommon.funcCalcRisyuuKikan. It
            ' is stored only when group rows exist.
            drJKSDaityoBase_Uc(0)("RUISEKI_UNITS") = intRuiseki
            '2016_02_16_Start
            If dataRowGroupInfo.Count = 0 Then
                ' With no group rows, both register fields are set to an empty string rather than
                ' to zero.
                drJKSDaityoBase_Uc(0)("CREDIT_REGISTER_UNITS") = ""
                drJKSDaityoBase_Uc(0)("CREDIT_REGISTER_KIKAN") = ""
            Else
                drJKSDaityoBase_Uc(0)("CREDIT_REGISTER_UNITS") = intCreditRegisterUnits
                drJKSDaityoBase_Uc(0)("CREDIT_REGISTER_KIKAN") = intKikan
            End If

            '---2016_02_16_End

            '一時支給停止テーブル作成
            Dim drInsJKSDaityoTeishi As DataRow
            ' hsTeishi is written to TEISHI_FLG_1 to TEISHI_FLG_12 per year, as in CalcData.
            For Each i As Integer In hsTeishi.Keys
                drInsJKSDaityoTeishi = g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow()
                drInsJKSDaityoTeishi("TARGET_YEAR") = i
                For intCount As Integer = 1 To 12
                    drInsJKSDaityoTeishi("TEISHI_FLG_" & intCount.ToString) = hsTeishi.Item(i)(intCount)
                Next
                drInsJKSDaityoTeishi("ROW_ID") = strRowID
                drInsJKSDaityoTeishi("CERTIFICATION_ID") = strCertificationId
                g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drInsJKSDaityoTeishi)
            Next

            ' This commits every pending change in g_dstData, including the overwritten base row
            ' fields and the rebuilt group and unit rows.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally

            ' This end trace is written on both success and failure.
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]CalcDataUnit：終了", Nothing)

        End Try

    End Sub

End Class
