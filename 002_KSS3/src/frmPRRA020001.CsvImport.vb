' Reads the newest matching certification-application CSV and rebuilds the form's dataset from it,
' then recalculates each certificate's schedule and amounts and refreshes the screen. The import
' runs in three passes. The first pass turns each CSV record into either a certificate row with
' its income row, or a course-group row linked to a certificate by a shared ROW_ID. The second
' pass, per certificate, builds monthly state and addition tables through the shared calculation
' helpers and derives units, details and monthly amounts from them. The third pass totals group
' units onto each certificate before status is set, changes are accepted and the grid is redrawn.
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf


Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------
    '　内部処理用メソッド定義
    '------------------------------------------------------------

    '********************************************************************************
    '機能      : CSVよりデータセット
    '
    '引数      : なし
    '
    '返り値    : True  -> 正常
    '            False -> 異常
    '
    '機能説明  : CSVファイルを読んで内部テーブルに格納する
    '
    '備考      :
    '
    '更新履歴  : 2011.08.01  新規作成
    '            2016.04.18  複数ファイル対応
    '*********************************************************************************
    Private Function setCsv2DSet() As Boolean

        ' 取込結果を格納するテーブル
        Dim alList As New ArrayList
        Dim checkCvsMaillistItem As New ArrayList

        'CSVファイルの情報を格納する
        Dim strInFileName As String = "" 'CSVファイル名
        Dim rnt As Boolean

        Dim drData As DataRow
        Dim drGroupInfo As DataRow
        Dim drTarget As DataRow
        Dim drCertification As DataRow

        ' The result starts as True and is lowered to False only when the CSV read fails or an
        ' exception is caught.
        setCsv2DSet = True

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]setCsv2DSet：開始", Nothing)

            ' CSV files are looked for in a fixed subfolder of the configured input folder.
            Dim MyDir As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請")


            ' Only the first 15 characters of the generated name are kept, as a prefix. A wildcard
            ' and a fixed suffix are added, so any file sharing that prefix can match, and the
            ' latest match in the folder is the one imported.
            clsCsvCommon.funcMakeCSVFileName(strInFileName)
            strInFileName = strInFileName.Substring(0, 15) & "*_A-1-2.csv"
            strInFileName = clsCommon.getLatestFilePath(MyDir, strInFileName)

            ' The reader fills alList with one object per CSV line. Item 0 holds header values,
            ' items 1 and 2 are passed to the school updates near the end, and records start at
            ' item 3.
            rnt = clsCsvCommon.InputCSV(4, strInFileName, alList, 0, "")

            If rnt = True Then
                ' Grid rows and all seven working tables are cleared only after a successful read,
                ' so an import replaces the previous data instead of appending to it. A failed
                ' read leaves the previous data untouched.
                dgvRegister.Rows.Clear()

                ' alList holds plain objects, so these members are resolved at run time. A missing
                ' member raises an exception, which the Catch turns into False.
                strInCsvName = alList.Item(0).strCSVFileName 'CSVファイル名
                dtpSinseibi = alList.Item(0).strCerDay '申請年月日
                iSinseiNo = alList.Item(0).strSinSeiKai '申請回
                iModifyNo = alList.Item(0).strSyuuseiKai '再申請回
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()

                ' RowId is the shared key that ties together the base, income, group, state,
                ' addition, detail and units rows of one certificate. Resetting it makes the first
                ' certificate ROW_ID 1.
                RowId = 0
                ' Starting at index 3 skips the three header items. With three or fewer items the
                ' loop body never runs.
                For intIdx As Integer = 3 To alList.Count - 1

                    ' New rows for all three tables are created for each record, but only the ones
                    ' matching the record's kind are added below.
                    drCertification = dstData.Tables(T_JKSDAITYO_BASE).NewRow

                    drData = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

                    drGroupInfo = dstData.Tables(T_GROUP_INFO).NewRow

                    Dim strNinteiNo As String
                    strNinteiNo = alList.Item(intIdx).strNinteiNo

                    ' The lookup runs before this record's own row is added. It therefore finds
                    ' only certificate rows added by earlier records with the same ID.
                    Dim blnNewCertificate As Boolean = False
                    'グループIDからCertificationId取得
                    Dim drSameCertification As DataRow() = dstData.Tables(T_JKSDAITYO_BASE).Select("CERTIFICATION_ID = '" & strNinteiNo & "'")

                    If drSameCertification.Count = 0 Then
                        '一覧に無かった場合
                        blnNewCertificate = True
                    End If


                    ' A record with a non-empty unified registration number is a certificate
                    ' record; any other record is a course-group line belonging to a certificate.
                    If alList.Item(intIdx).strToosiNo <> "" Then

                        '認定データ
                        drCertification.Item("CERTIFICATION_ID") = strNinteiNo       '認定ID
                        drCertification.Item("REGISTER_ID") = alList.Item(intIdx).strToosiNo                   '統一登録No
                        drCertification.Item("NAME") = alList.Item(intIdx).strName
                        drCertification.Item("NAME_KANA") = alList.Item(intIdx).strKana
                        'CERTIFICATE_STATUSは加算区分0の時2、加算区分1の時99
                        If alList.Item(intIdx).strKasanKubun = "1" Then
                            drCertification.Item("CERTIFICATE_STATUS") = "99"
                        Else
                            drCertification.Item("CERTIFICATE_STATUS") = "2"
                        End If
                        If alList.Item(intIdx).strShinseiShinaiHito = "1" Then
                            drCertification.Item("CERTIFICATE_STATUS") = "99"
                        End If
                        drCertification.Item("REASON") = ""
                        drCertification.Item("BIRTHDAY") = alList.Item(intIdx).strBirthDay
                        drCertification.Item("ADDRESS") = alList.Item(intIdx).strAddress  '住所
                        drCertification.Item("COURSE") = alList.Item(intIdx).strKatei  '課程（学科又は専攻科）
                        drCertification.Item("APPLY_DAY") = alList.Item(intIdx).strStartDay  '許可証交付日
                        drCertification.Item("CREDIT_UNIT_FEES") = alList.Item(intIdx).strJugyou
                        drCertification.Item("CREDIT_REDUCE_FEES") = alList.Item(intIdx).strGenmengaku
                        drCertification.Item("CREDIT_REGISTER_UNITS") = alList.Item(intIdx).strTourokutani
                        drCertification.Item("PLAN_PAY_AMOUNT") = alList.Item(intIdx).strSikyuugaku  '支給額
                        drCertification.Item("ZANKIKAN") = alList.Item(intIdx).strSikyuuGendo

                        drCertification.Item("ALL_UNITS") = alList.Item(intIdx).strGendoTaniAll  '全科目の履修を終えるために必要な単位数
                        drCertification.Item("BIKOU") = alList.Item(intIdx).strBikou  '備考

                        '入力カラムデータ（T_JKSDAITYO_SYUNYU）
                        drData.Item("CERTIFICATION_ID") = strNinteiNo
                        drData.Item("SHINSEI_SHINAI_FLG") = alList.Item(intIdx).strShinseiShinaiHito
                        drData.Item("GUARDIAN_1_KAKUNIN") = alList.Item(intIdx).strShotokuKakuninP1
                        drData.Item("GUARDIAN_1_INCOME") = alList.Item(intIdx).strShotokuP1
                        drData.Item("GUARDIAN_1_INCOME_2") = alList.Item(intIdx).strShotokuP1_2
                        drData.Item("GUARDIAN_2_KAKUNIN") = alList.Item(intIdx).strShotokuKakuninP2
                        drData.Item("GUARDIAN_2_INCOME") = alList.Item(intIdx).strShotokuP2
                        drData.Item("GUARDIAN_2_INCOME_2") = alList.Item(intIdx).strShotokuP2_2
                        drData.Item("KASAN_KBN") = alList.Item(intIdx).strKasanKubun

                        ' RowId is incremented only for certificate records. Group records that
                        ' follow reuse the current value.
                        RowId = RowId + 1
                        drCertification.Item("ROW_ID") = RowId
                        drData.Item("ROW_ID") = RowId
                        drData.Item("CERTIFICATION_ID") = strNinteiNo

                        If alList.Item(intIdx).strShinseiShinaiHito <> "1" Then '該当の場合

                            ' The income-limit check is keyed by a management start month. It is
                            ' the apply day as yyyyMM when that is a valid date, otherwise the
                            ' processing year followed by "04".
                            Dim strManageStartMonth As String = String.Empty
                            If (String.IsNullOrEmpty(drCertification.Item("APPLY_DAY").ToString) = False) AndAlso
                               (IsDate(drCertification.Item("APPLY_DAY").ToString)) Then
                                Dim dtmDaichoStart As DateTime = drCertification.Item("APPLY_DAY").ToString
                                strManageStartMonth = dtmDaichoStart.ToString("yyyyMM")
                            Else
                                strManageStartMonth = clsDefine._intShoriNendo.ToString + "04"
                            End If

                            Dim alIncomeDat As ArrayList
                            ' The returned list holds the four recalculated guardian income
                            ' figures at positions 0 to 3, which overwrite the imported values.
                            ' Position 4 holds an addition class that is compared with the
                            ' imported one.
                            alIncomeDat = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, _
                                                                         clsDefine._strSchoolCource, _
                                                                         strManageStartMonth, _
                                                                         CStr(drData.Item("GUARDIAN_1_KAKUNIN")), _
                                                                         drData.Item("GUARDIAN_1_INCOME"), _
                                                                         drData.Item("GUARDIAN_1_INCOME_2"), _
                                                                         CStr(drData.Item("GUARDIAN_2_KAKUNIN")), _
                                                                         drData.Item("GUARDIAN_2_INCOME"), _
                                                                         drData.Item("GUARDIAN_2_INCOME_2"), _
                                                                         "1")

                            drData.Item("GUARDIAN_1_INCOME") = alIncomeDat(0).ToString
                            drData.Item("GUARDIAN_1_INCOME_2") = alIncomeDat(1).ToString
                            drData.Item("GUARDIAN_2_INCOME") = alIncomeDat(2).ToString
                            drData.Item("GUARDIAN_2_INCOME_2") = alIncomeDat(3).ToString

                            ' A matching addition class gives STATUS 1; a mismatch gives STATUS 3.
                            If drData.Item("KASAN_KBN") = alIncomeDat(4).ToString Then
                                drCertification.Item("STATUS") = 1
                            Else
                                drCertification.Item("STATUS") = 3
                            End If

                            If drData.Item("GUARDIAN_1_KAKUNIN") = "3" _
                            Or drData.Item("GUARDIAN_2_KAKUNIN") = "3" Then
                                drCertification.Item("CERTIFICATE_STATUS") = "99"
                            End If
                        Else
                            '非該当の場合（要件を満たさない場合）
                            drCertification.Item("STATUS") = 1
                            drCertification.Item("CERTIFICATE_STATUS") = "99" '支給事由非該当
                        End If


                        ' Only one reason is recorded, chosen in a fixed order: not applying
                        ' first, then income limit through addition class "1", then a guardian
                        ' check of "3". A "99" that fits none of these keeps the empty reason set
                        ' earlier.
                        If drCertification.Item("CERTIFICATE_STATUS").ToString = "99" Then
                            If drData.Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                                drCertification.Item("REASON") = clsDefine._strFuninteiRiyuShinseiNashi
                            ElseIf drData.Item("KASAN_KBN").ToString = "1" Then
                                drCertification.Item("REASON") = clsDefine._strFuninteiRiyuSyotokuSeigen
                            ElseIf drData.Item("GUARDIAN_1_KAKUNIN").ToString = "3" _
                            Or drData.Item("GUARDIAN_2_KAKUNIN").ToString = "3" Then
                                drCertification.Item("REASON") = clsDefine._strFuninteiRiyuSyoruiFubi  '理由
                            End If
                        End If

                        dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(drCertification)
                        dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(drData)
                    Else
                        ' A group row carries no name of its own and is attached to a certificate
                        ' only through ROW_ID.
                        drGroupInfo.Item("CERTIFICATION_ID") = strNinteiNo
                        drGroupInfo.Item("GROUP_NAME") = alList.Item(intIdx).strGroupName  '科目群名
                        drGroupInfo.Item("UNITS") = alList.Item(intIdx).strTanni  '履修単位数
                        drGroupInfo.Item("START_YM") = alList.Item(intIdx).strGroupStartYears  '開始年月
                        drGroupInfo.Item("REGISTER_KIKAN") = alList.Item(intIdx).strRishuuKikan
                        drGroupInfo.Item("BIKOU") = alList.Item(intIdx).strGroupBikou  '備考
                        ' When the certificate ID is not yet in the base table, the group takes
                        ' the ROW_ID of the most recent certificate record. Otherwise it joins the
                        ' existing row with that ID.
                        If blnNewCertificate Then
                            'JKS_DAITYOがNewの場合
                            drGroupInfo.Item("ROW_ID") = RowId
                        Else
                            drGroupInfo.Item("ROW_ID") = drSameCertification(0).Item("ROW_ID")
                        End If
                        dstData.Tables(T_GROUP_INFO).Rows.Add(drGroupInfo)
                    End If
                Next

                Dim alState As Hashtable
                Dim alBuka As Hashtable
                Dim alKasan As Hashtable
                Dim decBuka As Decimal
                Dim decPlanPayAmount As Decimal
                Dim decGendo As Decimal
                Dim decBukaBase As Decimal
                Dim decBukaAdd As Decimal
                Dim decPlanReduceAmount As Decimal
                Dim decReduceAmount As Decimal

                Dim dtmStatusEnd As DateTime
                Dim dtmKikan As DateTime
                Dim intZan As Integer
                Dim dtmKikanTo As DateTime
                Dim dtmApplyDay As DateTime
                Dim dtmStatusStart As DateTime
                Dim intRisyuKikan As Integer
                Dim intTargetYear As Integer
                Dim intLoop As Integer
                Dim certificationid As Object

                Dim dtbGroup As DataTable
                Dim dtbCalcUnits As DataTable
                Dim dtbCalcDetail As DataTable

                ' Second pass: each certificate is calculated on its own, and its generated state,
                ' addition, detail, group and units rows are added to the shared tables.
                For Each drBase As DataRow In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    Dim objRowId As Object
                    objRowId = drBase("ROW_ID")
                    certificationid = drBase("CERTIFICATION_ID")

                    ' Every base row was added together with exactly one income row under the same
                    ' ROW_ID. drTargetList(0) therefore exists for each base row.
                    Dim drTargetList() As DataRow = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = " & objRowId)


                    ' The dataset copy has its group table emptied and refilled with only this
                    ' certificate's groups. The group calculation then sees those groups alone,
                    ' while the shared tables keep every certificate's groups.
                    Dim dstTmp As DataSet = dstData.Copy

                    dstTmp.Tables(T_GROUP_INFO).Clear()

                    Dim drGroupList() As DataRow = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)

                    For intIdx As Integer = 0 To drGroupList.Length - 1
                        dstTmp.Tables(T_GROUP_INFO).ImportRow(drGroupList(intIdx))
                    Next

                    '状態、加算、部課
                    alBuka = New Hashtable

                    ' APPLY_DAY and ZANKIKAN must convert to a date and an integer. An empty or
                    ' malformed value throws here and ends the import through the Catch.
                    dtmApplyDay = CType(drBase("APPLY_DAY"), Date)

                    intZan = CInt(drBase("ZANKIKAN"))

                    ' The state end is the last month of the remaining period, counted
                    ' inclusively. For example, ZANKIKAN 12 gives the month 11 months after the
                    ' apply day, which is 12 months in all.
                    dtmStatusEnd = DateAdd(DateInterval.Month, intZan - 1, dtmApplyDay)

                    ' State is first built as "0" over the whole remaining period. The span from
                    ' the apply day to dtmKikan is then overwritten with "2" or "99" according to
                    ' the certificate status.
                    alState = clsCalcCommon.funcMakeJKSDaityoState(dtmApplyDay, dtmStatusEnd, "0")

                    dtmStatusStart = CDate(clsCommon.funcStartKikan(drBase("APPLY_DAY")))
                    dtmKikanTo = CDate(clsCommon.funcEndKikan(drBase("APPLY_DAY")))

                    ' dtmKikan is derived by a helper from the state end and the period end, so
                    ' the status is written only up to that date.
                    dtmKikan = clsCommon.funcCompEndKikan(dtmStatusEnd, dtmKikanTo)

                    If drBase("CERTIFICATE_STATUS") = "2" Then
                        alState = clsCalcCommon.funcModJKSDaityoState(dtmApplyDay, dtmKikan, "2", alState)
                    Else
                        alState = clsCalcCommon.funcModJKSDaityoState(dtmApplyDay, dtmKikan, "99", alState)
                    End If

                    '加算
                    alKasan = clsCalcCommon.funcMakeJKSDaityoKasan(dtmStatusStart, dtmKikanTo, drTargetList(0)("KASAN_KBN"))

                    decPlanPayAmount = CType(drBase("CREDIT_UNIT_FEES"), Decimal)
                    decPlanReduceAmount = CType(drBase("CREDIT_REDUCE_FEES"), Decimal)
                    decGendo = CDec(strGendogaku)
                    ' Group amounts come from the unit fee, the reduction, the total units needed,
                    ' and the per-unit and yearly-unit limits. Those limits are taken from the
                    ' first row of drGendoMaster, so that table must hold at least one row.
                    dtbGroup = clsCalcCommon.funcCalcGroup(decPlanPayAmount, _
                                                 decPlanReduceAmount, _
                                                 CDec(drGendoMaster(0).Item("UNIT_GENDO").ToString), _
                                                 CType(drBase("ALL_UNITS"), Integer), _
                                                 CInt(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), _
                                                 dstTmp.Tables(T_GROUP_INFO))

                    ' The order matters: units depend on the groups and the monthly tables,
                    ' details depend on units, and every amount below is read from the details.
                    ' alBuka is passed as a new empty table.
                    dtbCalcUnits = clsCalcCommon.funcCalcJKSDaityoUnits(dstData.Tables(T_JKSDAITYO_UNITS), dtbGroup, _
                                                                        alState, _
                                                                        alBuka, _
                                                                        alKasan, _
                                                                        dtmApplyDay, dtmStatusEnd)

                    dtbCalcDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dstData.Tables(T_JKSDAITYO_DETAIL), dtbCalcUnits, alState, alBuka, alKasan, dtmApplyDay, dtmStatusEnd)

                    ' The same helper is called with selectors 1 to 5 to read the different
                    ' monthly amounts out of the detail table for the apply-day month.
                    decBuka = clsCalcCommon.funcGetSikyuGetsugaku(dtmApplyDay, dtbCalcDetail, 1)
                    decReduceAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmApplyDay, dtbCalcDetail, 2)

                    drBase("FEES") = decBuka
                    drBase("REDUCE_AMOUNT") = decReduceAmount
                    ' If the unit fee is below the reduction amount, for example 5000 against
                    ' 6000, the base, added and planned amounts are all stored as 0 and the helper
                    ' is not called for them.
                    If decPlanPayAmount >= decPlanReduceAmount Then
                        decBukaBase = clsCalcCommon.funcGetSikyuGetsugaku(dtmApplyDay, dtbCalcDetail, 3)
                        drBase("PLAN_BASE_AMOUNT") = decBukaBase

                        decBukaAdd = clsCalcCommon.funcGetSikyuGetsugaku(dtmApplyDay, dtbCalcDetail, 4)
                        drBase("PLAN_ADD_AMOUNT") = decBukaAdd

                        decPlanPayAmount = clsCalcCommon.funcGetSikyuGetsugaku(dtmApplyDay, dtbCalcDetail, 5)
                        drBase("PLAN_PAY_AMOUNT") = decPlanPayAmount
                    Else
                        drBase("PLAN_BASE_AMOUNT") = 0
                        drBase("PLAN_ADD_AMOUNT") = 0
                        drBase("PLAN_PAY_AMOUNT") = 0
                    End If

                    ' Fixed markers are written for every imported certificate, and the start date
                    ' is copied from the apply day.
                    drBase("CREDIT_FLAG") = "1"
                    drBase("SCHOOL_SYU") = clsDefine._strSchoolShu
                    drBase("SCHOOL_ID") = clsDefine._strSchoolCode
                    drBase("START_DT") = drBase("APPLY_DAY")
                    drBase("CERTIFICATION_ID_FLG") = 0

                    ' The income row receives the processing year and the period and income-period
                    ' codes derived from the start date.
                    drTargetList(0)("TARGET_YEAR") = clsDefine._intShoriNendo
                    drTargetList(0)("KIKAN_KBN") = clsCommon.funcGetKikanKbn(CDate(drBase("START_DT")))
                    drTargetList(0)("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(CDate(drBase("START_DT")))

                    ' The state table is keyed by year, with each value indexed by month 1 to 12.
                    ' One STATE row is written per year. Hashtable key order is not defined, so
                    ' the years are added in no set order.
                    For intLoop = 0 To alState.Keys.Count - 1
                        intTargetYear = CInt(alState.Keys(intLoop))
                        drTarget = dstData.Tables(T_JKSDAITYO_STATE).NewRow
                        drTarget("TARGET_YEAR") = intTargetYear
                        For intMonth As Integer = 1 To 12
                            drTarget("JUKYU_STATE_" & intMonth.ToString) = alState(intTargetYear)(intMonth)
                        Next
                        drTarget("CERTIFICATION_ID") = certificationid
                        drTarget("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(drTarget)
                    Next

                    ' The addition table is written the same way, as one row per year with twelve
                    ' monthly columns.
                    For intLoop = 0 To alKasan.Keys.Count - 1
                        intTargetYear = CInt(alKasan.Keys(intLoop))
                        drTarget = dstData.Tables(T_JKSDAITYO_KASAN).NewRow
                        drTarget("TARGET_YEAR") = intTargetYear
                        For intMonth As Integer = 1 To 12
                            drTarget("KASAN_KBN_" & intMonth.ToString) = alKasan(intTargetYear)(intMonth)
                        Next
                        drTarget("CERTIFICATION_ID") = certificationid
                        drTarget("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(drTarget)
                    Next

                    'Detail
                    For intLoop = 0 To dtbCalcDetail.Rows.Count - 1
                        ' Calculated detail rows are stamped with this certificate's ID and ROW_ID
                        ' before being copied into the shared table, so they can be selected per
                        ' certificate later.
                        dtbCalcDetail.Rows(intLoop)("CERTIFICATION_ID") = certificationid
                        dtbCalcDetail.Rows(intLoop)("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtbCalcDetail.Rows(intLoop))
                    Next

                    ' When the certificate has imported groups, those rows are replaced by the
                    ' calculated groups. Every group row under the ROW_ID of the first match is
                    ' removed, and dtbGroup is then added.
                    Dim drGroups() As DataRow = dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID='" & certificationid.ToString & "'")

                    If drGroups.Length <> 0 Then
                        Dim Cert_ID As String = drGroups(0).Item("ROW_ID")
                        ' The loop runs backwards because rows added since the last AcceptChanges
                        ' leave the collection as soon as they are deleted. A forward loop would
                        ' skip rows.
                        For intLoop = dstData.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                            '履歴データが新しいものに今回の処理が吸収されることを表す
                            If Cert_ID = dstData.Tables(T_GROUP_INFO).Rows(intLoop).Item("ROW_ID") Then
                                dstData.Tables(T_GROUP_INFO).Rows(intLoop).Delete()
                            End If
                        Next

                        For intLoop = 0 To dtbGroup.Rows.Count - 1
                            dstData.Tables(T_GROUP_INFO).ImportRow(dtbGroup.Rows(intLoop))
                        Next
                    End If

                    ' Units rows are stamped and copied in the same way as the detail rows.
                    For intLoop = 0 To dtbCalcUnits.Rows.Count - 1
                        dtbCalcUnits.Rows(intLoop)("CERTIFICATION_ID") = certificationid
                        dtbCalcUnits.Rows(intLoop)("ROW_ID") = objRowId
                        dstData.Tables(T_JKSDAITYO_UNITS).ImportRow(dtbCalcUnits.Rows(intLoop))
                    Next
                    intRisyuKikan = 0
                    ' The registration period is worked out from this certificate's detail rows.
                    intRisyuKikan = clsCommon.funcCalcRisyuuKikan(dtbCalcDetail)
                    drBase("CREDIT_REGISTER_KIKAN") = intRisyuKikan


                Next

                ' Third pass: totals are summed from the group rows now in the table, which
                ' include the calculated groups added above.
                For intIdx As Integer = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                    Dim objRowId As Object
                    objRowId = dstData.Tables(T_JKSDAITYO_BASE).Rows(intIdx).Item("ROW_ID")
                    Dim intRuiSekiUnit As Integer = 0
                    Dim intGroupUnit As Integer = 0
                    Dim intGroupKikan As Integer = 0

                    Dim drGroups() As DataRow = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowId)
                    For intIdx2 As Integer = 0 To drGroups.Count - 1
                        ' For example, two groups with UNITS 10 and 6 give CREDIT_REGISTER_UNITS
                        ' 16. RUISEKI_UNITS is the sum of their CREDIT_REGISTER_UNITS values.
                        intRuiSekiUnit += drGroups(intIdx2).Item("CREDIT_REGISTER_UNITS")
                        intGroupUnit += drGroups(intIdx2).Item("UNITS")
                    Next

                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intIdx).Item("RUISEKI_UNITS") = intRuiSekiUnit

                    ' A certificate without groups gets blank unit and period values, and its
                    ' RUISEKI_UNITS is 0.
                    If drGroups.Count = 0 Then
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intIdx).Item("CREDIT_REGISTER_UNITS") = ""  '単位制年次毎登録数
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intIdx).Item("CREDIT_REGISTER_KIKAN") = ""
                    Else
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intIdx).Item("CREDIT_REGISTER_UNITS") = intGroupUnit '単位制年次毎登録数
                    End If

                Next

                'CERTIFICATION_STATUSの更新を行う
                setStatus()

                ' AcceptChanges marks every imported and calculated row as unchanged. Later edits
                ' are then tracked against this state, and rows deleted above are removed for
                ' good.
                dstData.AcceptChanges()

                ' Items 1 and 2 of the CSV list are applied to the school-related data.
                UpdateSclSettisya(alList(1))
                UpdateSchool(alList(2))

                '一覧の再表示
                setDataGridView()

                ' The display refresh and the removal of the CSV file happen only on the
                ' successful path. After a failure the file stays in place for another attempt.
                dgvRegister.ClearSelection()
                bDispFlg = False
                Call dispParts(True)
                clsCsvCommon.funcRemoveFolderCSV(strInFileName)
            Else
                'データセット処理が失敗した場合はFALSEに設定
                setCsv2DSet = False
            End If

        Catch ex As Exception
            ' Any exception is logged and turned into False. Tables cleared or partly filled
            ' before the failure remain as they are.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
            setCsv2DSet = False
        Finally
            ' The end trace is logged whatever the outcome, including after an exception.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA020001][支給資格審査（単位制）画面]setCsv2DSet：終了", Nothing)
        End Try

    End Function

End Class
