' Recalculates the payment schedule of one certification after a change application and rewrites
' that person's ledger rows in the form's g_dstData. CalcData works from the fee and reduction
' amounts, while CalcDataUnit works from per-credit-unit fees and also rebuilds group and unit
' rows. Both take an index into T_SHINSEIINFO and read the matching T_JKSDAITYO_BASE row from
' g_dstData, with the values before the application from g_dstCopy. They build per-year month
' tables through clsCalcCommon, adjust them by application kind, and derive detail rows and plan
' amounts. They then delete and re-add the person's STATE, DETAIL and TEISHI rows (CalcDataUnit
' also UNITS and group rows) and end with AcceptChanges on the whole DataSet.
Option Explicit On

Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

#Region "列挙体"
    ''' <summary>
    ''' Display modes of the form, given explicit integer values 0 to 3.
    ''' </summary>
    Private Enum enDispMode As Integer
        ''' <summary>デフォルト</summary>
        eDefault = 0
        ''' <summary>CSV取込</summary>
        eCsvIn = 1
        ''' <summary>確定</summary>
        eDecide = 2
        ''' <summary>参照</summary>
        eDisp = 3
    End Enum

#End Region

#Region "変数定義"
    '----- データホルダー -----

    '----- データバックアップ -----

    '----- 限度額マスタ行 -----

    '----- 年度学校データベースファイル -----

#End Region

#Region "メソッド"
    ''' <summary>
    ''' 資格毎の計算
    ''' </summary>
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)

        ' Fee-based recalculation for the application row at p_intShinseiRowIndex. The end trace
        ' is written in Finally, so it appears whether the calculation finishes or throws. Any
        ' exception goes on to the caller, and because AcceptChanges is only reached at the very
        ' end, rows already deleted or added before the failure stay pending in g_dstData.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]CalcData：開始", Nothing)

            '---------------------------------------------------------------------
            ' 計算処理で必要な情報の取得
            '---------------------------------------------------------------------
            Dim drShinseiInfo As DataRow = Me.g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationId As String
            Dim aryDrJkdb() As DataRow
            Dim aryDrJkcj() As DataRow
            '----- 行ID -----
            Dim strJkdbRowId As String

            '----- 申請情報 -----
            strCertificationId = drShinseiInfo("CERTIFICATION_ID").ToString
            ' Base rows of the working DataSet for this certification; the first one is read here
            ' and later updated (DATE2 and the plan amounts).
            aryDrJkdb = Me.g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' The same certification in g_dstCopy, read for the values before this application:
            ' the existing end date and the earlier fee and reduction amounts.
            aryDrJkcj = Me.g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' Only the first match is used, and both selections must return at least one row; an
            ' empty result throws and leaves through the Catch. This ROW_ID links every row
            ' written later back to this base row.
            strJkdbRowId = aryDrJkdb(0)!ROW_ID.ToString

            '----------------------------------------------------------------------
            ' 計算準備
            '----------------------------------------------------------------------
            '----- 申請区分 -----
            Dim strApplyKbn As String = CStr(drShinseiInfo("APPLY_KUBUN"))
            '----- 受給開始日 -----
            Dim dtmJukyuStartDate As Date = CDate(aryDrJkdb(0)!START_DT)
            '----- 残機間 -----
            Dim intZankikan As Integer = CInt(aryDrJkdb(0)!ZANKIKAN)
            '----- 既存の終期を残機間から再計算する -----
            Dim dtmExistingJukyuEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(aryDrJkcj(0)!DATE2.ToString, dtmJukyuStartDate, intZankikan)
            '----- 暫定フラグ -----
            Dim flgTemp As Boolean
            ' Application kind codes choose the branches below: "07" sets the provisional flag,
            ' "05" takes the benefit start as base month, and "02", "03", "05" and "06" change how
            ' end dates and tables are adjusted. The existing end date above is rebuilt from the
            ' snapshot's DATE2 and the remaining period, before any change made here.
            flgTemp = False
            If strApplyKbn = "07" Then
                flgTemp = True
            End If
            '----- 新規申請ならば受給開始年月 -----
            Dim dtmDateCenshi As Date
            ' Base month of the recalculation: the benefit start date for "05", otherwise START_YM
            ' of the application, which must convert to a Date.
            If strApplyKbn = "05" Then
                dtmDateCenshi = dtmJukyuStartDate
            Else
                dtmDateCenshi = CDate(drShinseiInfo("START_YM"))
            End If
            Dim dtmJukyuEndDate As Date
            ' End date used only for kind "02": the base month plus
            ' clsDefine._intTeishiExtendMonth months, then passed through funcGetNendFinalDate.
            ' CalcDataUnit adds one month less at this step.
            dtmJukyuEndDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth, dtmDateCenshi)
            dtmJukyuEndDate = clsCalcCommon.funcGetNendFinalDate(dtmJukyuEndDate)

            '----------------------------------------------------------------------
            ' 授業料・減免額
            '----------------------------------------------------------------------
            '***申請前情報
            Dim decFeesBef As Decimal = CDec(aryDrJkcj(0)!FEES)                               '授業料
            ' The Bef pair comes from g_dstCopy and the other pair from g_dstData, so
            ' funcCreateShinseiInfo_JugyoryoAndGenmengaku receives the amounts both before and
            ' after the application.
            Dim decReduceAmountBef As Decimal = CDec(aryDrJkcj(0)!REDUCE_AMOUNT)              '減免額
            Dim decFees As Decimal = CDec(aryDrJkdb(0)!FEES)                                  '授業料
            Dim decReduceAmount As Decimal = CDec(aryDrJkdb(0)!REDUCE_AMOUNT)                 '減免額

            '----------------------------------------------------------------------
            ' 限度額の計算
            '----------------------------------------------------------------------
            Dim decGendogaku As Decimal = CDec(g_strGendogaku)

            '----------------------------------------------------------------------
            ' 職員台帳データの準備(時点処理ON)
            '----------------------------------------------------------------------
            '----- 就学状況を準備 -----
            Dim hstJHsd As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(Me.g_strSchoolFile, strCertificationId)
            '----- 加算を準備 -----
            Dim hstJKsn As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(Me.g_strSchoolFile, strCertificationId)
            '----- 停止予定情報(時点反映なし) -----
            Dim hstTeisiyotei As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(Me.g_strSchoolFile, strCertificationId)

            '----------------------------------------------------------------------
            '給付期間延長
            '----------------------------------------------------------------------
            Dim dtmExtendedJukyuEndDate As Date
            '時点終期
            dtmExtendedJukyuEndDate = clsCalcCommon.funcGetJukyuEndDateForHenkou _
                                      (dtmJukyuStartDate, dtmExistingJukyuEndDate, dtmDateCenshi, CStr(intZankikan), strApplyKbn, hstTeisiyotei)
            '----- 時点終期あり時 -----
            If strApplyKbn = "03" OrElse strApplyKbn = "05" Then
                ' The extended end date is derived from start, existing end, base month, remaining
                ' period, kind and the stop table. Only "03" and "05" write it back into DATE2 of
                ' the working base row; other kinds leave DATE2 as it was.
                aryDrJkdb(0)!DATE2 = dtmExtendedJukyuEndDate
            End If

            ' The stop table is adjusted before the state table because
            ' funcModJKSDaityoStateForHenkou also receives hstTeisiyotei. The results of both
            ' calls are discarded, so their effect here comes only through the tables passed in,
            ' which are written back as TEISHI and STATE rows below. Kinds other than "02" and
            ' "03" leave the stop table as loaded.
            If strApplyKbn = "02" Then '時点取消
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmJukyuStartDate, dtmJukyuEndDate, dtmDateCenshi, strApplyKbn, hstTeisiyotei)
            ElseIf strApplyKbn = "03" Then '時点修正
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmJukyuStartDate, dtmExtendedJukyuEndDate, dtmDateCenshi, strApplyKbn, hstTeisiyotei)
            End If
            ' End date passed by kind: "02" uses the base-month-derived date, "06" the existing
            ' end date from the snapshot, and every other kind the extended end date.
            If strApplyKbn = "02" Then '時点取消
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)
            ElseIf strApplyKbn = "06" Then '時点廃止
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmExistingJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmExtendedJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)

            End If

            ' Both collect tables are created fresh for each call, filled by the next call, and
            ' then read by the detail calculation.
            Dim hstCollectShinseiInfo As Hashtable = New Hashtable
            Dim hstCollectWariate As Hashtable = New Hashtable
            ' The detail rows that follow are built from the snapshot's T_JKSDAITYO_DETAIL, from
            ' the base month to the extended end date, using the limit amount from g_strGendogaku
            ' (CDec throws if it is not numeric) and all prepared tables.
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(Me.g_strSchoolFile, strCertificationId, dtmJukyuStartDate, dtmExtendedJukyuEndDate, dtmDateCenshi, decFeesBef, decReduceAmountBef, decFees, decReduceAmount, flgTemp, hstCollectShinseiInfo, hstCollectWariate)

            '----- 遡及月を含めた実データを作成 -----
            Dim dtCount As DataTable = clsCalcCommon.funcCalcJKSDaityoDetailForHenkou(Me.g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), dtmDateCenshi, dtmExtendedJukyuEndDate, hstCollectShinseiInfo, hstCollectWariate, decGendogaku, hstJHsd, hstTeisiyotei, hstJKsn, strCertificationId)

            '----- 請求月額計を求める（計画） -----
            Dim decPlanBaseAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                              dtCount, 3)
            ' funcGetSikyuGetsugaku is given the base month, dtCount and a selector; selectors 3,
            ' 4 and 5 feed the plan base, addition and payment amounts stored on the working base
            ' row.
            aryDrJkdb(0)!PLAN_BASE_AMOUNT = decPlanBaseAmount
            Dim decPlanAddAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                              dtCount, 4)
            aryDrJkdb(0)!PLAN_ADD_AMOUNT = decPlanAddAmount
            Dim decPlanPayAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                              dtCount, 5)
            aryDrJkdb(0)!PLAN_PAY_AMOUNT = decPlanPayAmount


            '職員台帳TBLから対象者の状態を削除(時点処理ON)
            For Each drJkHsd As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                ' Select returns an array, so deleting inside the loop does not disturb the
                ' iteration. Delete drops rows still in Added state at once and marks the others
                ' Deleted; the person's old rows are cleared before the new ones are added so none
                ' are duplicated.
                drJkHsd.Delete()
            Next

            '職員台帳TBLから対象者の実データを削除
            For Each drJkzDetail As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                drJkzDetail.Delete()
            Next

            '職員台帳TBLから対象者の停止情報を削除(時点処理ON)
            For Each drJkTeishi As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                drJkTeishi.Delete()
            Next

            '----- 職員台帳用 就学状況情報を登録(時点処理ON)-----
            For intStateCount As Integer = 0 To CInt(hstJHsd.Keys.Count - 1) Step 1
                ' hstJHsd is keyed by year, and each value holds month values indexed 1 to 12; one
                ' STATE row per year is added with them in JUKYU_STATE_1 to JUKYU_STATE_12. Row
                ' order follows the Hashtable's key order, which is not sorted.
                Dim intShoriYear As Integer = CInt(hstJHsd.Keys(intStateCount))
                Dim drJkzJhsd As DataRow = Me.g_dstData.Tables("T_JKSDAITYO_STATE").NewRow
                drJkzJhsd("TARGET_YEAR") = intShoriYear
                For intCnt As Integer = 1 To 12 Step 1
                    drJkzJhsd("JUKYU_STATE_" & intCnt.ToString) = hstJHsd(intShoriYear)(intCnt)
                Next
                ' ROW_ID and CERTIFICATION_ID tie the new row to the base row and person, so the
                ' deletes above find it on the next recalculation.
                drJkzJhsd("ROW_ID") = strJkdbRowId
                drJkzJhsd("CERTIFICATION_ID") = strCertificationId
                Me.g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drJkzJhsd)
            Next intStateCount

            '----- 職員台帳用 計算した実データを登録 -----
            For intRecNo As Integer = 0 To CInt(dtCount.Rows.Count - 1) Step 1
                ' The identifiers are stamped on dtCount's rows before ImportRow, which copies
                ' their values and row state into the DETAIL table of g_dstData.
                dtCount.Rows(intRecNo)("ROW_ID") = strJkdbRowId
                dtCount.Rows(intRecNo)("CERTIFICATION_ID") = strCertificationId
                Me.g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtCount.Rows(intRecNo))
            Next intRecNo

            '----- 職員台帳停止情報を登録(時点処理ON)-----
            For intTeishiCount As Integer = 0 To CInt(hstTeisiyotei.Keys.Count - 1) Step 1
                ' Same pattern for the stop table: one TEISHI row per year key, with months 1 to
                ' 12 in TEISHI_FLG_1 to TEISHI_FLG_12. After this loop, AcceptChanges runs on the
                ' whole DataSet, so deleted rows are dropped, added rows become Unchanged, and any
                ' other pending edits in g_dstData are accepted as well.
                Dim intTeishiYear As Integer = CInt(hstTeisiyotei.Keys(intTeishiCount))
                Dim drJkZTeishi As DataRow = Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow
                drJkZTeishi("TARGET_YEAR") = intTeishiYear
                For intCnt As Integer = 1 To 12 Step 1
                    drJkZTeishi("TEISHI_FLG_" & intCnt.ToString) = hstTeisiyotei(intTeishiYear)(intCnt)
                Next
                drJkZTeishi("ROW_ID") = strJkdbRowId
                drJkZTeishi("CERTIFICATION_ID") = strCertificationId
                Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drJkZTeishi)
            Next
            '----- 変更を確定 -----
            Me.g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]CalcData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 資格毎の計算
    ''' </summary>
    Private Sub CalcDataUnit(ByVal p_intShinseiRowIndex As Integer)

        ' Credit-unit-based recalculation for the application row at p_intShinseiRowIndex. It
        ' follows CalcData's steps but uses per-unit fees, computes group and unit tables first,
        ' and derives FEES and REDUCE_AMOUNT from the result. It also replaces the person's UNITS
        ' and group rows and the unit totals on the base row.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]CalcDataUnit：開始", Nothing)

            '---------------------------------------------------------------------
            ' 計算処理で必要な情報の取得
            '---------------------------------------------------------------------
            Dim drShinseiInfo As DataRow = Me.g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationId As String
            Dim aryDrJkdb() As DataRow
            Dim aryDrJkcj() As DataRow
            '----- 行ID -----
            Dim strJkdbRowId As String

            '----- 申請情報 -----
            strCertificationId = drShinseiInfo("CERTIFICATION_ID").ToString
            aryDrJkdb = Me.g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            aryDrJkcj = Me.g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
            ' As in CalcData, both selections need at least one row, and only the first is used.
            strJkdbRowId = aryDrJkdb(0)!ROW_ID.ToString
            '計算直前でT_GROUP_INFOをコピー
            Dim dstDataCopy As DataSet = Me.g_dstData.Copy
            ' The copy leaves g_dstData untouched while its T_GROUP_INFO is emptied and refilled
            ' with only this certification's rows, so funcCalcGroup sees no other person's groups.
            ' Only this table of the copy is used later.
            dstDataCopy.Tables("T_GROUP_INFO").Clear()
            '算出対象資格のみの情報にする
            Dim drNowGroupInfos() As DataRow = Me.g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
            For intCount As Integer = 0 To CInt(drNowGroupInfos.Length - 1) Step 1
                dstDataCopy.Tables("T_GROUP_INFO").ImportRow(drNowGroupInfos(intCount))
            Next

            '----------------------------------------------------------------------
            ' 計算準備
            '----------------------------------------------------------------------
            '----- 申請区分 -----
            Dim strApplyKbn As String = CStr(drShinseiInfo("APPLY_KUBUN"))
            '----- 受給開始日 -----
            Dim dtmJukyuStartDate As Date = CDate(aryDrJkdb(0)!START_DT)
            '----- 残機間 -----
            Dim intZankikan As Integer = CInt(aryDrJkdb(0)!ZANKIKAN)
            '----- 既存の終期を残機間から再計算する -----
            Dim dtmExistingJukyuEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(aryDrJkcj(0)!DATE2.ToString, dtmJukyuStartDate, intZankikan)
            '----- 暫定フラグ -----
            Dim flgTemp As Boolean
            ' flgTemp stays False in this method. In the condition below AndAlso binds before
            ' OrElse and Not flgTemp is true, so both "05" and "07" take the benefit start as base
            ' month: kind "07" gives dtmDateCenshi = START_DT here, where CalcData would use
            ' START_YM.
            flgTemp = False
            '----- 新規申請ならば受給開始年月 -----
            Dim dtmDateCenshi As Date
            If strApplyKbn = "05" OrElse strApplyKbn = "07" AndAlso Not flgTemp Then
                dtmDateCenshi = dtmJukyuStartDate
            Else
                dtmDateCenshi = CDate(drShinseiInfo("START_YM"))
            End If
            Dim dtmJukyuEndDate As Date
            ' One month less than CalcData adds before funcGetNendFinalDate; the result is still
            ' used only for kind "02".
            dtmJukyuEndDate = DateAdd(DateInterval.Month, clsDefine._intTeishiExtendMonth - 1, dtmDateCenshi)
            dtmJukyuEndDate = clsCalcCommon.funcGetNendFinalDate(dtmJukyuEndDate)

            '----------------------------------------------------------------------
            ' 単位授業料・単位減免額
            '----------------------------------------------------------------------
            '***申請前情報
            Dim decCreditUnitFeesBef As Decimal = CDec(aryDrJkcj(0)!CREDIT_UNIT_FEES)
            ' The per-credit-unit fee and reduction, before (g_dstCopy) and after (g_dstData),
            ' take the places the fee and reduction amounts have in CalcData.
            Dim decCreditReduceFeesBef As Decimal = CDec(aryDrJkcj(0)!CREDIT_REDUCE_FEES)
            Dim decCreditUnitFees As Decimal = CDec(aryDrJkdb(0)!CREDIT_UNIT_FEES)
            Dim decCreditReduceFees As Decimal = CDec(aryDrJkdb(0)!CREDIT_REDUCE_FEES)

            '----------------------------------------------------------------------
            ' 限度額の計算
            '----------------------------------------------------------------------
            Dim decGendogaku As Decimal = CDec(g_strGendogaku)

            '----------------------------------------------------------------------
            ' 職員台帳データの準備(時点処理ON)
            '----------------------------------------------------------------------
            '----- 就学状況を準備 -----
            Dim hstJHsd As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(Me.g_strSchoolFile, strCertificationId)
            '----- 加算を準備 -----
            Dim hstJKsn As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(Me.g_strSchoolFile, strCertificationId)
            '----- 停止予定情報(時点反映なし) -----
            Dim hstTeisiyotei As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(Me.g_strSchoolFile, strCertificationId)

            '----------------------------------------------------------------------
            '給付期間延長
            '----------------------------------------------------------------------
            Dim dtmExtendedJukyuEndDate As Date
            '時点終期
            dtmExtendedJukyuEndDate = clsCalcCommon.funcGetJukyuEndDateForHenkou _
                                      (dtmJukyuStartDate, dtmExistingJukyuEndDate, dtmDateCenshi, CStr(intZankikan), strApplyKbn, hstTeisiyotei)
            '----- 時点終期あり時 -----
            If strApplyKbn = "03" OrElse strApplyKbn = "05" Then
                ' End-date, stop-table and state-table handling by kind is the same as in
                ' CalcData.
                aryDrJkdb(0)!DATE2 = dtmExtendedJukyuEndDate
            End If

            If strApplyKbn = "02" Then '時点取消
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmJukyuStartDate, dtmJukyuEndDate, dtmDateCenshi, strApplyKbn, hstTeisiyotei)
            ElseIf strApplyKbn = "03" Then '時点修正
                clsCalcCommon.funcModJKSDaityoTeishiForHenkou(dtmJukyuStartDate, dtmExtendedJukyuEndDate, dtmDateCenshi, strApplyKbn, hstTeisiyotei)
            End If
            If strApplyKbn = "02" Then '時点取消
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)
            ElseIf strApplyKbn = "06" Then '時点廃止
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmExistingJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)
            Else
                clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmJukyuStartDate, _
                                                            dtmExtendedJukyuEndDate, dtmDateCenshi, _
                                                            strApplyKbn, hstJHsd, hstJKsn, hstTeisiyotei)

            End If

            Dim hstCollectShinseiInfo As Hashtable = New Hashtable
            Dim hstCollectWariate As Hashtable = New Hashtable
            ' Next, funcCalcGroup builds group rows from the current unit fee and reduction,
            ' ALL_UNITS, the filtered group table, and UNIT_GENDO and YEAR_GENDO_UNITS of the
            ' first g_drGendoMaster row, which must exist and convert. The unit calculation reads
            ' the working T_JKSDAITYO_UNITS. The detail rows come from the working
            ' T_JKSDAITYO_DETAIL from the benefit start date, not from the snapshot and base month
            ' as in CalcData.
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(Me.g_strSchoolFile, strCertificationId, dtmJukyuStartDate, dtmExtendedJukyuEndDate, dtmDateCenshi, decCreditUnitFeesBef, decCreditReduceFeesBef, decCreditUnitFees, decCreditReduceFees, flgTemp, hstCollectShinseiInfo, hstCollectWariate)

            '----- グループ情報を計算 -----
            Dim dtGroup As DataTable = clsCalcCommon.funcCalcGroup(decCreditUnitFees, decCreditReduceFees, _
                                                                  CDec(Me.g_drGendoMaster(0)("UNIT_GENDO").ToString), _
                                                                  CInt(aryDrJkdb(0)!ALL_UNITS), _
                                                                  CInt(Me.g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), _
                                                                  dstDataCopy.Tables("T_GROUP_INFO"))
            '----- 単位情報を計算 -----
            Dim dtUnits As DataTable = clsCalcCommon.funcCalcJKSDaityoUnitsForHenkou(Me.g_dstData.Tables("T_JKSDAITYO_UNITS"), dtGroup, hstJHsd, hstTeisiyotei, hstJKsn, _
                                                                                    dtmJukyuStartDate, dtmExtendedJukyuEndDate, _
                                                                                    CDec(Me.g_drGendoMaster(0)("UNIT_GENDO").ToString), _
                                                                                    CInt(aryDrJkdb(0)!ALL_UNITS), _
                                                                                    CInt(Me.g_drGendoMaster(0)("YEAR_GENDO_UNITS").ToString), _
                                                                                    hstCollectShinseiInfo, hstCollectWariate)
            '----- 実データを作成 -----
            Dim dtCount As DataTable = clsCalcCommon.funcCalcJKSDaityoDetail_TaniForHenkou(Me.g_dstData.Tables("T_JKSDAITYO_DETAIL"), dtUnits, hstJHsd, hstTeisiyotei, hstJKsn, dtmJukyuStartDate, dtmExtendedJukyuEndDate, strCertificationId)

            '----- 授業料・減免額 -----
            Dim decFees As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, dtCount, 1)
            ' Selectors 1 and 2 give the fee and reduction amounts, which overwrite FEES and
            ' REDUCE_AMOUNT on the working base row.
            Dim decReduceAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, dtCount, 2)
            aryDrJkdb(0)!FEES = decFees
            aryDrJkdb(0)!REDUCE_AMOUNT = decReduceAmount

            '----- 請求月額計を求める（計画） -----
            If decCreditUnitFees >= decCreditReduceFees Then
                ' Plan amounts are computed only when the unit fee is at least the unit reduction;
                ' otherwise all three are set to 0. For example, unit fee 1000 with reduction 1200
                ' gives zeros, while 1200 with 1200 goes through funcGetSikyuGetsugaku.
                Dim decPlanBaseAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                                  dtCount, 3)
                aryDrJkdb(0)!PLAN_BASE_AMOUNT = decPlanBaseAmount
                Dim decPlanAddAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                                  dtCount, 4)
                aryDrJkdb(0)!PLAN_ADD_AMOUNT = decPlanAddAmount
                Dim decPlanPayAmount As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtmDateCenshi, _
                                                                                  dtCount, 5)
                aryDrJkdb(0)!PLAN_PAY_AMOUNT = decPlanPayAmount
            Else
                aryDrJkdb(0)!PLAN_BASE_AMOUNT = 0
                aryDrJkdb(0)!PLAN_ADD_AMOUNT = 0
                aryDrJkdb(0)!PLAN_PAY_AMOUNT = 0
            End If


            '職員台帳TBLから対象者の状態を削除(時点処理ON)
            For Each drJkHsd As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                drJkHsd.Delete()
            Next

            '職員台帳TBLから対象者の実データを削除
            For Each drJkzDetail As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                drJkzDetail.Delete()
            Next

            '職員台帳TBLから対象者の単位情報を削除
            For Each drJkzUnits As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                ' Unlike CalcData, the person's UNITS rows are also cleared before the new unit
                ' rows are imported.
                drJkzUnits.Delete()
            Next

            '職員台帳TBLから対象者の停止情報を削除(時点処理ON)
            For Each drJkTeishi As DataRow In Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                drJkTeishi.Delete()
            Next

            '----- 職員台帳用 就学状況情報を登録(時点処理ON)-----
            For intStateCount As Integer = 0 To CInt(hstJHsd.Keys.Count - 1) Step 1
                Dim intShoriYear As Integer = CInt(hstJHsd.Keys(intStateCount))
                Dim drJkzJhsd As DataRow = Me.g_dstData.Tables("T_JKSDAITYO_STATE").NewRow
                drJkzJhsd("TARGET_YEAR") = intShoriYear
                For intCnt As Integer = 1 To 12 Step 1
                    drJkzJhsd("JUKYU_STATE_" & intCnt.ToString) = hstJHsd(intShoriYear)(intCnt)
                Next
                drJkzJhsd("ROW_ID") = strJkdbRowId
                drJkzJhsd("CERTIFICATION_ID") = strCertificationId
                Me.g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Add(drJkzJhsd)
            Next intStateCount

            '----- 職員台帳用 計算した実データを登録 -----
            For intRecNo As Integer = 0 To CInt(dtCount.Rows.Count - 1) Step 1
                dtCount.Rows(intRecNo)("CERTIFICATION_ID") = strCertificationId
                dtCount.Rows(intRecNo)("ROW_ID") = strJkdbRowId
                Me.g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtCount.Rows(intRecNo))
            Next intRecNo

            '----- グループ情報を登録 -----
            Dim drExistGroupInfos() As DataRow = Me.g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            ' Group rows are replaced only if this certification already had some in g_dstData.
            ' When it had none, dtGroup is not imported, and the totals below come out as 0 with
            ' empty register fields.
            If drExistGroupInfos.Length <> 0 Then
                For Each drGroupInfo As DataRow In Me.g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & strCertificationId & "'")
                    drGroupInfo.Delete()
                Next
                For intGroupNo As Integer = 0 To CInt(dtGroup.Rows.Count - 1) Step 1
                    Me.g_dstData.Tables("T_GROUP_INFO").ImportRow(dtGroup.Rows(intGroupNo))
                Next intGroupNo
            End If

            '----- 職員台帳用 単位情報を登録 -----
            For intUnitNo As Integer = 0 To CInt(dtUnits.Rows.Count - 1) Step 1
                ' Identifiers are set on dtUnits before import, as with the detail rows.
                dtUnits.Rows(intUnitNo)("CERTIFICATION_ID") = strCertificationId
                dtUnits.Rows(intUnitNo)("ROW_ID") = strJkdbRowId
                Me.g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(dtUnits.Rows(intUnitNo))
            Next intUnitNo

            '----- 累積単位数・履修登録単位数・履修登録期間 -----
            Dim intRuisekiUnits As Integer
            Dim intRegisterUnits As Integer
            Dim intRegisterKikan As Integer
            intRuisekiUnits = 0
            intRegisterUnits = 0
            intRegisterKikan = 0
            ' The filter is rerun after the replacement; DataTable.Select skips rows marked
            ' Deleted, so only the current group rows are summed.
            drNowGroupInfos = Me.g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            For intGroupCount As Integer = 0 To CInt(drNowGroupInfos.Count() - 1) Step 1
                ' RUISEKI_UNITS sums CREDIT_REGISTER_UNITS, and CREDIT_REGISTER_UNITS sums UNITS
                ' over those rows: two rows with CREDIT_REGISTER_UNITS 10 and 6 and UNITS 4 and 2
                ' give 16 and 6.
                intRuisekiUnits = CInt(intRuisekiUnits + drNowGroupInfos(intGroupCount)("CREDIT_REGISTER_UNITS"))
                intRegisterUnits = CInt(intRegisterUnits + drNowGroupInfos(intGroupCount)("UNITS"))
            Next
            ' The register period is derived from the detail rows through
            ' clsCommon.funcCalcRisyuuKikan, and it is computed even when no group rows exist.
            intRegisterKikan = clsCommon.funcCalcRisyuuKikan(dtCount)
            aryDrJkdb(0)!RUISEKI_UNITS = intRuisekiUnits
            ' With no group rows, the two register fields are set to an empty string rather than
            ' 0, while RUISEKI_UNITS is still written as 0.
            If drNowGroupInfos.Count() = 0 Then
                aryDrJkdb(0)!CREDIT_REGISTER_UNITS = ""
                aryDrJkdb(0)!CREDIT_REGISTER_KIKAN = ""
            Else
                aryDrJkdb(0)!CREDIT_REGISTER_UNITS = intRegisterUnits
                aryDrJkdb(0)!CREDIT_REGISTER_KIKAN = intRegisterKikan
            End If

            '----- 職員台帳停止情報を登録(時点処理ON)-----
            For intTeishiCount As Integer = 0 To CInt(hstTeisiyotei.Keys.Count - 1) Step 1
                ' TEISHI rows are rebuilt as in CalcData, and AcceptChanges then accepts every
                ' pending change in g_dstData.
                Dim intTeishiYear As Integer = CInt(hstTeisiyotei.Keys(intTeishiCount))
                Dim drJkZTeishi As DataRow = Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").NewRow
                drJkZTeishi("TARGET_YEAR") = intTeishiYear
                For intCnt As Integer = 1 To 12 Step 1
                    drJkZTeishi("TEISHI_FLG_" & intCnt.ToString) = hstTeisiyotei(intTeishiYear)(intCnt)
                Next
                drJkZTeishi("ROW_ID") = strJkdbRowId
                drJkZTeishi("CERTIFICATION_ID") = strCertificationId
                Me.g_dstData.Tables("T_JKSDAITYO_TEISHI").Rows.Add(drJkZTeishi)
            Next
            '----- 変更を確定 -----
            Me.g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD010001][資格消滅登録]CalcDataUnit：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
