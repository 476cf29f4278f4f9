' Drives the list screen's data actions: importing the student CSV into the five in-memory tables
' of dstData, opening the trial-balance and detail dialogs, saving and restoring work data, and
' clearing the screen. The import turns each CSV line into one base row and one income row. It
' also adds per-year state and add-on rows and calculated detail rows, all linked by a shared
' ROW_ID and certification ID. The handlers share form-level state: dstData, RowId, bDispFlg,
' intDicideFlg and the dgvRegister grid, which setDataGridView rebuilds from the tables after they
' change. Each handler writes start and end trace logs and shows and hides the progress bar inside
' Try/Finally, so both happen even on early exits.
Imports System.Data.SqlClient
Imports System.IO

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

    '画面ID用定数

    '使用テーブル用定数
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    ''' <summary>
    ''' These names are used as keys into dstData.Tables throughout this file, so they must match
    ''' the table names defined in the DataSet.
    ''' </summary>
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"

#End Region

#Region "変数定義"

#End Region

#Region "画面イベント"

    ''' <summary>
    ''' 一覧の「CSV取込」ボタンクリック処理。
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click

        ' InputCSV fills this list, and its items are read late-bound (strNo, strName and so on),
        ' which relies on Option Strict Off.
        Dim ArrayLst As ArrayList = Nothing                 'CSV取込データ格納Array
        Dim bRtn As Boolean = False
        Dim intErrIdx As Integer = 0
        Dim strErrMsg As String = ""
        Dim strMsgID As String = "生徒情報"
        Dim strFileName As String
        Dim drBASE As DataRow
        Dim drSYUNYU As DataRow
        Dim dtStart As Date
        Dim dtJKSDAITYODETAIL As DataTable
        Dim dtEndDate As Date
        Dim decProg As Decimal
        Dim intGEDNEN As Integer
        Dim decKOTSUHI As Decimal
        Dim decGENMENGAKU As Decimal
        ' Keyed by target year; each value is indexed by month 1 to 12, as the state-table loop
        ' below reads it.
        Dim hasStateGetsugaku As Hashtable
        ' Same year-to-12-month shape as hasStateGetsugaku, but it holds add-on codes; it feeds
        ' both the detail calculation and the KASAN table.
        Dim hasKasanKbn As Hashtable
        ' A new empty table is created for each student and passed to funcCalcJKSDaityoDetail.
        Dim hasTuki As Hashtable
        Dim dtStartDate As Date
        Dim dtEndKikan As Date
        Dim dtComEndKikan As Date
        Dim strTargetYYYYMM As String
        ' Holds five results: items 0 to 3 overwrite the four guardian income columns and item 4
        ' becomes KASAN_KBN.
        Dim arrLstRslt As ArrayList        '３０万円の収入一覧
        Dim strShotoku1_1 As String        '画面入力の保護者1_1所得
        Dim strShotoku1_2 As String        '画面入力の保護者1_2所得
        Dim strShotoku2_1 As String        '画面入力の保護者2_1所得
        Dim strShotoku2_2 As String        '画面入力の保護者2_2所得
        Dim decPLAN_BASE_AMOUNT As Decimal        '受給対象額
        Dim decPLAN_ADD_AMOUNT As Decimal        '受給対象額
        Dim decPLAN_PAY_AMOUNT As Decimal        '受給対象額
        Dim dtTarget_Year As Integer
        Dim wk_Row As DataRow
        Dim intState_Month As Integer
        Dim intKASAN_KBN_Month As Integer
        Dim drKASAN As DataRow               'T_JKSDAITYO_KASANレコード作成用
        Dim intIdx_Row As Integer

        ' An Exit Sub inside this Try still runs the Finally block, so the progress bar is always
        ' hidden and the end log is always written.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnCsvIn_Click：開始", Nothing)

            '進捗状況をONする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The default button is Cancel, so only an explicit OK clears the current data; Cancel
            ' leaves the grid and tables untouched.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' The grid and all five tables are emptied before the folder and file checks. A
                ' missing folder or file therefore still leaves an empty screen.
                dgvRegister.Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

                chkAll.Checked = False '「一括」

                bRtn = False 'ﾌｧｲﾙ成功フラグ
                ' Resets the flag that is later handed to the detail form.
                intDicideFlg = 0 'ﾀﾞｳﾝﾛｰﾄﾞフラグ

                'パス設定
                strFileName = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報")

                'フォルダ有無をチェック。
                If clsCommon.funcCheckFolder(strFileName) = False Then
                    ' When the input folder check fails, the handler ends here with the tables
                    ' already cleared; this method shows no message of its own.
                    Exit Sub
                End If

                '取込済フォルダ有無をチェック。
                If clsCommon.funcCheckFolder(System.IO.Path.Combine(strFileName, "99_取込済みCSV")) = False Then
                    ' The processed-CSV subfolder must also exist before any import is attempted.
                    Exit Sub
                End If

                ' The file name is fixed; only student.csv in the 00_生徒情報 folder is read.
                strFileName = System.IO.Path.Combine(strFileName, "student.csv")

                'CSVファイル有無をチェック。
                If System.IO.File.Exists(strFileName) = False Then
                    ' With no file, a warning is shown and the list buttons are hidden, returning
                    ' the screen to its empty-list state.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)         '警告（メッセージ）
                    chkAll.Checked = False '「一括」
                    btnCopy.Hide()       '「コピー」
                    btnDelete.Hide()     '「削除」
                    btnPrint.Hide()      '「試算表」
                    btnDecide.Hide()     '「決定」
                    btnRecoverCsvOut.Hide()     '「既存データ読込」
                    bDispFlg = True
                    setDisplayMode(bDispFlg)       '確認画面から戻ってきた場合、確認をクリアする
                    Exit Sub
                End If
                ' A fresh list is created so that rows from an earlier import cannot leak in.
                ArrayLst = New ArrayList               'CSV取込データ格納Array

                'CSV取込をして、その取り込まれたデータをArrayに追加
                bRtn = clsCsvCommon.InputCSV(clsCsvCommon.enCsvType.eStudent, strFileName, ArrayLst, intErrIdx, strErrMsg)

                ' bRtn is True only when InputCSV accepted the whole file; otherwise intErrIdx and
                ' strErrMsg are put into MSG_005 and nothing is loaded.
                If bRtn Then
                    'CSVファイルを指定された場合、CSVファイルをテーブルに入れる
                    '一覧の内容を全てクリアする
                    dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                    dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()

                    'カレントグリッドの行インデックスをクリア
                    RowId = 0

                    'CSVの１行ループ
                    For intRow As Integer = 0 To ArrayLst.Count - 1
                        ' Each CSV line produces one BASE row and one SYUNYU row, plus one STATE
                        ' and one KASAN row per target year and several DETAIL rows.
                        drBASE = dstData.Tables(T_JKSDAITYO_BASE).NewRow
                        drSYUNYU = dstData.Tables(T_JKSDAITYO_SYUNYU).NewRow

                        ' REGISTER_ID is strNo padded to four characters with zeros, e.g. 7
                        ' becomes 0007; longer values pass unchanged. The certification ID is
                        ' derived from that padded value.
                        Dim strCertNum As String = clsCommon.funcCertificationNum(ArrayLst(intRow).strNo.ToString.PadLeft(4, CChar("0")))

                        'IDの発番
                        drBASE("REGISTER_ID") = ArrayLst(intRow).strNo.ToString.PadLeft(4, CChar("0"))
                        '認定IDの発番
                        drBASE("CERTIFICATION_ID") = strCertNum

                        drBASE("NAME") = ArrayLst(intRow).strName                          '氏名
                        drBASE("NAME_KANA") = ArrayLst(intRow).strKana                     '氏名カナ
                        drBASE("BIRTHDAY") = ArrayLst(intRow).strBirthDay                  '生年月日
                        drBASE("ADDRESS") = ArrayLst(intRow).strAddress                    '学生住所
                        drBASE("COURSE") = clsDefine._strSchoolCource
                        drBASE("APPLY_DAY") = ArrayLst(intRow).strStartDay                 '入学月
                        drBASE("FEES") = ArrayLst(intRow).strJugyou                        '授業料
                        drBASE("REDUCE_AMOUNT") = ArrayLst(intRow).strGenmengaku           '減免額
                        drBASE("ZANKIKAN") = ArrayLst(intRow).strSikyuuGendo               '残期間(支給限度)
                        drBASE("BIKOU") = ArrayLst(intRow).strBikou                        '備考

                        drSYUNYU("CERTIFICATION_ID") = strCertNum                                               '認定ID
                        drSYUNYU("GUARDIAN_1_KAKUNIN") = ArrayLst(intRow).strShotokuKakuninP1             '保護者１所得確認
                        drSYUNYU("GUARDIAN_1_INCOME") = ArrayLst(intRow).strShotokuP1                     '保護者１所得
                        drSYUNYU("GUARDIAN_1_INCOME_2") = ArrayLst(intRow).strShotokuP1_2
                        drSYUNYU("GUARDIAN_2_KAKUNIN") = ArrayLst(intRow).strShotokuKakuninP2              '保護者2所得確認
                        drSYUNYU("GUARDIAN_2_INCOME") = ArrayLst(intRow).strShotokuP2                      '保護者2所得
                        drSYUNYU("GUARDIAN_2_INCOME_2") = ArrayLst(intRow).strShotokuP2_2
                        drSYUNYU("SHINSEI_SHINAI_FLG") = ArrayLst(intRow).strShinseiShinaiHito
                        ' STATUS is set before DuplicateReadFileData, which receives this line's
                        ' register ID and status.
                        drBASE("STATUS") = ArrayLst(intRow).intState                        '状態

                        '「状態」変更
                        DuplicateReadFileData(drBASE.Item("REGISTER_ID"), drBASE.Item("STATUS"))

                        '行インデックス＋１
                        RowId += 1
                        '行インデックス
                        drBASE("ROW_ID") = RowId
                        ' RowId is incremented before use, so the first student gets 1. The same
                        ' value is stamped on every STATE, KASAN and DETAIL row for this student,
                        ' linking the five tables.
                        drSYUNYU("ROW_ID") = RowId

                        '支援法CSVの保護者１所得、保護者２所得、生徒所得を1行ずつ確認し30万判定の以下は加算でなし
                        If drSYUNYU.Item("SHINSEI_SHINAI_FLG").ToString() <> "1" Then

                            ' The target month is APPLY_DAY as yyyyMM when it parses as a date,
                            ' e.g. 2015/08/01 gives 201508; otherwise it is the processing year
                            ' plus 04, e.g. 2015 gives 201504.
                            strTargetYYYYMM = String.Empty
                            '入学月を設定する(年月例：201508)
                            If Not String.IsNullOrEmpty(drBASE.Item("APPLY_DAY").ToString) Then
                                If IsDate(drBASE.Item("APPLY_DAY").ToString) Then
                                    dtStart = CDate(drBASE.Item("APPLY_DAY").ToString)
                                    strTargetYYYYMM = dtStart.ToString("yyyyMM")
                                Else
                                    strTargetYYYYMM = clsDefine._intShoriNendo.ToString & "04"
                                End If
                            Else
                                strTargetYYYYMM = clsDefine._intShoriNendo.ToString & "04"
                            End If
                            ' The four guardian confirmation and income values go in, and the
                            ' returned list replaces the incomes with the values the check
                            ' produced.
                            arrLstRslt = clsCommon.funcRsltSyotokuGendo(clsDefine._strSchoolShu, clsDefine._strSchoolCource, strTargetYYYYMM, drSYUNYU.Item("GUARDIAN_1_KAKUNIN"), _
                                                                        drSYUNYU.Item("GUARDIAN_1_INCOME"), drSYUNYU.Item("GUARDIAN_1_INCOME_2"), drSYUNYU.Item("GUARDIAN_2_KAKUNIN"), _
                                                                        drSYUNYU.Item("GUARDIAN_2_INCOME"), drSYUNYU.Item("GUARDIAN_2_INCOME_2"), "1")

                            strShotoku1_1 = arrLstRslt.Item(0).ToString          '画面入力の保護者1_1所得
                            strShotoku1_2 = arrLstRslt.Item(1).ToString          '画面入力の保護者1_2所得
                            strShotoku2_1 = arrLstRslt.Item(2).ToString          '画面入力の保護者2_1所得
                            strShotoku2_2 = arrLstRslt.Item(3).ToString          '画面入力の保護者2_2所得
                            drSYUNYU.Item("GUARDIAN_1_INCOME") = strShotoku1_1
                            drSYUNYU.Item("GUARDIAN_1_INCOME_2") = strShotoku1_2
                            drSYUNYU.Item("GUARDIAN_2_INCOME") = strShotoku2_1
                            drSYUNYU.Item("GUARDIAN_2_INCOME_2") = strShotoku2_2

                            '所得加算区分(KASAN_KBN)を変数に退避する
                            drSYUNYU.Item("KASAN_KBN") = arrLstRslt.Item(4).ToString         '所得加算区分
                        Else
                            drSYUNYU.Item("KASAN_KBN") = ""         '所得加算区分

                        End If
                        'ハッシュテーブルを作成
                        hasTuki = New Hashtable
                        ' APPLY_DAY must convert to a Date here; a blank or non-date value throws,
                        ' and the Catch then ends the loop with earlier students already added to
                        ' the tables.
                        dtStart = drBASE.Item("APPLY_DAY")
                        intGEDNEN = drBASE.Item("ZANKIKAN")                                       '残期間
                        ' ZANKIKAN counts months including the start month, e.g. start 2015/04/01
                        ' with ZANKIKAN 36 gives an end of 2018/03/01.
                        dtEndDate = DateAdd(DateInterval.Month, intGEDNEN - 1, dtStart)
                        '状態設定用
                        hasStateGetsugaku = clsCalcCommon.funcMakeJKSDaityoState(dtStart, dtEndDate, "0")

                        ' The period start and end are both derived from APPLY_DAY; they bound the
                        ' add-on table and feed the end-date comparison.
                        dtStartDate = CDate(clsCommon.funcStartKikan(CDate(drBASE.Item("APPLY_DAY"))))
                        dtEndKikan = CDate(clsCommon.funcEndKikan(CDate(drBASE.Item("APPLY_DAY"))))
                        '支給額設定用
                        dtComEndKikan = clsCommon.funcCompEndKikan(dtEndDate, dtEndKikan)
                        hasStateGetsugaku = clsCalcCommon.funcModJKSDaityoState(dtStart, dtComEndKikan, "1", hasStateGetsugaku)
                        '加算区分用
                        hasKasanKbn = clsCalcCommon.funcMakeJKSDaityoKasan(dtStartDate, dtEndKikan, drSYUNYU.Item("KASAN_KBN"))
                        ' FEES and REDUCE_AMOUNT are converted to Decimal implicitly, so these
                        ' columns need numeric values.
                        decKOTSUHI = drBASE.Item("FEES")
                        decGENMENGAKU = drBASE.Item("REDUCE_AMOUNT")
                        ' The form-level strGendogaku string is converted to Decimal for the
                        ' calculation.
                        decProg = strGendogaku
                        ' The calculation receives the DETAIL table together with the dates,
                        ' amounts and three hashtables, and returns the per-student trial-balance
                        ' table that is copied into DETAIL further down.
                        dtJKSDAITYODETAIL = clsCalcCommon.funcCalcJKSDaityoDetail(dstData.Tables(T_JKSDAITYO_DETAIL), dtStart _
                                                                                , dtEndDate _
                                                                                , decKOTSUHI _
                                                                                , decGENMENGAKU _
                                                                                , decProg _
                                                                                , hasStateGetsugaku _
                                                                                , hasTuki _
                                                                                , hasKasanKbn)
                        'hasKasanKbnはT_JKSDAITYO_KASANと計算用の共通ハッシュテーブル
                        'dtJKSDAITYODETAILは試算表

                        '授業料 >= 減免額の場合計算されたレコードを取得する。
                        If decKOTSUHI >= decGENMENGAKU Then

                            '①基本額を求め受給対象額に設定
                            decPLAN_BASE_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtJKSDAITYODETAIL, 3)           '①基本額
                            ' Selectors 3, 4 and 5 ask funcGetSikyuGetsugaku for the base, added
                            ' and paid amounts for dtStart's month from the detail table.
                            drBASE.Item("PLAN_BASE_AMOUNT") = decPLAN_BASE_AMOUNT

                            '②追加額を求め受給対象額（加算額)に設定
                            decPLAN_ADD_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtJKSDAITYODETAIL, 4)            '②追加額
                            drBASE.Item("PLAN_ADD_AMOUNT") = decPLAN_ADD_AMOUNT

                            '③支給額を求め受給対象額に設定
                            decPLAN_PAY_AMOUNT = clsCalcCommon.funcGetSikyuGetsugaku(dtStart, dtJKSDAITYODETAIL, 5)            '③支給額
                            drBASE.Item("PLAN_PAY_AMOUNT") = decPLAN_PAY_AMOUNT

                        Else
                            ' When the reduction exceeds the fee, e.g. fee 9900 with reduction
                            ' 10000, all three planned amounts are forced to 0 whatever the detail
                            ' table holds.
                            drBASE.Item("PLAN_BASE_AMOUNT") = 0           '①基本額
                            drBASE.Item("PLAN_ADD_AMOUNT") = 0            '②追加額
                            drBASE.Item("PLAN_PAY_AMOUNT") = 0            '③支給額
                        End If

                        'クレジットフラグ
                        drBASE("CREDIT_FLAG") = "0"
                        ' School type, code and course come from the configured values in
                        ' clsDefine, not from the CSV.
                        drBASE.Item("SCHOOL_SYU") = clsDefine._strSchoolShu         '学校種別
                        drBASE.Item("SCHOOL_ID") = clsDefine._strSchoolCode         '学校コード
                        ' START_DT copies APPLY_DAY; the period category and income period below
                        ' are both derived from it.
                        drBASE.Item("START_DT") = drBASE.Item("APPLY_DAY")
                        ' Marks this row's certification ID as issued by the import.
                        drBASE.Item("CERTIFICATION_ID_FLG") = 1

                        ' The income row is tied to the current processing year, not to the
                        ' student's start year.
                        drSYUNYU.Item("TARGET_YEAR") = clsDefine._intShoriNendo                                          '対象年度
                        drSYUNYU.Item("KIKAN_KBN") = clsCommon.funcGetKikanKbn(CDate(drBASE.Item("START_DT")))            '期間
                        drSYUNYU.Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(CDate(drBASE.Item("START_DT")))       '収入期間

                        intIdx_Row = hasStateGetsugaku.Count - 1
                        '***状態表
                        For Wrk_Idx As Integer = 0 To hasStateGetsugaku.Keys.Count - 1  'For 対象年度数

                            ' Each year key in the state hashtable yields one STATE row holding
                            ' that year's 12 monthly values.
                            dtTarget_Year = CType(hasStateGetsugaku.Keys(Wrk_Idx), Integer)

                            wk_Row = dstData.Tables(T_JKSDAITYO_STATE).NewRow
                            wk_Row.Item("TARGET_YEAR") = dtTarget_Year

                            For intState_Month = 1 To 12             '１２ヶ月を作成()

                                ' Column names are built from the month number, e.g. month 4
                                ' writes JUKYU_STATE_4, so the table needs columns 1 to 12.
                                wk_Row.Item("JUKYU_STATE_" + intState_Month.ToString) = _
                                hasStateGetsugaku(dtTarget_Year)(intState_Month)

                            Next

                            ' The certification ID and RowId link this year row back to the
                            ' student's base row.
                            wk_Row.Item("CERTIFICATION_ID") = strCertNum    '認定ID
                            wk_Row.Item("ROW_ID") = RowId                   '行ID
                            dstData.Tables(T_JKSDAITYO_STATE).Rows.Add(wk_Row)

                        Next Wrk_Idx

                        '***加算区分表
                        For Wrk_Idx As Integer = 0 To hasKasanKbn.Keys.Count - 1  'For 対象年度数

                            ' The add-on codes are written in the same per-year, 12-column layout,
                            ' into KASAN_KBN_1 to KASAN_KBN_12.
                            dtTarget_Year = CType(hasKasanKbn.Keys(Wrk_Idx), Integer)

                            drKASAN = dstData.Tables(T_JKSDAITYO_KASAN).NewRow
                            drKASAN.Item("TARGET_YEAR") = dtTarget_Year

                            For intKASAN_KBN_Month = 1 To 12             '１２カ月分作成する

                                ' Reads the add-on code for the given year and month from the same
                                ' hashtable used in the detail calculation.
                                drKASAN.Item("KASAN_KBN_" + intKASAN_KBN_Month.ToString) = _
                                hasKasanKbn(dtTarget_Year)(intKASAN_KBN_Month)

                            Next
                            drKASAN.Item("CERTIFICATION_ID") = strCertNum   '認定ID
                            drKASAN.Item("ROW_ID") = RowId                  '行ID
                            ' One KASAN row is added per year key of hasKasanKbn.
                            dstData.Tables(T_JKSDAITYO_KASAN).Rows.Add(drKASAN)        '新規作成
                        Next Wrk_Idx

                        '***試算表
                        For Cls_Idx As Integer = 0 To dtJKSDAITYODETAIL.Rows.Count - 1
                            ' Detail rows are stamped with the link keys and then copied into the
                            ' dataset's DETAIL table with ImportRow.
                            dtJKSDAITYODETAIL.Rows(Cls_Idx).Item("CERTIFICATION_ID") = strCertNum    '認定ID
                            dtJKSDAITYODETAIL.Rows(Cls_Idx).Item("ROW_ID") = RowId                   '行ID
                            dstData.Tables(T_JKSDAITYO_DETAIL).ImportRow(dtJKSDAITYODETAIL.Rows(Cls_Idx))
                        Next

                        ' The parent BASE and SYUNYU rows are added last, after all of this
                        ' student's child rows.
                        dstData.Tables(T_JKSDAITYO_BASE).Rows.Add(drBASE)
                        dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Add(drSYUNYU)

                    Next

                    ' AcceptChanges marks all imported rows as Unchanged, so later edits are
                    ' tracked from the imported state.
                    dstData.AcceptChanges()

                    ' The grid is rebuilt from the filled tables; the display mode and button
                    ' setup follow.
                    setDataGridView()

                    dgvRegister.ClearSelection()

                    bDispFlg = True
                    setDisplayMode(bDispFlg)       '確認画面から戻ってきた場合、確認をクリアする

                    'ボタン制御
                    dispParts(True)

                    '固定列セット
                    dgvRegister.Columns(4).Frozen = True

                    'CSVファイルをクリアする
                    Call clsCsvCommon.funcRemoveFolderCSV(strFileName)

                    ' Reached only after every line has been processed. The CSV has just gone to
                    ' funcRemoveFolderCSV, so an exception inside the loop leaves the file where
                    ' it was.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), Windows.Forms.MessageBoxIcon.Asterisk, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)         '情報（メッセージ）

                Else
                    'CSVファイル取込でエラーがある場合、エラーメッセージを表示する。
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", intErrIdx.ToString, strErrMsg, ""), Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                End If

            End If

        Catch ex As Exception
            ' Any failure, including conversion errors on a CSV row, is reported here and the
            ' import stops.
            clsCommon.subException(Me, ex)
        Finally
            '進捗状況をOFFする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnCsvIn_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 「試算表」　クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' The report dialog gets the form-level report IDs, parameters and display flag.
        Dim frmPrint As frmCMFP010001

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnPrint_Click：開始", Nothing)

            '進捗状況をONする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The dialog is modal; it is disposed once the user closes it.
            frmPrint = New frmCMFP010001(arReportID, arReportsParam, bDispFlg)
            frmPrint.ShowDialog()
            frmPrint.Dispose()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            'マウスカーソルを通常に戻す
            Cursor.Current = Cursors.Default      'Arrow
            '進捗状況をOFFする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnPrint_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' セル選択の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgvRegister_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRegister.CellContentClick
        Try

            Dim frmResult As frmSCRA010002

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]dgvRegister_CellContentClick：開始", Nothing)

            ' Column 0 is toggled by hand on each click. RowIndex >= 0 excludes the header row,
            ' which reports -1.
            If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then

                ' A cell whose value is Nothing does not equal True here, so it becomes True on
                ' the first click.
                If dgvRegister.Rows(e.RowIndex).Cells(0).Value = True Then
                    dgvRegister.Rows(e.RowIndex).Cells(0).Value = False
                Else
                    dgvRegister.Rows(e.RowIndex).Cells(0).Value = True
                End If

            End If

            '受付列をクリックする場合、明細画面を表示
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                '進捗状況をONする。
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                '選択した行の明細を表示する

                frmResult = New frmSCRA010002(dstData, e.RowIndex, bDispFlg, intDicideFlg)
                ' The detail dialog receives the whole dataset and the clicked grid row index, so
                ' grid row order has to match the data row order.
                frmResult.ShowDialog()
                frmResult.Dispose()

                ' The grid is rebuilt after the dialog closes so that edits made in it are shown.
                setDataGridView()

                '進捗状況をOFFする。
                clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            End If


        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            'マウスカーソルを通常に戻す
            Cursor.Current = Cursors.Default      'Arrow
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]dgvRegister_CellContentClick：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' 一覧の「途中保存」ボタンクリック処理。
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStore.Click

        ' Saves the current list as work data after confirmation.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnStore_Click：開始", Nothing)

            '進捗状況をONする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                ' The restore-related button is hidden as soon as the save is confirmed, before
                ' validation.
                btnRecoverCsvOut.Hide()     '「既存データ読込」

                ' When validation fails, nothing is saved; Finally still hides the progress bar.
                If chkWorkData() = False Then Exit Sub

                ' The success message appears only when workDataInsert returns True.
                If workDataInsert() = True Then
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), Windows.Forms.MessageBoxIcon.Asterisk, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)         '情報（メッセージ）
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '進捗状況をOFFする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnStore_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 一覧の「既存データ読込」ボタンクリック処理。
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnRestore_Click(sender As System.Object, e As System.EventArgs) Handles btnRestore.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnRestore_Click：開始", Nothing)

            '進捗状況をONする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Restoring replaces the grid contents, so confirmation is asked first, with Cancel as
            ' the default button.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                dgvRegister.Rows.Clear()

                ' WorkDataSearch fills dstData from the saved work data before any button state is
                ' decided.
                WorkDataSearch(dstData)

                'ボタン制御
                dispParts(False)

                ' With no saved base rows, a warning is shown and decide and print stay hidden;
                ' dispParts(False) has already been applied.
                If dstData.Tables(T_JKSDAITYO_BASE).Rows.Count = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)         '警告（メッセージ）
                    btnDecide.Hide()     '「決定」
                    btnPrint.Hide()      '「試算表」
                    Exit Sub
                End If

                ' The grid is rebuilt only when at least one base row was restored.
                setDataGridView()

                'ボタン表示
                btnStore.Show()
                btnIns.Show()
                btnDelete.Show()
                btnCopy.Show()
                btnDecide.Show()

                '読込時に設定されているフラグを変更する
                bDispFlg = True

                ' The display flag is set to True after loading, matching the state after a CSV
                ' import.
                setDisplayMode(bDispFlg)       '確認画面から戻ってきた場合、確認をクリアする

                'ボタン制御
                dispParts(True)
                '   「既存データ読込」　表示
                btnRecoverCsvOut.Show()

                '固定列セット
                dgvRegister.Columns(4).Frozen = True

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '進捗状況をOFFする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnRestore_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 一覧の「クリア」ボタンクリック処理。
    ''' </summary>
    ''' <param name="sender">オブジェクト</param>
    ''' <param name="e">イベント引数</param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnClear_Click：開始", Nothing)

            '進捗状況をONする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Clearing discards everything on the screen, so it requires confirmation, with Cancel
            ' as the default button.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' All five tables are emptied and the dataset is committed, leaving the same empty
                ' state as before an import.
                dstData.Tables(T_JKSDAITYO_SYUNYU).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_BASE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_STATE).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_KASAN).Rows.Clear()
                dstData.Tables(T_JKSDAITYO_DETAIL).Rows.Clear()
                dstData.AcceptChanges()

                dgvRegister.Rows.Clear()

                ' The bulk check box and the list-only buttons are reset, so the screen matches
                ' its starting state.
                chkAll.Checked = False '「一括」

                btnCopy.Hide()       '「コピー」
                btnDelete.Hide()     '「削除」
                btnPrint.Hide()      '「試算表」
                btnDecide.Hide()     '「決定」
                btnRecoverCsvOut.Hide()     '「既存データ読込」

                ' The display mode is reset just as after a missing-file import.
                bDispFlg = True
                setDisplayMode(bDispFlg)       '確認画面から戻ってきた場合、確認をクリアする

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '進捗状況をOFFする。
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][受給資格申請]btnClear_Click：終了", Nothing)
        End Try

    End Sub
#End Region

End Class
