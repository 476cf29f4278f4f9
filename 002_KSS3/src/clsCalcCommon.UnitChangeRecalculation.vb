' Recalculates one applicant's ledger after a change in tuition credit units, then replaces that
' applicant's rows in the working DataSet with the results. The main routine finds the applicant's
' base and income rows, re-judges the income limit, and builds per-year monthly arrays for state,
' suspension and add category over the affected period. Months inside the period are decided by
' form-dependent rules, and months outside it are copied from the pre-change snapshot pDstCopy.
' The old and new fee totals then pass through group, unit and detail calculation, and the
' resulting amounts and rows are written into pDstData, which ends with AcceptChanges. A second
' routine runs a connection-based overload inside an open-transaction-commit sequence. Option
' Strict Off lets the late-bound comparisons between DataRow items and strings below compile.
Option Strict Off

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.Data.SQLite

Partial Public Class clsCalcCommon

    '20190520 一覧表示対応 開始
#Region "定数定義"
#End Region
    '20190520 一覧表示対応 終了

    'メソッド

    '****************************************************************************
    '機能    : 授業料単位数の変更のデータ整理処理
    '
    '返り値  : 
    '
    '機能説明: 
    '
    '備考    : 
    '****************************************************************************
    Public Shared Sub subCalcDataForSyunyu_Unit(ByRef pDstData As DataSet _
                                        , ByVal pDstCopy As System.Data.DataSet _
                                        , ByVal pDrGendoMaster As DataRow() _
                                        , ByVal pStrSchoolFile As String _
                                        , ByVal pStrFormId As String _
                                        , ByVal pIntIndex As Integer _
                                        , ByVal pBDataSetDelete As Boolean)

        ' Any exception is rethrown to the caller, and edits already made to rows of pDstData
        ' before the failure stay in place because nothing here undoes them.
        Try

            Dim row_T_JKS As DataRow
            Dim csn_T_JKS As String
            ' Stays False, the Boolean default, unless the search below matches, so the whole
            ' recalculation is skipped when the applicant has no base row.
            Dim bBaseFound As Boolean               'TRUE=台帳データあり、FALSE=なし
            Dim row_T_JKSDAITYO_BASE As DataRow
            ' The copy row from pDstCopy supplies the pre-change fee totals, while the base row
            ' from pDstData supplies the post-change totals and is the row that gets written.
            Dim row_T_JKSDAITYO_BASE_COPY As DataRow
            Dim row_T_JKSDAITYO_SYUNYU As DataRow

            '2016/06/02 ADD 修正依頼(No32) ------------------START
            Dim bSyunyuFound As Boolean             'TRUE=収入データあり、FALSE=なし
            '2016/06/02 ADD 修正依頼(No32) ------------------END

            Dim dstGroup As DataSet

            Dim bGroup As Boolean

            Dim targetSKStartDt As Date
            Dim targetSKEndDt As Date

            Dim dtmSKPlanStartDT As DateTime
            Dim dtmSKPlanEndDT As DateTime

            '2016/03/17 ADD 不具合警告(No64) ------------------START
            Dim dtmSKPlanNewestEndDT As DateTime
            '2016/03/17 ADD 不具合警告(No64) ------------------END

            Dim decGendoManGaku As Decimal

            Dim dtGroupData As DataTable

            Dim dtSKUnits As DataTable
            Dim dtSKUnitsCopy As DataTable

            Dim arrSyotokuGendo As ArrayList        '所得制限の判定結果

            '2015/08/19 CHG (不具合差分) ------------------START
            Dim setStateArray As Hashtable          '支給状態の配列
            Dim setTeishiArray As Hashtable         '停止フラグの配列
            Dim setKasanArray As Hashtable          '加算フラグの配列

            Dim intTargetYear As Integer

            Dim intYear As Integer
            Dim intMonthCnt As Integer
            '2015/08/19 CHG (不具合差分) ------------------END

            '2015/08/19 ADD (不具合差分) ------------------START
            Dim row_T_JKSDAITYO_STATE_Search As System.Data.DataRow
            Dim row_T_JKSDAITYO_STATE As System.Data.DataRow

            Dim row_T_JKSDAITYO_TEISHI_Search As DataRow
            Dim row_T_JKSDAITYO_TEISHI As DataRow

            Dim row_T_JKSDAITYO_KASAN_Search As DataRow
            Dim row_T_JKSDAITYO_KASAN As DataRow

            ' These three flags are reset for every year in the year loop, so a row found for one
            ' year never leaks into the next.
            Dim bStateFound As Boolean              'TRUE=該当年度の支給状態データあり、FALSE=なし
            Dim bTeishiFound As Boolean             'TRUE=該当年度の停止データあり、FALSE=なし
            Dim bKasanFound As Boolean              'TRUE=該当年度の加算データあり、FALSE=なし

            '変更対象データ-所得単位(該当生徒の変更前データ)
            Dim sumPlanBaseAmount_b As Decimal
            Dim sumPlanAddAmount_b As Decimal

            '変更対象データ-所得単位(該当生徒の変更後データ)
            Dim sumPlanBaseAmount As Decimal
            Dim sumPlanAddAmount As Decimal

            '支給月額
            Dim decPlanBaseAmount As Decimal
            Dim decPlanAddAmount As Decimal
            Dim decPlanPayAmount As Decimal

            Dim intCnt As Integer

            Dim strJukyuState As String             '支給状態

            Dim strKasanKbn As String               '設定する支給状態

            '2015/09/02 ADD (不具合対応)修正依頼№16 ------------------START
            Dim strTeishiFlg As String              '停止フラグ
            '2015/09/02 ADD (不具合対応)修正依頼№16 ------------------END

            Const JUKYU_STATE_TEISHI As String = "11"           '２０１５年３月改訂で「停止」⇒「会計年度所得による制限による停止」、「長期欠席による停止」
            Const JUKYU_STATE_SHOTOKUSEIGEN As String = "23"    '２０１５年３月改訂で「所得制限」⇒「会計年度所得による制限」
            '2015/08/19 ADD (不具合差分) ------------------END

            Const JUKYU_STATE_FUNINKA = KSS3.clsCalcCommon.JUKYU_STATE_FUNINKA  '２０１５年３月改訂で「不認可」⇒「適用外」

            ' pIntIndex must be a valid row index in T_SHINSEIINFO, and that row's
            ' CERTIFICATION_ID is the key matched against column 0 of every other table used
            ' below.
            row_T_JKS = pDstData.Tables("T_SHINSEIINFO").Rows(pIntIndex)
            csn_T_JKS = CType(row_T_JKS.Item("CERTIFICATION_ID"), String)

            ' Cleared so that a failed search leaves Nothing rather than a row left over from
            ' earlier in the routine; the found flags, not these variables, gate later use.
            row_T_JKSDAITYO_BASE = Nothing
            row_T_JKSDAITYO_BASE_COPY = Nothing
            row_T_JKSDAITYO_SYUNYU = Nothing

            ' Takes only the first base row whose column 0 equals the ID, so any later duplicates
            ' for the same ID are ignored.
            For Each row_T_JKSDAITYO_BASE_Search As DataRow In pDstData.Tables("T_JKSDAITYO_BASE").Rows
                If row_T_JKSDAITYO_BASE_Search(0).ToString.Equals(csn_T_JKS) Then
                    row_T_JKSDAITYO_BASE = row_T_JKSDAITYO_BASE_Search
                    bBaseFound = True
                    Exit For
                End If
            Next

            ' This search has no found flag, but the recalculation branch reads this copy row
            ' without a check, so a matching copy row is expected whenever a working base row
            ' exists.
            For Each row_T_JKSDAITYO_BASE_COPY_Search As DataRow In pDstCopy.Tables("T_JKSDAITYO_BASE").Rows
                If row_T_JKSDAITYO_BASE_COPY_Search(0).ToString.Equals(csn_T_JKS) Then
                    row_T_JKSDAITYO_BASE_COPY = row_T_JKSDAITYO_BASE_COPY_Search
                    Exit For
                End If
            Next

            ' Without an income row nothing is recalculated, because the whole branch below also
            ' requires bSyunyuFound.
            For Each row_T_JKSDAITYO_SYUNYU_Search As DataRow In pDstData.Tables("T_JKSDAITYO_SYUNYU").Rows
                If row_T_JKSDAITYO_SYUNYU_Search(0).ToString.Equals(csn_T_JKS) Then
                    row_T_JKSDAITYO_SYUNYU = row_T_JKSDAITYO_SYUNYU_Search
                    bSyunyuFound = True
                    Exit For
                End If
            Next

            '更新用データテーブルにコピー
            dstGroup = pDstData.Clone
            bGroup = True

            ' Unlike the single-row searches above, every matching group row in the copy is
            ' imported, not only the first.
            For Each search_row_T_Group_Info_Copy As DataRow In pDstCopy.Tables("T_GROUP_INFO").Rows
                If search_row_T_Group_Info_Copy(0).ToString.Equals(csn_T_JKS) Then
                    dstGroup.Tables("T_GROUP_INFO").ImportRow(search_row_T_Group_Info_Copy)
                    bGroup = True
                End If
            Next

            '台帳データあり
            If bBaseFound Then
                If bSyunyuFound Then

                    '所得制限の判定
                    If row_T_JKSDAITYO_SYUNYU.Item("SHINSEI_SHINAI_FLG").ToString() <> "1" Then
                        Dim intTargetSelYear As String = String.Empty
                        ' START_YM is parsed as a date and reformatted as a six-digit year-month
                        ' string, and that string is what goes to funcRsltSyotokuGendo.
                        Dim dtmStartYM As DateTime = CType(row_T_JKS.Item("START_YM").ToString, Date)
                        intTargetSelYear = dtmStartYM.ToString("yyyyMM")

                        ' The returned list is used by position: elements 0 to 3 replace the four
                        ' guardian income fields, and element 4 is only compared with the stored
                        ' KASAN_KBN, which is not overwritten here.
                        arrSyotokuGendo = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu,
                                                                         clsDefine._strSchoolCource,
                                                                         intTargetSelYear,
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_1_KAKUNIN"),
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_1_INCOME"),
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_1_INCOME_2"),
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_2_KAKUNIN"),
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_2_INCOME"),
                                                                         row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_2_INCOME_2"),
                                                                         row_T_JKSDAITYO_BASE.Item("CERTIFICATION_ID_FLG"))

                        row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_1_INCOME") = arrSyotokuGendo(0).ToString()
                        row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_1_INCOME_2") = arrSyotokuGendo(1).ToString()
                        row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_2_INCOME") = arrSyotokuGendo(2).ToString()
                        row_T_JKSDAITYO_SYUNYU.Item("GUARDIAN_2_INCOME_2") = arrSyotokuGendo(3).ToString()

                        '加算区分が変わった場合は変更ありとする
                        If row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString() <> arrSyotokuGendo(4).ToString() Then
                            row_T_JKS.Item("DGV_STATUS") = 3
                        Else
                            row_T_JKS.Item("DGV_STATUS") = 1
                        End If
                    Else
                        row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN") = ""
                        row_T_JKS.Item("DGV_STATUS") = 1
                    End If

                    '単位数変更対象の期間をセットする。
                    dtmSKPlanStartDT = CType(row_T_JKS.Item("START_YM").ToString, Date)
                    intTargetYear = CType(row_T_JKSDAITYO_BASE.Item("ZANKIKAN"), Integer)

                    '2015/08/19 ADD (不具合差分) ------------------START
                    '支給期間終了日を特定する。
                    '支給停止または差し止め停止の状態変更届を含んでいる場合、一番最後の状態変更届に記載されている廃止(予定)日
                    '上記以外の場合はDBに保存されている照会期間終了日
                    '支給期間が終了していても、支給期間を変更するため、単位数の変更も行う。
                    If row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS") = JUKYU_STATE_TEISHI OrElse _
                       row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS") = "98" OrElse _
                       row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS") = JUKYU_STATE_SASHITOME_TEISHI OrElse _
                       row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS") = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then

                        dtmSKPlanEndDT = funcGetJukyuLastDate(pDstCopy, csn_T_JKS)

                    Else

                        dtmSKPlanEndDT = funcGetJukyuEndDate(CType(row_T_JKSDAITYO_BASE.Item("DATE2").ToString, String), CType(row_T_JKSDAITYO_BASE.Item("START_DT").ToString, Date), CType(row_T_JKSDAITYO_BASE.Item("ZANKIKAN"), Integer))

                    End If

                    Dim dtmStartDT As DateTime
                    ' The original payment start goes to the group, unit and detail calculations
                    ' as their start, while dtmSKPlanStartDT only marks the first month that is
                    ' recalculated.
                    dtmStartDT = CType(row_T_JKSDAITYO_BASE.Item("START_DT"), DateTime)

                    targetSKStartDt = CDate(clsCommon.funcStartKikan(dtmSKPlanStartDT))
                    ' The period end derived from the change start is used twice: to extend the
                    ' plan end below and as the suspension end when the add category is not
                    ' applicable.
                    targetSKEndDt = CDate(clsCommon.funcEndKikan(dtmSKPlanStartDT))

                    ' The value chosen by funcCompEndKikan bounds the monthly arrays, the year
                    ' loop, the in-period test, and the unit and detail calculations.
                    dtmSKPlanNewestEndDT = clsCommon.funcCompEndKikan(dtmSKPlanEndDT, targetSKEndDt)


                    '支給状態の配列生成
                    setStateArray = funcMakeJKSDaityoState(dtmSKPlanStartDT, dtmSKPlanNewestEndDT, "0")

                    '停止フラグの配列生成
                    setTeishiArray = funcMakeJKSDaityoTeishi(dtmSKPlanStartDT, dtmSKPlanNewestEndDT, 0)

                    '加算フラグの配列生成
                    setKasanArray = funcMakeJKSDaityoKasan(dtmSKPlanStartDT, dtmSKPlanNewestEndDT, "1")


                    ' The loop walks every year returned by funcDate2year from the change start to
                    ' the newest end, inclusive.
                    For intYear = funcDate2year(dtmSKPlanStartDT) To funcDate2year(dtmSKPlanNewestEndDT)

                        '指定年度の支給状態データの有無チェック
                        row_T_JKSDAITYO_STATE = Nothing
                        bStateFound = False
                        ' Picks the first copy row for the applicant whose column 1 compares
                        ' greater than or equal to the loop year as a string, so the stored row
                        ' can belong to a later year when the loop year itself has no row; for
                        ' four-digit years the string comparison matches the numeric one.
                        For Each row_T_JKSDAITYO_STATE_Search In pDstCopy.Tables("T_JKSDAITYO_STATE").Rows
                            If row_T_JKSDAITYO_STATE_Search(0).ToString.Equals(csn_T_JKS) _
                                AndAlso row_T_JKSDAITYO_STATE_Search(1).ToString >= intYear.ToString Then

                                row_T_JKSDAITYO_STATE = row_T_JKSDAITYO_STATE_Search
                                bStateFound = True
                                Exit For
                            End If
                        Next row_T_JKSDAITYO_STATE_Search

                        '指定年度の停止データの有無チェック
                        row_T_JKSDAITYO_TEISHI = Nothing
                        bTeishiFound = False
                        For Each row_T_JKSDAITYO_TEISHI_Search In pDstCopy.Tables("T_JKSDAITYO_TEISHI").Rows
                            If row_T_JKSDAITYO_TEISHI_Search(0).ToString.Equals(csn_T_JKS) _
                                AndAlso row_T_JKSDAITYO_TEISHI_Search(1).ToString >= intYear.ToString Then

                                row_T_JKSDAITYO_TEISHI = row_T_JKSDAITYO_TEISHI_Search
                                bTeishiFound = True
                                Exit For
                            End If
                        Next row_T_JKSDAITYO_TEISHI_Search

                        '指定年度の加算データの有無チェック
                        row_T_JKSDAITYO_KASAN = Nothing
                        bKasanFound = False
                        For Each row_T_JKSDAITYO_KASAN_Search In pDstCopy.Tables("T_JKSDAITYO_KASAN").Rows
                            If row_T_JKSDAITYO_KASAN_Search(0).ToString.Equals(csn_T_JKS) _
                                AndAlso row_T_JKSDAITYO_KASAN_Search(1).ToString >= intYear.ToString Then

                                row_T_JKSDAITYO_KASAN = row_T_JKSDAITYO_KASAN_Search
                                bKasanFound = True
                                Exit For
                            End If
                        Next row_T_JKSDAITYO_KASAN_Search

                        '該当年度の配列あり
                        If setStateArray.ContainsKey(intYear) Then

                            '該当年度の支給状態、停止フラグ、加算フラグ配列を更新する。
                            If bStateFound = True Then

                                For intMonthCnt = 1 To 12

                                    '停止フラグを更新する。
                                    If bTeishiFound = True Then
                                        ' Stored suspension flags overwrite the array for all
                                        ' twelve months, with null read as zero, before the state
                                        ' is decided, so funcCnvKasanKbnToJukyuState sees the
                                        ' stored flag for the month.
                                        setTeishiArray.Item(intYear)(intMonthCnt) = clsCommon.convNullToZero(row_T_JKSDAITYO_TEISHI.Item("TEISHI_FLG_" & intMonthCnt))
                                    End If

                                    '-- 20151125 (受給資格者台帳の状態関係を共通の資格者IDを持つ全ての状態をセット対応) --start
                                    If DateDiff(DateInterval.Month, dtmSKPlanStartDT, funcYearMhNo2Date(intYear, intMonthCnt)) >= 0 _
                                        And DateDiff(DateInterval.Month, dtmSKPlanNewestEndDT, funcYearMhNo2Date(intYear, intMonthCnt)) <= 0 Then
                                        '-- 20151125 (受給資格者台帳の状態関係を共通の資格者IDを持つ全ての状態をセット対応) --end

                                        '代入する値を判定する
                                        'パラメータJUKYU_APPLY_NO変換処理は「４．９．１　パラメータのフォーマット変換関数」と整合性をとるため別途実装
                                        strKasanKbn = String.Empty
                                        ' The form ID chooses the rule: frmSCRA050001 and
                                        ' frmSCRA050002 force "1", the three forms below compute
                                        ' the value, and any other form also gets "1".
                                        If pStrFormId = "frmSCRA050001" OrElse pStrFormId = "frmSCRA050002" Then
                                            strKasanKbn = "1"
                                        ElseIf pStrFormId = "frmPRPD010001" OrElse pStrFormId = "frmPRPD010002" OrElse pStrFormId = "frmSCRA060001" Then

                                            ' With CURRENT_APPLY_KUBUN "01", the state fed to the
                                            ' converter comes from SETVALUE or the income result;
                                            ' any other value feeds a fixed "2".
                                            If row_T_JKS.Item("CURRENT_APPLY_KUBUN") = "01" Then

                                                '所得額入力なしの場合
                                                If IsDBNull(row_T_JKS.Item("SETVALUE")) OrElse IsNothing(row_T_JKS.Item("SETVALUE")) OrElse row_T_JKS.Item("SETVALUE") = "" Then

                                                    If row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString() = "1" OrElse row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString() = String.Empty Then
                                                        strJukyuState = JUKYU_STATE_FUNINKA
                                                        If row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString() = "1" Then
                                                            ' -- 2015/07/27 『所得制限』から「会計年度所得による制限」に名称変更 --start
                                                            If row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS").ToString() = JUKYU_STATE_SHOTOKUSEIGEN Then
                                                                strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN
                                                            ElseIf row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS").ToString() = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                                                                strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                                                            End If
                                                            ' -- 2015/07/27 『所得制限』から「会計年度所得による制限」に名称変更 -- end
                                                        End If
                                                    Else
                                                        strJukyuState = "2"
                                                    End If

                                                Else
                                                    ' An entered SETVALUE is used as is, except that
                                                    ' KASAN_KBN "1" together with an income-limit base
                                                    ' status replaces it with that status.
                                                    strJukyuState = row_T_JKS.Item("SETVALUE")

                                                    If row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString() = "1" Then
                                                        If row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS").ToString() = JUKYU_STATE_SHOTOKUSEIGEN Then
                                                            strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN
                                                        ElseIf row_T_JKSDAITYO_BASE.Item("CERTIFICATE_STATUS").ToString() = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                                                            strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                                                        End If
                                                    End If

                                                End If

                                                ' The flag is "1" only for frmSCRA060001; both PRPD
                                                ' forms and any other form leave it at "0".
                                                strTeishiFlg = "0"
                                                If (pStrFormId = "frmPRPD010001" Or pStrFormId = "frmPRPD010002") Then
                                                    strTeishiFlg = "0"
                                                ElseIf (pStrFormId = "frmSCRA060001") Then
                                                    strTeishiFlg = "1"
                                                End If
                                                ' funcCnvKasanKbnToJukyuState combines the form's
                                                ' flag, the income add category, this month's
                                                ' suspension flag and the chosen state into the
                                                ' value stored for the month.
                                                strKasanKbn = funcCnvKasanKbnToJukyuState(strTeishiFlg,
                                                                                          row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString(),
                                                                                          setTeishiArray.Item(intYear)(intMonthCnt),
                                                                                          strJukyuState)
                                            Else
                                                strTeishiFlg = "0"
                                                If (pStrFormId = "frmPRPD010001" Or pStrFormId = "frmPRPD010002") Then
                                                    strTeishiFlg = "0"
                                                ElseIf (pStrFormId = "frmSCRA060001") Then
                                                    strTeishiFlg = "1"
                                                End If
                                                strKasanKbn = funcCnvKasanKbnToJukyuState(strTeishiFlg,
                                                                                          row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString(),
                                                                                          setTeishiArray.Item(intYear)(intMonthCnt),
                                                                                          "2")
                                            End If

                                        Else
                                            strKasanKbn = "1"
                                        End If

                                        '該当年度のデータを更新する。
                                        setStateArray(intYear)(intMonthCnt) = strKasanKbn
                                        setKasanArray(intYear)(intMonthCnt) = row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN").ToString()

                                        '上記以外はDBのデータをコピーする
                                    Else

                                        '該当年度の支給状態配列を更新する。
                                        If bStateFound = True Then
                                            ' Out-of-period months are copied from the stored rows
                                            ' matched above, so their values are the ones from
                                            ' pDstCopy, not from pDstData.
                                            setStateArray(intYear)(intMonthCnt) = row_T_JKSDAITYO_STATE.Item("JUKYU_STATE_" & intMonthCnt).ToString
                                        End If

                                        '該当年度の加算フラグ配列を更新する。
                                        If bKasanFound = True Then
                                            setKasanArray(intYear)(intMonthCnt) = row_T_JKSDAITYO_KASAN.Item("KASAN_KBN_" & intMonthCnt).ToString
                                        End If
                                    End If
                                Next intMonthCnt
                            End If
                        End If
                    Next intYear
                    '2015/08/19 ADD (不具合差分) ------------------END


                    sumPlanBaseAmount_b = CType(row_T_JKSDAITYO_BASE_COPY.Item("CREDIT_UNIT_FEES"), Decimal)
                    sumPlanAddAmount_b = CType(row_T_JKSDAITYO_BASE_COPY.Item("CREDIT_REDUCE_FEES"), Decimal)

                    sumPlanBaseAmount = CType(row_T_JKSDAITYO_BASE.Item("CREDIT_UNIT_FEES"), Decimal)
                    sumPlanAddAmount = CType(row_T_JKSDAITYO_BASE.Item("CREDIT_REDUCE_FEES"), Decimal)


                    decGendoManGaku = CType(pDrGendoMaster(0).Item("MONTH_GENDO").ToString(), Decimal)

                    ' Both tables are handed to funcCreateShinseiInfo_JugyoryoAndGenmengaku and
                    ' then to funcCalcJKSDaityoUnitsForHenkou, so whatever the first call puts in
                    ' them reaches the unit calculation.
                    Dim arrGroupInfo As Hashtable = New Hashtable
                    Dim hstStateChange As Hashtable = New Hashtable

                    '所得単位変更登録の場合
                    '変更前後の単位数が上限単位を超えてる場合、上限単位に合わせる
                    funcCreateShinseiInfo_JugyoryoAndGenmengaku(pStrSchoolFile, csn_T_JKS, dtmStartDT, dtmSKPlanNewestEndDT, dtmSKPlanStartDT, sumPlanBaseAmount_b, sumPlanAddAmount_b, sumPlanBaseAmount, sumPlanAddAmount, False, arrGroupInfo, hstStateChange)

                    ' The group calculation uses only the post-change totals, the first master
                    ' row's unit and yearly limits, ALL_UNITS, and this applicant's group rows
                    ' from dstGroup.
                    dtGroupData = funcCalcGroup(sumPlanBaseAmount,
                                                sumPlanAddAmount,
                                                 CType(pDrGendoMaster(0).Item("UNIT_GENDO").ToString, Decimal),
                                                  CType(row_T_JKSDAITYO_BASE.Item("ALL_UNITS"), Integer),
                                                   CType(pDrGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString, Integer),
                                                        dstGroup.Tables("T_GROUP_INFO"))

                    ' The unit calculation receives the copy's whole T_JKSDAITYO_UNITS table, not
                    ' filtered by applicant here, together with the three monthly arrays and the
                    ' new group table.
                    dtSKUnits = funcCalcJKSDaityoUnitsForHenkou(pDstCopy.Tables("T_JKSDAITYO_UNITS"),
                                                                dtGroupData,
                                                                setStateArray,
                                                                setTeishiArray,
                                                                setKasanArray,
                                                                dtmStartDT,
                                                                dtmSKPlanNewestEndDT,
                                                                CType(pDrGendoMaster(0).Item("UNIT_GENDO").ToString, Decimal),
                                                                CType(row_T_JKSDAITYO_BASE.Item("ALL_UNITS"), Integer),
                                                                CType(pDrGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString, Integer),
                                                                arrGroupInfo,
                                                                hstStateChange)

                    ' Detail rows are derived from the new unit rows rather than from stored
                    ' units, and this is the only calculation call that receives the certification
                    ' ID.
                    dtSKUnitsCopy = funcCalcJKSDaityoDetail_TaniForHenkou(pDstCopy.Tables("T_JKSDAITYO_DETAIL"),
                                                                   dtSKUnits,
                                                                   setStateArray,
                                                                   setTeishiArray,
                                                                   setKasanArray,
                                                                   dtmStartDT,
                                                                   dtmSKPlanNewestEndDT, csn_T_JKS)

                    '支給月額の設定
                    If sumPlanBaseAmount >= sumPlanAddAmount Then
                        decPlanBaseAmount = funcGetSikyuGetsugaku(dtmSKPlanStartDT, dtSKUnitsCopy, 3)
                        row_T_JKSDAITYO_BASE.Item("PLAN_BASE_AMOUNT") = decPlanBaseAmount

                        decPlanAddAmount = funcGetSikyuGetsugaku(dtmSKPlanStartDT, dtSKUnitsCopy, 4)
                        row_T_JKSDAITYO_BASE.Item("PLAN_ADD_AMOUNT") = decPlanAddAmount

                        decPlanPayAmount = funcGetSikyuGetsugaku(dtmSKPlanStartDT, dtSKUnitsCopy, 5)
                        row_T_JKSDAITYO_BASE.Item("PLAN_PAY_AMOUNT") = decPlanPayAmount
                    Else
                        row_T_JKSDAITYO_BASE.Item("PLAN_BASE_AMOUNT") = 0
                        row_T_JKSDAITYO_BASE.Item("PLAN_ADD_AMOUNT") = 0
                        row_T_JKSDAITYO_BASE.Item("PLAN_PAY_AMOUNT") = 0
                    End If


                    '差止期間の設定
                    If row_T_JKSDAITYO_SYUNYU.Item("KASAN_KBN") = KSS3.clsCalcCommon.JUKYU_STATE_FUNINKA Then '適用外

                        row_T_JKSDAITYO_BASE.Item("SASHITOME_START_DT") = dtmSKPlanStartDT
                        row_T_JKSDAITYO_BASE.Item("SASHITOME_END_DT") = targetSKEndDt
                    Else
                        row_T_JKSDAITYO_BASE.Item("SASHITOME_START_DT") = System.DBNull.Value
                        row_T_JKSDAITYO_BASE.Item("SASHITOME_END_DT") = System.DBNull.Value
                    End If

                    '扶養親族等の控除対象人数等データに処理年度をセット
                    row_T_JKSDAITYO_SYUNYU.Item("TARGET_YEAR") = clsDefine._intShoriNendo

                    '扶養親族等の控除対象人数等データに所得計算の期間区分をセット
                    row_T_JKSDAITYO_SYUNYU.Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(dtmSKPlanStartDT)

                    ' The period category and the income period are both derived from the change
                    ' start, so they follow START_YM.
                    row_T_JKSDAITYO_SYUNYU.Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtmSKPlanStartDT)

                    ' Only when pBDataSetDelete is True are the applicant's existing state, add,
                    ' detail and unit rows removed; otherwise the new rows are added beside the
                    ' old ones.
                    If pBDataSetDelete Then

                        ' Delete marks rows that were loaded as Deleted and removes rows that were
                        ' newly added, and the closing AcceptChanges then detaches the marked
                        ' rows.
                        For Each row_T_JKSDAITYO_STATE01 As DataRow In pDstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID= '" & csn_T_JKS & "'")
                            row_T_JKSDAITYO_STATE01.Delete()
                        Next row_T_JKSDAITYO_STATE01

                        For Each row_T_JKSDAITYO_KASAN01 As DataRow In pDstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID= '" & csn_T_JKS & "'")
                            row_T_JKSDAITYO_KASAN01.Delete()
                        Next row_T_JKSDAITYO_KASAN01

                        For Each row_T_JKSDAITYO_DETAIL01 As DataRow In pDstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID= '" & csn_T_JKS & "'")
                            row_T_JKSDAITYO_DETAIL01.Delete()
                        Next

                        For Each row_T_JKSDAITYO_UNITS01 As DataRow In pDstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID= '" & csn_T_JKS & "'")
                            row_T_JKSDAITYO_UNITS01.Delete()
                        Next

                    End If

                    ' One state row is added per year key, and the order follows the Hashtable's
                    ' key enumeration, which is not sorted by year.
                    For intCnt = 0 To setStateArray.Keys.Count - 1
                        Dim intTargetYear01 As Integer = CType(setStateArray.Keys(intCnt), Integer)
                        Dim row_T_JKSDAITYO_STATE01 As DataRow = pDstData.Tables("T_JKSDAITYO_STATE").NewRow

                        row_T_JKSDAITYO_STATE01.Item("TARGET_YEAR") = intTargetYear01

                        For intMonthCnt = 1 To 12
                            row_T_JKSDAITYO_STATE01("JUKYU_STATE_" & intMonthCnt.ToString) = setStateArray.Item(intTargetYear01)(intMonthCnt)
                        Next

                        row_T_JKSDAITYO_STATE01.Item("CERTIFICATION_ID") = csn_T_JKS
                        pDstData.Tables("T_JKSDAITYO_STATE").Rows.Add(row_T_JKSDAITYO_STATE01)
                    Next intCnt

                    ' Add-category rows are built the same way from setKasanArray, one row per
                    ' year with twelve KASAN_KBN_ columns.
                    For intCnt = 0 To setKasanArray.Keys.Count - 1

                        Dim intTargetYear01 As Integer = CType(setKasanArray.Keys(intCnt), Integer)

                        Dim row_T_JKSDAITYO_KASAN01 As DataRow = pDstData.Tables("T_JKSDAITYO_KASAN").NewRow()

                        row_T_JKSDAITYO_KASAN01.Item("TARGET_YEAR") = intTargetYear01

                        For intMonthCnt = 1 To 12
                            row_T_JKSDAITYO_KASAN01("KASAN_KBN_" & intMonthCnt.ToString) = setKasanArray.Item(intTargetYear01)(intMonthCnt)
                        Next

                        row_T_JKSDAITYO_KASAN01.Item("CERTIFICATION_ID") = csn_T_JKS
                        pDstData.Tables("T_JKSDAITYO_KASAN").Rows.Add(row_T_JKSDAITYO_KASAN01)

                    Next intCnt

                    ' Each detail row is stamped with the applicant's ID before ImportRow copies
                    ' it into T_JKSDAITYO_DETAIL.
                    For intCnt = 0 To dtSKUnitsCopy.Rows.Count - 1
                        dtSKUnitsCopy.Rows(intCnt).Item("CERTIFICATION_ID") = csn_T_JKS
                        pDstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtSKUnitsCopy.Rows(intCnt))
                    Next intCnt

                    If bGroup = True Then

                        If pBDataSetDelete Then

                            ' The applicant's old group rows are deleted only under
                            ' pBDataSetDelete, and the freshly calculated group rows are imported
                            ' in either case.
                            For Each row_delete As DataRow In pDstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID= '" & csn_T_JKS & "'")
                                row_delete.Delete()
                            Next row_delete
                        End If
                        For intCnt = 0 To dtGroupData.Rows.Count - 1
                            pDstData.Tables("T_GROUP_INFO").ImportRow(dtGroupData.Rows(intCnt))
                        Next intCnt

                    End If

                    ' Unit rows get the same ID stamping and import as the detail rows.
                    For intCnt = 0 To dtSKUnits.Rows.Count - 1
                        dtSKUnits.Rows(intCnt).Item("CERTIFICATION_ID") = csn_T_JKS
                        pDstData.Tables("T_JKSDAITYO_UNITS").ImportRow(dtSKUnits.Rows(intCnt))

                    Next intCnt

                    ' After AcceptChanges every row in pDstData reads as Unchanged, so a caller
                    ' cannot tell the rows added or deleted here by RowState.
                    pDstData.AcceptChanges()

                End If
            End If

        Catch ex As Exception
            ' Rethrowing ex resets the exception's stack trace to this line.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Opens the school database, starts a transaction and runs the overload that takes the open
    ''' clsDBCommon. It commits on success, rolls back and rethrows on any exception, and closes in
    ''' Finally before Using disposes the object.
    ''' </summary>
    Private Sub funcCalcJKSDaityoDetailAndUnits(ByVal p_strCertificationId As String)
        Dim strSchoolFilePath As String = ""
        '2016/12/08 ADD 通常使用(2016/11/22)No.21 ------------------START
        'メモリ解放処理追加
        Using dbComm As New clsDBCommon
            ' The school file path must be resolved and opened before BeginTransaction, because
            ' the overload expects the transaction to be active.
            Try
                '学校ファイルパスの取得
                strSchoolFilePath = clsCommon.getSchoolFilePath()

                'データベースをオープン
                dbComm.Open(strSchoolFilePath)

                'トランザクションの開始
                dbComm.BeginTransaction()

                '資格者削除処理
                Call funcCalcJKSDaityoDetailAndUnits(dbComm, p_strCertificationId)

                'コミット
                dbComm.Commit()

            Catch ex As Exception
                'ロールバック
                dbComm.Rollback()
                Throw ex
            Finally
                'Close
                dbComm.Close()
            End Try
        End Using
        '2016/12/08 ADD 通常使用(2016/11/22)No.21 ------------------END
    End Sub
End Class
