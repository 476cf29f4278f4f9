' Imports the latest A-5-2 certification-result CSV into the unit-system certification screen and
' rebuilds every working table in dstData from it. After the user confirms, the handler finds the
' newest matching file and parses it with clsCsvCommon.InputCSV. Person records and the group
' records that follow each person are linked by a shared ROW_ID counter. A second pass computes
' each person's monthly state, addition category, units and detail tables and payment amounts
' through clsCalcCommon. A third pass totals each person's group units, and then the grid is
' refreshed and the file is handed to funcRemoveFolderCSV.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports GrapeCity.ActiveReports         'データ帳票関連クラスの使用宣言
Imports GrapeCity.ActiveReports.Export  'データ帳票関連クラスの使用宣言
Imports System.Configuration            'アプリケーション構成ファイル関連クラスの使用宣言

Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

#Region "イベント"
    ''' <summary>
    ''' CSV入力クリック
    ''' </summary>
    ''' <param name="sender">イベント発生呼び出し元</param>
    ''' <param name="e">イベントデータを格納するオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnCsvIn.Click
        ' Format number passed to InputCSV; the file search pattern below also hard-codes the
        ' A-5-2 suffix, so the two must change together.
        Const CSV_FILE_NO As Integer = 5 'A-5-2「個人単位資格認定情報」

        Dim CsvFolderPath As String = Nothing         'CSV出力フォルダパス
        Dim CsvFile As String = Nothing               'CSVファイル
        Dim result As Boolean = False               '処理結果
        Dim strKasanName As String = Nothing        '加算ファイル名
        Dim FileNo As String = Nothing
        Dim list As ArrayList = Nothing
        Dim arr As ArrayList = Nothing
        Dim strTargetFormNm As String = "資格認定結果(単位制)"

        Dim udtNew As DataRow                                   'データセット　行
        Dim udtNewSyunyu As DataRow                                   'データセット　行
        Dim udtGroup As DataRow
        Dim i As Integer
        Dim strNinteiNo As String
        Dim objRowID As Object
        Dim strStartDate As String
        Dim drBase As DataRow
        Dim CsvDataRows As DataRow()
        Dim udrTmp As DataTable
        Dim drGroups As DataRow()
        Dim dtDetailTemp As Hashtable
        Dim drModState As DataRow
        Dim objNinteiNo As Object
        Dim dtmKikanEnd As Date
        Dim strJuyouID As String
        Dim strKasanKbn As String
        Dim decTuki As Decimal              '月別金額
        Dim decPay As Decimal               '支給基準額
        Dim decReduce As Decimal
        Dim intKarikeikaTukisuu As Integer
        Dim dstTmp As DataSet
        Dim dtmHakkouYM As Date
        Dim dtmKaisi As Date
        Dim dtmKaisiDaityoKikan As Date
        Dim dtmSyuuryouDaityoKikan As Date
        Dim dtmKaisiKasanKikan As Date
        Dim dtmSyuuryouKasanKikan As Date
        Dim drModKasan As DataRow
        Dim decJyugyouryoU As Decimal
        Dim decGengakuU As Decimal
        Dim decTantoGendo As Decimal
        Dim dtDaityoUnits As DataTable
        Dim dtDaityoDetail As DataTable
        Dim dtmEndDate As Date
        Dim decJyugyouryo As Decimal        '授業料
        Dim decGengaku As Decimal           '減額
        Dim intKarikeikanen As Integer      '仮計画年度
        Dim dtmKanryouDate As Date          '加算開始期間
        Dim dtmKaisiDate As Date            '加算完了期間
        Dim dtmStartDate As Date            '国給支給対象期間開始月
        Dim dtmEndKikan As Date             '国給支給対象期間終了月
        Dim dtmModEndDate As Date           '国給支給対象期間終了日
        Dim dtmCompEndKikan As Date         '国給比較値
        Dim intRow As Integer               'ループ用
        Dim intK As Integer
        Dim arrGroupRows As DataRow()
        Dim iReturn As Integer              '処理結果（0：成功、1：失敗）
        Dim dstDeleteGroup As DataSet
        Dim strRowID As String
        Dim intJ As Integer
        Dim dtmKasanKikanStart As Date
        Dim dtmKasanKikanEnd As Date
        Dim objDetailNendo As Object
        Dim objSikyuuGetsugaku As Object
        Dim objReduceAmount As Object
        Dim drBasePl As DataRow
        Dim objPlKomoku As Object
        Dim drInsertState As DataRow
        Dim drInsertKasan As DataRow
        Dim intJ2 As Integer
        Dim intJ21 As Integer
        Dim intJ22 As Integer
        Dim intJ23 As Integer
        Dim intKeyStateNendo As Integer
        Dim intKeyKasanNendo As Integer
        Dim drImports As DataRow()
        Dim intDelRow As Integer
        Dim intImpRow As Integer
        Dim intKeta As Integer
        Dim objRowIDNenkan As Object

        ' Every exit path, including the early Returns, runs the Finally block, so the progress
        ' bar is always hidden and the end trace is always logged.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001]" & "[資格認定通知確認(単位制)]" & "btnCsvIn_Click：開始", Nothing)
            '処理中です。しばらくお待ち下さい・・・・
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'CSV入力を行います。よろしいですか？
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                ' Cancelling returns before any table is touched, so the data already on screen
                ' survives.
                Return
            Else
                ' All seven working tables and the grid are emptied as soon as the user confirms,
                ' before the file is located, so a missing folder or file leaves the screen empty.
                dgvRegister.Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
            End If

            'フォルダ初期化
            result = False

            '対象ファイル一覧を該当ディレクトリより取得する
            CsvFolderPath = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "02_資格認定結果")
            ' Both the source folder and its 99_取込済みCSV subfolder must pass funcCheckFolder; if
            ' either fails the handler ends without reading anything.
            If Not clsCommon.funcCheckFolder(CsvFolderPath) Then
                Return
            End If
            If Not clsCommon.funcCheckFolder(System.IO.Path.Combine(CsvFolderPath, "99_取込済みCSV")) Then
                Return
            End If

            ' CsvFile starts as Nothing, so the Substring below depends on this call filling it
            ' with at least 15 characters; otherwise Substring throws and the Catch block handles
            ' it.
            clsCsvCommon.funcMakeCSVFileName(CsvFile)

            ' Keeps the first 15 characters as a prefix and wildcards the rest, e.g. a generated
            ' name beginning "ABCDEFGHIJKLMNO" becomes the pattern "ABCDEFGHIJKLMNO*_A-5-2.csv".
            CsvFile = CsvFile.Substring(0, 15) & "*_" & "A-5-2" & ".csv"
            ' getLatestFilePath chooses one file among the matches; the File.Exists check that
            ' follows covers the case where nothing matched.
            CsvFile = clsCommon.getLatestFilePath(CsvFolderPath, CsvFile)

            ' The tables were already emptied, so the decide and print buttons are hidden to keep
            ' them from acting on an empty data set.
            If Not File.Exists(CsvFile) Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1) '取込可能な資格認定結果が存在しません。
                btnDecide.Hide()
                btnPrint.Hide()
                Return
            End If

            CsvName = geFileName(CsvFile)

            'CSV取込
            list = New ArrayList()
            Dim intErrLine As Integer = 0
            Dim strErrMsg As String = ""
            ' On success list holds a header at index 0 and one record per data line after it;
            ' intErrLine and strErrMsg are not read afterwards.
            result = clsCsvCommon.InputCSV(CSV_FILE_NO, CsvFile, list, intErrLine, strErrMsg)
            If result Then
                ' Index 0 is the header record; its file name, notice date, application round and
                ' modification round go into form-level fields through late binding, which Option
                ' Strict Off allows on ArrayList items.
                strInCsvName = list.Item(0).strCSVFileName
                dtpTuutibi = list.Item(0).strCerDay '通知日
                iSinseiNo = list.Item(0).strSinSeiKai '申請回
                iModifyNo = list.Item(0).strSyuuseiKai '修正回

                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_GROUP_INFO).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_UNITS).Rows.Clear()
                ' RowId restarts at 0, so person ROW_IDs run 1, 2, 3 within each import.
                RowId = 0
                ' Starts at 1 to skip the header. A non-empty name marks a person record, and an
                ' empty name marks a group record of the most recent person. Example: P, G, G, P,
                ' G gives ROW_IDs 1, 1, 1, 2, 2, while a group record before any person gets
                ' ROW_ID 0.
                For i = 1 To list.Count - 1
                    udtNew = dstData.Tables(T_JKSDAITYO_BASE).NewRow
                    udtNewSyunyu = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow
                    udtGroup = dstData.Tables(T_GROUP_INFO).NewRow
                    ' Read before the branch because both person and group rows store the
                    ' certification number.
                    strNinteiNo = list.Item(i).strNinteiNo
                    If list.Item(i).strName <> "" Then
                        udtNew.Item("CERTIFICATION_ID") = list.Item(i).strNinteiNo
                        udtNew.Item("NAME") = list.Item(i).strName
                        udtNew.Item("NAME_KANA") = list.Item(i).strKana
                        udtNew.Item("CERTIFICATE_STATUS") = list.Item(i).strKahi
                        udtNew.Item("REASON") = list.Item(i).strKahiRiyuu
                        udtNew.Item("CBUNSYO_NO_OK") = list.Item(i).strBunshoBangou
                        udtNew.Item("BIRTHDAY") = list.Item(i).strBirthDay
                        udtNew.Item("ADDRESS") = list.Item(i).strAddress
                        udtNew.Item("COURSE") = list.Item(i).strKatei
                        udtNew.Item("APPLY_DAY") = list.Item(i).strStartDay
                        udtNew.Item("CREDIT_UNIT_FEES") = list.Item(i).strJugyou
                        udtNew.Item("CREDIT_REDUCE_FEES") = list.Item(i).strGenmengaku
                        udtNew.Item("CREDIT_REGISTER_UNITS") = list.Item(i).strTourokuTanni
                        udtNew.Item("PLAN_PAY_AMOUNT") = list.Item(i).strSikyuugaku
                        udtNew.Item("ZANKIKAN") = list.Item(i).strSikyuuGendo
                        udtNew.Item("YEAR_UNITS") = list.Item(i).strSikyuuGendoNendo
                        udtNew.Item("ALL_UNITS") = list.Item(i).strSikyuuGendoZentai
                        udtNewSyunyu.Item("SHINSEI_SHINAI_FLG") = list.Item(i).strShinseiShinaiHito
                        udtNewSyunyu.Item("GUARDIAN_1_KAKUNIN") = list.Item(i).strShotokuKakuninP1
                        udtNewSyunyu.Item("GUARDIAN_1_INCOME") = list.Item(i).strShotokuP1
                        udtNewSyunyu.Item("GUARDIAN_1_INCOME_2") = list.Item(i).strShotokuP1_2
                        udtNewSyunyu.Item("GUARDIAN_2_KAKUNIN") = list.Item(i).strShotokuKakuninP2
                        udtNewSyunyu.Item("GUARDIAN_2_INCOME") = list.Item(i).strShotokuP2
                        udtNewSyunyu.Item("GUARDIAN_2_INCOME_2") = list.Item(i).strShotokuP2_2
                        udtNewSyunyu.Item("KASAN_KBN") = list.Item(i).strKasanKubun
                        udtNew.Item("BIKOU") = list.Item(i).strBikou

                        ' The certification day is copied only for status "2"; for other statuses
                        ' the column is left unset.
                        If udtNew.Item("CERTIFICATE_STATUS") = "2" Then
                            udtNew.Item("CERTIFICATE_DAY") = list.Item(i).strNinteibi
                        End If

                        ' Incremented only for person records, so each BASE row and its SYUNYU row
                        ' share one ROW_ID, and the group rows after them reuse it.
                        RowId += 1

                        udtNew.Item("ROW_ID") = RowId
                        udtNewSyunyu.Item("ROW_ID") = RowId
                        udtNewSyunyu.Item("CERTIFICATION_ID") = strNinteiNo
                        udtNew.Item("STATUS") = 1
                        dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(udtNew)
                        dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(udtNewSyunyu)

                    Else
                        udtGroup.Item("CERTIFICATION_ID") = strNinteiNo
                        udtGroup.Item("GROUP_NAME") = list.Item(i).strGroupName
                        udtGroup.Item("UNITS") = list.Item(i).strTanni
                        udtGroup.Item("START_YM") = list.Item(i).strGroupStartYears
                        udtGroup.Item("REGISTER_KIKAN") = list.Item(i).strRishuuKikan
                        udtGroup.Item("BIKOU") = list.Item(i).strGroupBikou
                        udtGroup.Item("ROW_ID") = RowId
                        dstData.Tables(T_GROUP_INFO).Rows.Add(udtGroup)
                    End If

                Next

                ' Second pass over the person rows; each iteration derives its calculated tables
                ' from that person's APPLY_DAY, ZANKIKAN, fees and groups.
                For Each drBase In dstData.Tables(T_JKSDAITYO_BASE).Rows
                    objRowID = drBase.Item("ROW_ID")
                    objNinteiNo = drBase.Item("CERTIFICATION_ID")
                    ' The first pass always adds one SYUNYU row per BASE row, so CsvDataRows(0)
                    ' below is that person's income row.
                    CsvDataRows = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("ROW_ID = " & objRowID)

                    ' Works on a full copy whose group table holds only this person's groups, so
                    ' funcCalcGroup sees no other person's rows.
                    dstTmp = dstData.Copy
                    dstTmp.Tables(T_GROUP_INFO).Clear()
                    drGroups = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowID)
                    For intRow = 0 To drGroups.Length - 1
                        dstTmp.Tables(T_GROUP_INFO).ImportRow(drGroups(intRow))
                    Next

                    Dim dictState As New Hashtable
                    Dim dictKasan As Hashtable


                    dtmStartDate = drBase.Item("APPLY_DAY")
                    intKarikeikanen = drBase.Item("ZANKIKAN")
                    ' The end month is the start plus ZANKIKAN minus one months: a start in month
                    ' M with ZANKIKAN 12 ends in month M+11.
                    dtmEndDate = DateAdd(DateInterval.Month, intKarikeikanen - 1, dtmStartDate)

                    ' Yields a Hashtable keyed by year whose values are indexed by month 1 to 12,
                    ' as read in the STATE loop below, all initialised to "0".
                    dtDetailTemp = clsCalcCommon.funcMakeJKSDaityoState(dtmStartDate, dtmEndDate, "0")


                    ' dtmKanryouDate receives funcStartKikan and dtmKaisiDate receives
                    ' funcEndKikan of APPLY_DAY; together they bound the addition-category table
                    ' built below.
                    dtmKanryouDate = clsCommon.funcStartKikan(drBase.Item("APPLY_DAY"))
                    dtmKaisiDate = clsCommon.funcEndKikan(drBase.Item("APPLY_DAY"))

                    ' funcCompEndKikan combines the planned end and dtmKaisiDate into the last
                    ' date whose months get marked.
                    dtmModEndDate = clsCommon.funcCompEndKikan(dtmEndDate, dtmKaisiDate)

                    ' Months from the start up to dtmModEndDate are overwritten with "2" for
                    ' status "2" and with "99" otherwise; later months keep "0".
                    If drBase.Item("CERTIFICATE_STATUS") = "2" Then
                        dtDetailTemp = clsCalcCommon.funcModJKSDaityoState(dtmStartDate, dtmModEndDate, "2", dtDetailTemp)
                    Else
                        dtDetailTemp = clsCalcCommon.funcModJKSDaityoState(dtmStartDate, dtmModEndDate, "99", dtDetailTemp)
                    End If

                    dictKasan = clsCalcCommon.funcMakeJKSDaityoKasan(dtmKanryouDate, dtmKaisiDate, CsvDataRows(0).Item("KASAN_KBN"))

                    decJyugyouryo = drBase.Item("CREDIT_UNIT_FEES")
                    decGengaku = drBase.Item("CREDIT_REDUCE_FEES")
                    decTantoGendo = strGendogaku
                    ' udrTmp is the computed group table. It uses UNIT_GENDO and YEAR_GENDO_UNITS
                    ' from the first drGendoMaster row, the person's ALL_UNITS and only this
                    ' person's groups from dstTmp.
                    udrTmp = clsCalcCommon.funcCalcGroup(decJyugyouryo, decGengaku, drGendoMaster(0).Item("UNIT_GENDO").ToString, CInt(drBase.Item("ALL_UNITS")), CInt(drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString), dstTmp.Tables(T_GROUP_INFO))
                    ' The units table is built from the group result, and the detail table from
                    ' the units; both calls receive the same state and addition tables and an
                    ' empty dictState.
                    dtDaityoUnits = clsCalcCommon.funcCalcJKSDaityoUnits(dstData.Tables(T_JKSDAITYO_UNITS), udrTmp, dtDetailTemp, dictState, dictKasan, dtmStartDate, dtmEndDate)
                    dtDaityoDetail = clsCalcCommon.funcCalcJKSDaityoDetail_Tani(dstData.Tables(T_JKSDAITYO_DETAIL), dtDaityoUnits, dtDetailTemp, dictState, dictKasan, dtmStartDate, dtmEndDate)
                    ' Selector 1 returns the fee and selector 2 the reduction, both read from the
                    ' detail table for the start month.
                    decTuki = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartDate, dtDaityoDetail, 1)
                    decReduce = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartDate, dtDaityoDetail, 2)
                    drBase.Item("FEES") = decTuki
                    drBase.Item("REDUCE_AMOUNT") = decReduce
                    ' Selectors 3, 4 and 5 give the base, addition and payment amounts only when
                    ' the fee covers the reduction. Example: a fee of 4800 with a reduction of
                    ' 5000 sets all three to 0.
                    If decJyugyouryo >= decGengaku Then
                        decPay = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartDate, dtDaityoDetail, 3)
                        drBase.Item("PLAN_BASE_AMOUNT") = decPay
                        decPay = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartDate, dtDaityoDetail, 4)
                        drBase.Item("PLAN_ADD_AMOUNT") = decPay
                        decPay = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartDate, dtDaityoDetail, 5)
                        drBase.Item("PLAN_PAY_AMOUNT") = decPay
                    Else
                        drBase.Item("PLAN_BASE_AMOUNT") = 0
                        drBase.Item("PLAN_ADD_AMOUNT") = 0
                        drBase.Item("PLAN_PAY_AMOUNT") = 0
                    End If

                    drBase.Item("CREDIT_FLAG") = "1" '初期表示(1.発行済み)
                    drBase.Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                    drBase.Item("SCHOOL_ID") = clsDefine._strSchoolCode


                    drBase.Item("START_DT") = drBase.Item("APPLY_DAY")

                    drBase.Item("CERTIFICATION_ID_FLG") = 0
                    ' The income row's target year comes from the processing year, and its period
                    ' category and income period are derived from START_DT, which was just set to
                    ' APPLY_DAY.
                    CsvDataRows(0).Item("TARGET_YEAR") = clsDefine._intShoriNendo
                    CsvDataRows(0).Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(drBase.Item("START_DT"))
                    CsvDataRows(0).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(drBase.Item("START_DT"))

                    intKeta = dtDetailTemp.Count - 1
                    ' Adds one STATE row per year key, with JUKYU_STATE_1 to 12 taken from that
                    ' year's month entries; rows follow Hashtable enumeration order, not year
                    ' order.
                    For intK = 0 To dtDetailTemp.Keys.Count - 1

                        '国給状況インサート
                        intKeyStateNendo = dtDetailTemp.Keys().Cast(Of Object)().ElementAtOrDefault(intK)

                        drInsertState = dstData.Tables(T_JKSDAITYO_STATE).NewRow
                        ''図示機関状況マスタ用
                        drInsertState.Item("TARGET_YEAR") = intKeyStateNendo
                        For intJ21 = 1 To 12
                            drInsertState("JUKYU_STATE_" & intJ21.ToString) = dtDetailTemp(intKeyStateNendo)(intJ21)
                        Next
                        drInsertState.Item("CERTIFICATION_ID") = objNinteiNo
                        drInsertState.Item("ROW_ID") = objRowID
                        dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(drInsertState)
                    Next


                    '図示機関加算区分 インサート
                    For intJ22 = 0 To dictKasan.Keys.Count - 1
                        ' Mirrors the STATE loop, with KASAN_KBN_1 to 12 filled from the
                        ' addition-category table.
                        intKeyKasanNendo = dictKasan.Keys().Cast(Of Object)().ElementAtOrDefault(intJ22)

                        drInsertKasan = dstData.Tables(T_JKSDAITYO_KASAN).NewRow
                        ''図示機関加算区分マスタ用
                        drInsertKasan.Item("TARGET_YEAR") = intKeyKasanNendo
                        For intJ23 = 1 To 12
                            drInsertKasan("KASAN_KBN_" & intJ23.ToString) = dictKasan(intKeyKasanNendo)(intJ23)
                        Next
                        drInsertKasan.Item("CERTIFICATION_ID") = objNinteiNo
                        drInsertKasan.Item("ROW_ID") = objRowID
                        dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(drInsertKasan)
                    Next

                    ' Each detail row is stamped with the person's certification number and ROW_ID
                    ' before it is copied into the shared detail table, so later lookups by ROW_ID
                    ' find it.
                    For intJ = 0 To dtDaityoDetail.Rows.Count - 1
                        dtDaityoDetail.Rows(intJ).Item("CERTIFICATION_ID") = objNinteiNo
                        dtDaityoDetail.Rows(intJ).Item("ROW_ID") = objRowID
                        dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtDaityoDetail.Rows(intJ))
                    Next

                    ' Uses the ROW_ID of the first group row with this certification number,
                    ' removes every group row with that ROW_ID, and then imports the computed rows
                    ' from udrTmp. A person with no group rows gets no computed groups imported.
                    arrGroupRows = dstData.Tables(T_GROUP_INFO).Select("CERTIFICATION_ID='" & objNinteiNo.ToString & "'")
                    If arrGroupRows.Length <> 0 Then
                        strRowID = CStr(arrGroupRows(0).Item("ROW_ID"))

                        ' Runs backwards because Delete on a newly added row removes it from the
                        ' collection, which would shift the indexes of a forward loop.
                        For intJ = dstData.Tables(T_GROUP_INFO).Rows.Count - 1 To 0 Step -1
                            If strRowID = dstData.Tables(T_GROUP_INFO).Rows(intJ).Item("ROW_ID") Then
                                dstData.Tables(T_GROUP_INFO).Rows(intJ).Delete()

                            End If
                        Next

                        For intJ = 0 To udrTmp.Rows.Count - 1
                            dstData.Tables(T_GROUP_INFO).ImportRow(udrTmp.Rows(intJ))
                        Next

                    End If


                    ' The units rows are stamped and copied the same way as the detail rows.
                    For intJ = 0 To dtDaityoUnits.Rows.Count - 1
                        dtDaityoUnits.Rows(intJ).Item("CERTIFICATION_ID") = objNinteiNo
                        dtDaityoUnits.Rows(intJ).Item("ROW_ID") = objRowID
                        dstData.Tables(T_JKSDAITYO_UNITS).ImportRow(dtDaityoUnits.Rows(intJ))
                    Next
                    Dim intRegistKikan As Integer = 0
                    ' The registration period is derived from the detail table; the third pass
                    ' blanks it again for a person without groups.
                    intRegistKikan = clsCommon.funcCalcRisyuuKikan(dtDaityoDetail)
                    drBase.Item("CREDIT_REGISTER_KIKAN") = intRegistKikan

                Next

                ' Third pass: for each person it sums CREDIT_REGISTER_UNITS of the group rows now
                ' in the table into RUISEKI_UNITS and sums UNITS into CREDIT_REGISTER_UNITS.
                ' Example: groups with UNITS 10 and 14 give 24.
                For intDelRow = 0 To dstData.Tables(T_JKSDAITYO_BASE).Rows.Count - 1
                    objRowIDNenkan = dstData.Tables(T_JKSDAITYO_BASE).Rows(intDelRow).Item("ROW_ID")
                    Dim intRirekiUnit As Integer = 0
                    Dim intUnitsAll As Integer = 0
                    Dim intUnitsCnt As Integer = 0
                    drImports = dstData.Tables(T_GROUP_INFO).Select("ROW_ID = " & objRowIDNenkan)

                    For intImpRow = 0 To drImports.Count - 1
                        intRirekiUnit += drImports(intImpRow).Item("CREDIT_REGISTER_UNITS")
                        intUnitsAll += drImports(intImpRow).Item("UNITS")
                    Next
                    dstData.Tables(T_JKSDAITYO_BASE).Rows(intDelRow).Item("RUISEKI_UNITS") = intRirekiUnit

                    ' With no group rows both registration fields become empty strings rather than
                    ' 0.
                    If drImports.Count = 0 Then
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intDelRow).Item("CREDIT_REGISTER_UNITS") = ""
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intDelRow).Item("CREDIT_REGISTER_KIKAN") = ""
                    Else
                        dstData.Tables(T_JKSDAITYO_BASE).Rows(intDelRow).Item("CREDIT_REGISTER_UNITS") = intUnitsAll
                    End If

                Next
                setStatus()

                ' Commits all added rows and finalises the deletions, so any change tracking after
                ' this point starts from the imported state.
                dstData.AcceptChanges()

                'データグリッドビューもセット
                Call setDataGridView()
                dgvRegister.ClearSelection()
                ' The decide button is shown only after a successful import.
                btnDecide.Show()

                ' Reached only when every step above succeeded; an exception earlier leaves the
                ' file where it was.
                Call clsCsvCommon.funcRemoveFolderCSV(CsvFile)

                ' 取込が完了しました
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Else
                '指定されたCSVファイルが存在しません。
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", strTargetFormNm, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' On a failed parse the tables stay empty, so the decide button is hidden.
                btnDecide.Hide()
            End If

            ' Hidden after both outcomes, so printing is unavailable right after an import.
            btnPrint.Hide()
        Catch ex As Exception
            '例外が発生した時の処理
            clsCommon.subException(Me, ex)
        Finally
            ' Runs on every exit, including cancel, missing folder or file, and exceptions.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA040001]" & "[資格認定通知確認(単位制)]" & "btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub
#End Region

End Class
