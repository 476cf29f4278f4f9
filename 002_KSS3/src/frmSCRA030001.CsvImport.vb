' Imports student credit-unit records from a fixed CSV file into the form's dataset `dstData`,
' recalculates each student's figures, and shows the result in `dgvRegister`. After an OK
' confirmation it clears the grid and the seven working tables, checks the import folders, and
' reads `student_units.csv` through `clsCsvCommon.InputCSV`. A first pass builds base, income and
' group rows, with one base and income pair per padded register number. A second pass runs the
' `clsCalcCommon` calculations per student and writes state, kasan, detail, units and group rows
' back, all linked by the form-level `RowId` counter. A third pass totals group units, then
' changes are accepted, the grid and buttons are refreshed, and the CSV is handed to
' `funcRemoveFolderCSV`.
Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

    '=========================================================================
    ' 定数定義
    '=========================================================================
#Region "Const"

#End Region

    '=========================================================================
    ' 構造体定義
    '=========================================================================
#Region "Structure"
#End Region

    '=========================================================================
    ' 変数定義
    '=========================================================================
#Region "Variables"
    '----------------------------------------------------------------------
    ' 共通変数
    '----------------------------------------------------------------------
    'データセット

    'ボタン表示フラグ　
    '----------------------------------------------------------------------
    ' 画面用変数
    '----------------------------------------------------------------------
    '限度額情報
    '決定処理済フラグ 
    '限度額情報

#End Region

    '=========================================================================
    ' コントロール
    '=========================================================================

    '=========================================================================
    ' コントロールイベント
    '=========================================================================
#Region "CSV取込ボタンクリック"
    ''' <summary>
    ''' CSV取込ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">呼び出し元コントロール</param>
    ''' <param name="e">イベントオブジェクト</param>
    Private Sub btnCsvIn_Click(sender As System.Object, e As System.EventArgs) _
        Handles btnCsvIn.Click

        ' Both are passed to `InputCSV` and used only in the `MSG_005` warning when the read
        ' reports failure.
        Dim intErrorCnt As Integer = 0
        Dim strErrorMsg As String = ""

        ' Every early `Exit Try` below still runs the `Finally` block, so the progress display is
        ' always hidden and the end trace is always logged.
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]btnCsvIn_Click：開始")

            'プログレス表示                
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージボックス
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                ' Cancel is the default button (`Button2`), and any answer other than OK leaves
                ' before the grid or dataset is touched.
                Exit Try
            End If

            ' Holds one record object per CSV line, and its fields (`strNo`, `strName` and so on)
            ' are read late-bound in the first pass.
            Dim csvReadData As ArrayList '読込データ用配列

            '画面の初期化
            dgvRegister.Rows.Clear()
            ' The tables are emptied before the file is even located, so a missing file or a
            ' failed read leaves an empty grid and empty tables.
            dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
            dstData.Tables(T_GROUP_INFO).Rows.Clear()
            dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
            chkAll.Checked = False
            ' Stays False unless `InputCSV` reports success, and False selects the `MSG_005`
            ' warning branch.
            Dim bolGetError As Boolean = False
            intDicideFlg = 0

            ' 取込元CSVファイル名
            Dim csvInFileName As String = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報")

            '履歴保存するフォルダがなかったら作成
            If clsCommon.funcCheckFolder(csvInFileName) = False Then
                '処理中止
                Exit Try
            End If

            ' Both the student-information folder and its `99_取込済みCSV` subfolder must pass
            ' `funcCheckFolder`, and a False from either ends the import with no message from this
            ' method.
            If clsCommon.funcCheckFolder(System.IO.Path.Combine(csvInFileName, "99_取込済みCSV")) = False Then
                '処理中止
                Exit Try
            End If

            ' The file read is `<CsvInFolder>\00_生徒情報\student_units.csv`, and the folder part has
            ' already been checked above.
            csvInFileName = System.IO.Path.Combine(csvInFileName, "student_units.csv")

            'ファイルの存在をチェック
            If System.IO.File.Exists(csvInFileName) = False Then
                ' A missing file is not an error: the user is warned, the action buttons are
                ' hidden, and the display mode is reset over the already cleared grid.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003"), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                chkAll.Checked = False

                'ボタン非表示
                btnCopy.Hide()
                btnDelete.Hide()
                btnPrint.Hide()
                btnDecide.Hide()
                btnRecoverCsvOut.Hide()
                bDispFlg = True

                'ボタン表示制御
                Call setDisplayMode(bDispFlg)

                Exit Try
            End If

            'CSV読込
            csvReadData = New ArrayList
            ' Returns True on success, and on failure `intErrorCnt` and `strErrorMsg` are reported
            ' to the user.
            bolGetError = clsCsvCommon.InputCSV(1, csvInFileName, csvReadData, intErrorCnt, strErrorMsg)

            If bolGetError = True Then

                'CSV読込が成功したらクリアする
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                Dim intTargetCount As Integer
                Dim drRowBase As DataRow
                Dim drRowIncome As DataRow
                Dim drRowGroup As DataRow
                Dim strRegNo As String
                Dim bolAddFlg As Boolean
                Dim strCertificationNumber As String
                intTargetCount = 0
                ' First pass. A student can span several CSV lines, one per group, so base and
                ' income rows are created only for the first line of a register number, and later
                ' lines only add group rows.
                For intCnt = 0 To csvReadData.Count - 1
                    drRowBase = dstData.Tables(T_JKSDAITYO_BASE).NewRow
                    drRowIncome = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow
                    drRowGroup = dstData.Tables(T_GROUP_INFO).NewRow
                    ' Pads the number with zeros to four characters, so "7" becomes "0007" and
                    ' longer values stay unchanged. This keeps the keys uniform for the duplicate
                    ' lookup below.
                    strRegNo = csvReadData(intCnt).strNo.ToString.PadLeft(4, "0"c)
                    bolAddFlg = False
                    ' The lookup doubles single quotes so the filter expression stays valid. The
                    ' table was cleared above, so it only finds students already added earlier in
                    ' this loop.
                    Dim drBase() As DataRow
                    'データを検索する
                    '台帳テーブルに対象データを取得
                    drBase = dstData.Tables(T_JKSDAITYO_BASE).Select("REGISTER_ID = '" & strRegNo.Replace("'", "''") & "'")
                    If drBase.Count = 0 Then

                        bolAddFlg = True
                    End If
                    '台帳の登録番号、受給資格認定対象者世帯ID作成
                    '台帳へのデータセット

                    strCertificationNumber = clsCommon.funcCertificationNum(strRegNo)

                    ' The certification number is derived from the register number alone, so
                    ' repeated lines for one student get the same value, which ties their group
                    ' rows to the same base row.
                    If bolAddFlg = True Then
                        'データセットする
                        intTargetCount = intTargetCount + 1
                        drRowBase.Item("REGISTER_ID") = strRegNo
                        drRowBase.Item("CERTIFICATION_ID") = strCertificationNumber
                        drRowBase.Item("NAME") = csvReadData(intCnt).strName
                        drRowBase.Item("NAME_KANA") = csvReadData(intCnt).strKana
                        drRowBase.Item("BIRTHDAY") = csvReadData(intCnt).strBirthDay
                        drRowBase.Item("ADDRESS") = csvReadData(intCnt).strAddress
                        drRowBase.Item("COURSE") = clsDefine._strSchoolCource
                        drRowBase.Item("APPLY_DAY") = csvReadData(intCnt).strStartDay
                        drRowBase.Item("CREDIT_UNIT_FEES") = csvReadData(intCnt).strJugyou
                        drRowBase.Item("CREDIT_REDUCE_FEES") = csvReadData(intCnt).strGenmengaku
                        drRowBase.Item("ZANKIKAN") = csvReadData(intCnt).strSikyuuGendo
                        drRowBase.Item("ALL_UNITS") = csvReadData(intCnt).strSikyuuGendoTanni
                        drRowBase.Item("BIKOU") = csvReadData(intCnt).strBikou
                        drRowIncome.Item("GUARDIAN_1_KAKUNIN") = csvReadData(intCnt).strShotokuKakuninP1
                        drRowIncome.Item("GUARDIAN_1_INCOME") = csvReadData(intCnt).strShotokuP1
                        drRowIncome.Item("GUARDIAN_1_INCOME_2") = csvReadData(intCnt).strShotokuP1_2
                        drRowIncome.Item("GUARDIAN_2_KAKUNIN") = csvReadData(intCnt).strShotokuKakuninP2
                        drRowIncome.Item("GUARDIAN_2_INCOME") = csvReadData(intCnt).strShotokuP2
                        drRowIncome.Item("GUARDIAN_2_INCOME_2") = csvReadData(intCnt).strShotokuP2_2
                        drRowIncome.Item("SHINSEI_SHINAI_FLG") = csvReadData(intCnt).strShinseiShinaiHito

                        drRowBase.Item("STATUS") = csvReadData(intCnt).intState

                        ' When the do-not-apply flag is not "1", the raw CSV incomes are
                        ' normalised through `funcRsltSyotokuGendo`. Indexes 0–3 of its result
                        ' replace the four income columns and index 4 becomes `KASAN_KBN`.
                        If drRowIncome.Item("SHINSEI_SHINAI_FLG").ToString <> "1" Then
                            Dim strTargetYM As String
                            strTargetYM = String.Empty
                            ' Sets the target month from `APPLY_DAY` when it parses as a date, for
                            ' example 2024/06/15 gives "202406". Otherwise it uses April of the
                            ' processing year, for example `_intShoriNendo` 2024 gives "202404".
                            If String.IsNullOrEmpty(drRowBase.Item("APPLY_DAY").ToString) = False AndAlso IsDate(drRowBase.Item("APPLY_DAY").ToString) Then
                                'yyyyMMで初期値を設定する
                                strTargetYM = CDate(drRowBase.Item("APPLY_DAY").ToString).ToString("yyyyMM")
                            Else
                                strTargetYM = clsDefine._intShoriNendo.ToString & "04"
                            End If

                            Dim strResultShotoku As ArrayList
                            strResultShotoku = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strTargetYM,
                                        drRowIncome.Item("GUARDIAN_1_KAKUNIN").ToString,
                                        drRowIncome.Item("GUARDIAN_1_INCOME").ToString,
                                        drRowIncome.Item("GUARDIAN_1_INCOME_2").ToString,
                                        drRowIncome.Item("GUARDIAN_2_KAKUNIN").ToString,
                                        drRowIncome.Item("GUARDIAN_2_INCOME").ToString,
                                        drRowIncome.Item("GUARDIAN_2_INCOME_2").ToString,
                                        "1")
                            drRowIncome.Item("GUARDIAN_1_INCOME") = strResultShotoku(0).ToString
                            drRowIncome.Item("GUARDIAN_1_INCOME_2") = strResultShotoku(1).ToString
                            drRowIncome.Item("GUARDIAN_2_INCOME") = strResultShotoku(2).ToString
                            drRowIncome.Item("GUARDIAN_2_INCOME_2") = strResultShotoku(3).ToString
                            drRowIncome.Item("KASAN_KBN") = strResultShotoku(4).ToString
                        Else
                            ' An empty `KASAN_KBN` is still passed through `CStr` to
                            ' `funcMakeJKSDaityoKasan` in the second pass.
                            drRowIncome.Item("KASAN_KBN") = ""
                        End If

                        ' `RowId` is a form-level counter that is incremented per new student and
                        ' not reset here. Its value is the link used by every child table row
                        ' (income, group, state, kasan, detail, units).
                        RowId = RowId + 1
                        drRowBase.Item("ROW_ID") = RowId
                        drRowIncome.Item("ROW_ID") = RowId
                        drRowIncome.Item("CERTIFICATION_ID") = strCertificationNumber
                        dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(drRowBase)
                        dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(drRowIncome)

                    End If
                    ' Only lines with a non-blank group name produce a group row. A repeated
                    ' student takes the `ROW_ID` of the base row found earlier (`drBase(0)`), so
                    ' all its groups share one id.
                    If Trim(csvReadData(intCnt).strGroupName) <> "" Then
                        drRowGroup.Item("CERTIFICATION_ID") = strCertificationNumber
                        drRowGroup.Item("GROUP_NAME") = csvReadData(intCnt).strGroupName
                        drRowGroup.Item("UNITS") = csvReadData(intCnt).strTanni
                        drRowGroup.Item("START_YM") = csvReadData(intCnt).strStartYears
                        drRowGroup.Item("REGISTER_KIKAN") = csvReadData(intCnt).strRishuuKikan
                        drRowGroup.Item("BIKOU") = csvReadData(intCnt).strGroupBikou
                        If bolAddFlg = True Then
                            drRowGroup.Item("ROW_ID") = RowId
                        Else
                            drRowGroup.Item("ROW_ID") = drBase(0).Item("ROW_ID")
                        End If
                        dstData.Tables(T_GROUP_INFO).Rows.Add(drRowGroup)
                    End If
                Next

                '各テーブルの情報を反映した後、計算処理を行う
                For Each drBase2 As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows

                    ' Second pass, one iteration per student. Income rows were added in pairs with
                    ' base rows, so `drIncomeBase(0)` exists for each base row.
                    Dim objRowId As Object
                    Dim objCertificationId As Object
                    Dim drIncomeBase() As DataRow
                    Dim dtStateOrg As Hashtable
                    Dim dtKasan As Hashtable

                    objRowId = drBase2.Item("ROW_ID")
                    objCertificationId = drBase2.Item("CERTIFICATION_ID")
                    drIncomeBase = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = " & objRowId)

                    '計算処理用データテーブルを作成
                    Dim dstCalc As DataSet
                    Dim dtStateRtn As Hashtable

                    ' The calculation copy keeps every table but holds only this student's group
                    ' rows, so `funcCalcGroup` works on one student's groups at a time.
                    dstCalc = dstData.Copy
                    dstCalc.Tables(T_GROUP_INFO).Clear()
                    Dim drGroup() As DataRow
                    drGroup = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)
                    Dim j As Integer
                    For j = 0 To drGroup.Length - 1
                        dstCalc.Tables(T_GROUP_INFO).ImportRow(drGroup(j))
                    Next

                    ' Starts empty for each student and is passed unchanged to both the units and
                    ' the detail calculations.
                    dtStateOrg = New Hashtable


                    Dim intTargetYears As Integer
                    Dim datStartKikan As Date       '開始月起算申請期間期間
                    Dim datLastKikan As Date        '期間終了計算申請期間
                    Dim datEndKikan As Date
                    Dim datApplyDay As Date
                    Dim datCompLast As Date
                    ' Unlike the first pass, there is no `IsDate` check here. A non-date
                    ' `APPLY_DAY` raises, and the `Catch` block ends the import.
                    datApplyDay = CDate(drBase2.Item("APPLY_DAY"))
                    intTargetYears = drBase2.Item("ZANKIKAN")
                    ' `ZANKIKAN` counts months including the application month, so an application
                    ' on 2024/04/01 with 24 gives a last month of 2026/03/01.
                    datLastKikan = DateAdd(DateInterval.Month, intTargetYears - 1, datApplyDay)

                    '受給資格台帳状態の計算処理

                    '申請期間の状態 "0":書換期間 
                    dtStateRtn = clsCalcCommon.funcMakeJKSDaityoState(datApplyDay, datLastKikan, "0")

                    ' The state table is a year-keyed hashtable of months 1–12. Months from the
                    ' application to the last month are first marked "0", then overlaid with "1"
                    ' from the application through `datCompLast`, which `funcCompEndKikan` derives
                    ' from the last month and the period end.
                    datStartKikan = CDate(clsCommon.funcStartKikan(CDate(drBase2.Item("APPLY_DAY"))))
                    datEndKikan = CDate(clsCommon.funcEndKikan(CDate(drBase2.Item("APPLY_DAY"))))
                    datCompLast = clsCommon.funcCompEndKikan(datLastKikan, datEndKikan)
                    dtStateRtn = clsCalcCommon.funcModJKSDaityoState(datApplyDay, datCompLast, "1", dtStateRtn)

                    ' Kasan is built per year over the period from `funcStartKikan` to
                    ' `funcEndKikan`, using the income row's `KASAN_KBN`.
                    dtKasan = clsCalcCommon.funcMakeJKSDaityoKasan(datStartKikan, datEndKikan, CStr(drIncomeBase(0).Item("KASAN_KBN")))

                    'グループ情報計算
                    Dim decFees As Decimal
                    Dim decReduce As Decimal

                    Dim decCreditUnitFees As Decimal
                    Dim decCreditReduce As Decimal
                    Dim decGendoFees As Decimal
                    Dim dtGroup As DataTable
                    Dim decFeesPainShir As Decimal
                    Dim decFeesPlanAdd As Decimal
                    Dim decFeesPainPay As Decimal

                    decCreditUnitFees = CDec(drBase2.Item("CREDIT_UNIT_FEES"))
                    decCreditReduce = CDec(drBase2.Item("CREDIT_REDUCE_FEES"))
                    decGendoFees = CDec(strGendogaku)

                    ' Unit and annual limits come from the first row of `drGendoMaster`. The
                    ' returned group table later replaces this student's CSV-derived group rows.
                    dtGroup = clsCalcCommon.funcCalcGroup(decCreditUnitFees, decCreditReduce,
                                                          CDec(drGendoMaster(0).Item("UNIT_GENDO").ToString),
                                                          CInt(drBase2.Item("ALL_UNITS")),
                                                          CInt(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), dstCalc.Tables(T_GROUP_INFO))

                    Dim dtUnits As DataTable
                    ' Units are calculated from the group result plus state and kasan, and the
                    ' detail rows are calculated from those units, so the two calls must run in
                    ' this order.
                    dtUnits = clsCalcCommon.funcCalcJKSDaityoUnits(dstData.Tables(T_JKSDAITYO_UNITS),
                                                                  dtGroup, dtStateRtn, dtStateOrg, dtKasan, datApplyDay, datLastKikan)

                    Dim dtDetail As DataTable
                    dtDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dstData.Tables(T_JKSDAITYO_DETAIL),
                                                                          dtUnits, dtStateRtn, dtStateOrg, dtKasan, datApplyDay, datLastKikan)

                    ' Selector 1 gives the fee and 2 gives the reduction, and 3–5 below give the
                    ' plan base, add and pay amounts, all read from the detail rows for the
                    ' application date.
                    decFees = clsCalcCommon.funcGetSikyuGetsugaku(datApplyDay, dtDetail, 1)
                    decReduce = clsCalcCommon.funcGetSikyuGetsugaku(datApplyDay, dtDetail, 2)

                    drBase2.Item("FEES") = decFees
                    drBase2.Item("REDUCE_AMOUNT") = decReduce

                    ' Plan amounts are calculated only when the unit fee is at least the reduction
                    ' fee. Otherwise all three are stored as 0.
                    If decCreditUnitFees >= decCreditReduce Then

                        decFeesPainShir = clsCalcCommon.funcGetSikyuGetsugaku(datApplyDay, dtDetail, 3)
                        drBase2.Item("PLAN_BASE_AMOUNT") = decFeesPainShir
                        decFeesPlanAdd = clsCalcCommon.funcGetSikyuGetsugaku(datApplyDay, dtDetail, 4)
                        drBase2.Item("PLAN_ADD_AMOUNT") = decFeesPlanAdd
                        decFeesPainPay = clsCalcCommon.funcGetSikyuGetsugaku(datApplyDay, dtDetail, 5)
                        drBase2.Item("PLAN_PAY_AMOUNT") = decFeesPainPay
                    Else
                        drBase2.Item("PLAN_BASE_AMOUNT") = 0
                        drBase2.Item("PLAN_ADD_AMOUNT") = 0
                        drBase2.Item("PLAN_PAY_AMOUNT") = 0
                    End If

                    drBase2.Item("CREDIT_FLAG") = "1"
                    drBase2.Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                    drBase2.Item("SCHOOL_ID") = clsDefine._strSchoolCode
                    drBase2.Item("START_DT") = drBase2.Item("APPLY_DAY")
                    drBase2.Item("CERTIFICATION_ID_FLG") = 1
                    drIncomeBase(0).Item("TARGET_YEAR") = clsDefine._intShoriNendo
                    ' `KIKAN_KBN` and `INCOME_KIKAN` are derived from `START_DT`, which was just
                    ' set to `APPLY_DAY`.
                    drIncomeBase(0).Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(CDate(drBase2.Item("START_DT")))
                    drIncomeBase(0).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(CDate(drBase2.Item("START_DT")))

                    Dim intCntColumn As Integer
                    intCntColumn = dtStateRtn.Count - 1

                    Dim intTargetYear As Integer
                    Dim intCntRow As Integer
                    Dim drYearBase As DataRow
                    ' Writes one state row per year key, copying the month entries 1–12 into
                    ' `JUKYU_STATE_1` to `JUKYU_STATE_12`.
                    For intCntRow = 0 To dtStateRtn.Keys.Count - 1
                        intTargetYear = dtStateRtn.Keys(intCntRow)
                        drYearBase = dstData.Tables(T_JKSDAITYO_STATE).NewRow
                        drYearBase.Item("TARGET_YEAR") = intTargetYear
                        For intCnt = 1 To 12
                            drYearBase.Item("JUKYU_STATE_" & intCnt.ToString) = dtStateRtn(intTargetYear)(intCnt)
                        Next
                        drYearBase.Item("CERTIFICATION_ID") = objCertificationId
                        drYearBase.Item("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(drYearBase)
                    Next

                    Dim drBaseKasan As DataRow
                    ' Writes one kasan row per year key in the same 1–12 month layout.
                    For intCntRow = 0 To dtKasan.Keys.Count - 1
                        intTargetYear = dtKasan.Keys(intCntRow)
                        drBaseKasan = dstData.Tables(T_JKSDAITYO_KASAN).NewRow
                        drBaseKasan.Item("TARGET_YEAR") = intTargetYear
                        For intCnt = 1 To 12
                            drBaseKasan.Item("KASAN_KBN_" & intCnt.ToString) = dtKasan(intTargetYear)(intCnt)
                        Next
                        drBaseKasan.Item("CERTIFICATION_ID") = objCertificationId
                        drBaseKasan.Item("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(drBaseKasan)
                    Next

                    ' Stamps the detail rows with this student's ids before `ImportRow` copies
                    ' them into the dataset table.
                    For intCntRow = 0 To dtDetail.Rows.Count - 1
                        dtDetail.Rows(intCntRow).Item("CERTIFICATION_ID") = objCertificationId
                        dtDetail.Rows(intCntRow).Item("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtDetail.Rows(intCntRow))
                    Next

                    'グループテーブル
                    Dim dr() As DataRow
                    ' Removes this student's CSV-derived group rows before the calculated ones are
                    ' imported.
                    dr = dstData.Tables(T_GROUP_INFO).Select("ROW_ID='" & objRowId.ToString & "'")
                    If dr.Length <> 0 Then
                        ' The loop runs backwards because deleting a row in the Added state
                        ' removes it from the collection at once, which would shift the indexes of
                        ' a forward loop.
                        Dim GID As String = dr(0).Item("ROW_ID")
                        '追加行削除
                        For intCnt = dstData.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                            If GID = dstData.Tables(T_GROUP_INFO).Rows(intCnt).Item("ROW_ID") Then
                                dstData.Tables(T_GROUP_INFO).Rows(intCnt).Delete()
                            End If
                        Next
                    End If
                    For intCntRow = 0 To dtGroup.Rows.Count - 1
                        dtGroup.Rows(intCntRow).Item("CERTIFICATION_ID") = objCertificationId
                        dstData.Tables(T_GROUP_INFO).ImportRow(dtGroup.Rows(intCntRow))
                    Next

                    For intCntRow = 0 To dtUnits.Rows.Count - 1
                        dtUnits.Rows(intCntRow).Item("CERTIFICATION_ID") = objCertificationId
                        dtUnits.Rows(intCntRow).Item("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_UNITS).ImportRow(dtUnits.Rows(intCntRow))
                    Next
                    Dim intRisyuKikan As Integer
                    intRisyuKikan = 0

                    ' `CREDIT_REGISTER_KIKAN` is taken from the detail rows. It is cleared again
                    ' in the third pass for students with no group rows.
                    intRisyuKikan = clsCommon.funcCalcRisyuuKikan(dtDetail)
                    drBase2.Item("CREDIT_REGISTER_KIKAN") = intRisyuKikan

                Next

                ' Third pass. It sums `CREDIT_REGISTER_UNITS` into `RUISEKI_UNITS` and `UNITS`
                ' into `CREDIT_REGISTER_UNITS`, so groups of 10 and 6 units give 16. A student
                ' with no groups gets both register fields blank.
                For intCntRowBase = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                    '単位換算を取得する　再作成する
                    Dim objRowId As Object
                    Dim intAddUnitsRet As Integer
                    Dim intAllUnits As Integer
                    Dim dr() As DataRow
                    Dim intKikan As Integer
                    objRowId = dstData.Tables(T_JKSDAITYO_BASE).Rows(intCntRowBase).Item("ROW_ID")
                    intAddUnitsRet = 0
                    intAllUnits = 0
                    intKikan = 0

                    dr = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)

                    For intCntCol = 0 To dr.Count - 1
                        intAddUnitsRet = intAddUnitsRet + dr(intCntCol).Item("CREDIT_REGISTER_UNITS")
                        intAllUnits = intAllUnits + dr(intCntCol).Item("UNITS")
                    Next
                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intCntRowBase).Item("RUISEKI_UNITS") = intAddUnitsRet

                    If dr.Count = 0 Then
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intCntRowBase).Item("CREDIT_REGISTER_UNITS") = ""
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intCntRowBase).Item("CREDIT_REGISTER_KIKAN") = ""
                    Else
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intCntRowBase).Item("CREDIT_REGISTER_UNITS") = intAllUnits
                    End If
                Next
                ' Marks every imported and calculated row as Unchanged, so later edits on the form
                ' start from this data as the baseline.
                dstData.AcceptChanges()
                '=========================================================================
                '●一覧セット
                Call setDataGridView()

                ' After the grid is refilled, buttons and grid parts are enabled. Column index 6
                ' is then frozen, which keeps columns 0–6 visible while scrolling horizontally.
                dgvRegister.ClearSelection()

                'ボタン表示フラグ　ON
                bDispFlg = True

                'ボタン表示制御
                Call setDisplayMode(bDispFlg)

                'グリッドのコントロールをする
                Call dispParts(True)

                '==============================================================
                '左の列を固定
                '==============================================================
                dgvRegister.Columns(6).Frozen = True

                'CSVファイルをバックアップする
                clsCsvCommon.funcRemoveFolderCSV(csvInFileName)

                ' Reached only when every calculation completed without raising, so a file whose
                ' import threw is not passed to `funcRemoveFolderCSV`.
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Else
                ' `MSG_005` receives the error count and message produced by `InputCSV`.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", intErrorCnt.ToString, strErrorMsg), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ' Rows added before an exception remain in `dstData`, because `AcceptChanges` and the
            ' grid refresh are skipped.
            Call clsCommon.subException(Me, ex)
        Finally

            'プログレス非表示
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]btnCsvIn_Click：終了")
        End Try

    End Sub
#End Region
End Class
