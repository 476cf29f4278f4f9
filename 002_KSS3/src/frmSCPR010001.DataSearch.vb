' Loads one school's report data from its database file into in-memory datasets, writes that data
' to CSV, copies it into the work tables, and resets the screen. InitMakeTable must run first. It
' builds three datasets from table layouts: display, decision and stop/resume. DataSearch fills
' them by table name, and CsvFileOut, WorkDataInsert and ClearDispData read or empty the same
' tables. DataSearch also sets g_iSchoolSerialNo, which it passes to its query builders and stores
' in report parameter slot 4. The Create*Table helpers add one default row when the database holds
' none, so later code can read row 0 of T_JISSEIKIINFO and T_KANENDO_SIKYU_INFO.
Imports System.IO
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsLogCommon
Imports KSS3.clsCsvCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsDefine
Imports KSS3.clsDBCommon.clsDBCommonException
Imports KSS3.clsReportCommon
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section


Partial Public Class frmSCPR010001

    Inherits Form


    '--------------------------------------------------------
    '表示用データテーブル
    '--------------------------------------------------------

    '--------------------------------------------------------
    '決定情報データテーブル
    '--------------------------------------------------------


    '--------------------------------------------------------
    '交付決定金額（確定）
    '--------------------------------------------------------

    '--------------------------------------------------------
    '実績金額
    '--------------------------------------------------------

    '学校マスタの連番
    '修正回数
    '交付状態管理の連番（最新レコード）

    '★★★★★停止情報テーブル追加★★★★★
    '停止・再開データセット

    Private Function DataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet, Optional ByVal iDispMode As Integer = 1) As Integer
        ' Reads the latest state record and decides from the display mode whether to continue. It
        ' then fills the display tables, followed by the decision and stop/resume datasets. It
        ' returns 0 when data was loaded and 3 when the caller should skip the initial display. A
        ' 3 comes in display or decide mode when there is no state record or its STATUS is "3",
        ' and in any mode when T_JKSDAITYO_BASE comes back empty. Query exceptions are rethrown
        ' after the end trace is logged.
        Const FUNCTION_NAME As String = "DataSearch"

        '進捗フォルダ格納用データテーブル
        Dim intRetCode As Integer = 0
        Dim dtSptFld As New DataTable

        Try
            'データ検索（進捗フォルダ格納情報）

            Dim strStatus As String
            Dim intRtn As Integer = 0
            Dim dtStateManage As DataTable
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]" & FUNCTION_NAME & "：開始", Nothing)

            'T_STATE_MANAGE情報取得処理追加
            dtStateManage = New DataTable
            ' Only the first returned row is used. Its SERIAL_NUMBER becomes the school serial
            ' that the later queries in this method are keyed on.
            pDbAcr.Fill(CreateSQL_SelectStateManage_GetJissekiHoukoku(), dtStateManage)

            'SERIAL_NUMBERを取得（存在しないならば0を返す）
            If dtStateManage.Rows.Count > 0 Then
                ' A serial of 0 stands for no state record. STATUS is kept as text and compared
                ' with "3" below.
                Me.g_iSchoolSerialNo = CInt(dtStateManage.Rows(0)("SERIAL_NUMBER"))
                strStatus = CStr(dtStateManage.Rows(0)("STATUS"))
            Else
                Me.g_iSchoolSerialNo = 0
                strStatus = ""
            End If
            ' Report parameter slot 4 carries the same serial, including 0 when no record exists.
            Me.g_arReportsParam(4) = Me.g_iSchoolSerialNo

            ' Search mode only shows a message and keeps loading: MSG_022 when STATUS is "3",
            ' MSG_023 otherwise, and none when the serial is 0. Display and decide modes return 3
            ' at once for a missing or status-3 record, leaving dstData unfilled.
            If iDispMode = enDispMode.eSearch Then
                '審査状態の取得
                'STATUS取得処理変更
                If Me.g_iSchoolSerialNo > 0 Then
                    '確定済みの場合
                    If strStatus = "3" Then
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_023", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                'データ読込確定直後であれば、必ずデータがある。
                '作業データがないか、確定データの場合は次頁へ
                If Me.g_iSchoolSerialNo = 0 OrElse strStatus = "3" Then
                    'STATUS = 3 : 交付決定
                    Return 3
                End If
            End If

            'T_JKSDAITYO_BASE取得–予定情報 基本情報
            pDbAcr.Fill(CreateSQL_SelectJksDaityo_Base(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))
            '申請データが存在する場合
            If dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                '予定情報明細取得
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_DETAIL"))
                '予定情報状態取得
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_State(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_STATE"))
                '予定情報停止情報取得
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_Teishi(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_TEISHI"))
                '予定情報加算情報取得
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_Kasan(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_KASAN"))
                'グループIF情報の取得
                pDbAcr.Fill(CreateSQL_SelectGroupInfo(iDispMode, Me.g_iSchoolSerialNo), dstData.Tables("T_GROUP_INFO"))

                'ADD 2013/06/22 詳細情報取得に１回目チェック条件を追加 -------------
                If iDispMode = enDispMode.eSearch Then

                    '実績情報テーブル作成処理
                    CreateKojinInfoTable()
                    '申請合計情報の作成
                    CreateKojinGokeiInfoTable()

                ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                    '個人合計情報の取得（作業データ）

                    '申請情報の取得
                    pDbAcr.Fill(CreateSQL_SelectShinseiInfo_BySchoolSerialNo(Me.g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))
                    '個人交付情報の取得
                    pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo(Me.g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))
                    '個人交付合計情報の取得
                    pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo(Me.g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                End If

                '実績金額テーブルの再構成
                pDbAcr.Fill(CreateSQL_SelectJissekiInfo(), dstData.Tables("T_JISSEIKIINFO"))
                ' The Create*Table helpers write to Me.g_dstData, while this check reads dstData.
                ' The created row lands in the checked table only when the caller passes g_dstData
                ' as dstData.
                If dstData.Tables("T_JISSEIKIINFO").Rows.Count = 0 Then
                    '新規に作成する

                    CreateJissekiInfoTable()
                End If

                '関連度支給
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo(), dstData.Tables("T_KANENDO_SIKYU_INFO"))
                ' With no stored row, a default row with APPLY_TIMES 0 is added. With a stored
                ' row, search mode after STATUS "3" overwrites APPLY_KINGAKU of row 0 with
                ' DECIDE_KINGAKU. This happens in memory only.
                If dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                    '関連度支給がありませんので、作成する

                    CreatekanendoSikyuInfoTable()
                Else
                    'データありの場合で確定済みの場合には、申請金額＝決定金額に
                    If iDispMode = enDispMode.eSearch AndAlso strStatus = "3" Then
                        dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("APPLY_KINGAKU") = dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("DECIDE_KINGAKU")
                    End If
                End If

                '決定情報を取得する前に交付決定の最新のSERIALと、交付申請の最大状態管理区分の確定時申請回数を取得
                Dim dtLatestKoufu As New DataTable
                pDbAcr.Fill(CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(iDispMode, Me.g_iSchoolSerialNo), dtLatestKoufu)
                ' The query must return a row with non-null values, or Rows(0) or CInt throws.
                ' MAX_SERIAL_NUMBER is kept on the form for later use.
                Me.g_iLatestKoufuStateSerialNo = CInt(dtLatestKoufu.Rows(0)("MAX_SERIAL_NUMBER"))
                ' MAX_APPLY_TIMES selects which decided records the four following queries load
                ' into g_dstDecide.
                Dim maxApplyTimes As Integer = CInt(dtLatestKoufu.Rows(0)("MAX_APPLY_TIMES"))

                '交付決定情報
                'ADD　Start　BUNSYO_NOの取得変更　追加
                pDbAcr.Fill(CreateSQL_SelectKoufuInfo_Decide(maxApplyTimes), Me.g_dstDecide.Tables("T_KOUFUINFO"))
                'ADD End

                '個人交付情報
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo_Decide(maxApplyTimes), Me.g_dstDecide.Tables("T_KOJINKOUFUINFO"))
                '個人交付合計情報
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo_Decide(maxApplyTimes), Me.g_dstDecide.Tables("T_KOJINKOUFUGOKEIINFO"))
                '関連度支給
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo_Decide(maxApplyTimes), Me.g_dstDecide.Tables("T_KANENDO_SIKYU_INFO"))

                '停止再開テーブルにデータを設定する
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_TeishiInfo(), Me.g_dstTeishiInfo.Tables("T_JKSDAITYO_TEISHI"))

            Else
                'データがない場合他の初期表示データを無視
                intRetCode = 3
            End If

            ' intRetCode is 0 here unless the base table was empty. In that case none of the
            ' detail, decision or stop/resume tables were filled.
            Return intRetCode

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]" & FUNCTION_NAME & "：終了", Nothing)
        End Try

    End Function


    ''' <summary>
    ''' Builds the CSV as a list of string arrays. It starts with the header lines from
    ''' getCsvHeaderInfoArray. Unless the mode is eCancel, it then adds one summary line, one
    ''' T_KANENDO_SIKYU_INFO line and one line per person, each data line starting with "1". In
    ''' cancel mode only the header lines are written. All data comes from g_dstData.
    ''' </summary>
    Private Sub CsvFileOut(Optional ByVal p_intDispMode As Integer = 2)
        Const FUNCTION_NAME As String = "CsvFileOut"
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]" & FUNCTION_NAME & "：開始", Nothing)
            Dim objSet As ArrayList
            Dim drHeader As DataRow
            Dim drKanendo As DataRow
            Dim drArray As ArrayList

            drArray = New ArrayList

            ' The report date is taken from dtpReportDay's text, so a text CDate cannot parse
            ' throws before any line is built.
            objSet = getCsvHeaderInfoArray(g_strCsvFileName, CDate(Me.dtpReportDay.Text), _intShoriNendo, Me.g_iSchoolSerialNo, Me.g_iModifyNo)
            ''確定ボタン押下時にCSV出力
            If p_intDispMode <> enDispMode.eCancel Then
                'メインデータが一行なので、直接データをとる
                drHeader = Me.g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
                ' Row 0 is read without a count check, relying on DataSearch having loaded or
                ' created it.
                drArray.Add("1")
                drArray.Add(drHeader.Item("BUNSYO_NO").ToString())
                drArray.Add(drHeader.Item("DECIDE_DAY").ToString())

                '状態
                drArray.Add(drHeader.Item("STATUS").ToString())
                '人数
                drArray.Add(drHeader.Item("STUDENT_CNT").ToString())
                '実績金額
                drArray.Add(drHeader.Item("JISSEIKI_AMOUNT").ToString())
                ' ToArray copies the current values into a new array. Clearing drArray afterwards
                ' therefore leaves the added line intact, and the same list is reused for every
                ' line.
                objSet.Add(drArray.ToArray)
                drArray.Clear()
                'テンプレートの２行目
                drKanendo = Me.g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                drArray.Add("1")
                drArray.Add(drKanendo.Item("APPLY_TIMES").ToString())
                '申請金額
                drArray.Add(drKanendo.Item("APPLY_KINGAKU").ToString())
                '決定金額
                drArray.Add(drKanendo.Item("DECIDE_KINGAKU").ToString())
                '備考
                drArray.Add(drKanendo.Item("BIKOU").ToString())
                objSet.Add(drArray.ToArray)
                drArray.Clear()

                Dim selShinseiINFO() As DataRow
                Dim selKojinKoufu() As DataRow

                Dim drKojinKoufu As DataRow
                Dim strCertification As String


                ' Lines follow the order of T_JKSDAITYO_BASE. A person is written only when both
                ' T_SHINSEIINFO and T_KOJINKOUFUINFO hold a row with the same CERTIFICATION_ID;
                ' otherwise that person is left out without notice. Only the first match in each
                ' table is used.
                For Each drKojinKoufu In Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                    ' Single quotes in the ID are doubled below because DataTable.Select parses
                    ' the filter as an expression with quoted literals. An ID such as ab'c would
                    ' otherwise end the literal early.
                    strCertification = drKojinKoufu.Item("CERTIFICATION_ID").ToString
                    '申請情報の取得
                    selShinseiINFO = Me.g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & strCertification.Replace("'", "''") & "'")
                    '個人交付情報の取得
                    selKojinKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertification.Replace("'", "''") & "'")
                    If selShinseiINFO.Length > 0 AndAlso selKojinKoufu.Length > 0 Then
                        ' Each person line has 66 fields: the leading "1", eleven application and
                        ' grant fields, 48 values for suffixes 1 to 12, and six totals and
                        ' remarks. APPLY_DAY and START_YM go through CDate, so an empty or
                        ' non-date value throws and stops the whole export.
                        drArray.Add("1")
                        '証明書ID
                        drArray.Add(selKojinKoufu(0).Item("CERTIFICATION_ID"))
                        '申請者SERIAL
                        drArray.Add(selShinseiINFO(0).Item("SERIAL_NUMBER").ToString)
                        '申請日
                        drArray.Add(Format(CDate(selShinseiINFO(0).Item("APPLY_DAY").ToString), "yyyy/MM/dd"))
                        '申請区分
                        drArray.Add(selShinseiINFO(0).Item("APPLY_KUBUN").ToString)
                        '開始年月
                        drArray.Add(Format(CDate(selShinseiINFO(0).Item("START_YM").ToString), "yyyy/MM"))
                        '状態
                        drArray.Add(selShinseiINFO(0).Item("STATUS").ToString)
                        '認定調査時間
                        drArray.Add(selShinseiINFO(0).Item("SETVALUE9").ToString)
                        '要支援分類
                        drArray.Add(selShinseiINFO(0).Item("SETVALUE10").ToString)
                        '申請文書番号
                        drArray.Add(selKojinKoufu(0).Item("APPLY_BUNSYO_NO"))
                        '決定文書番号
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_BUNSYO_NO"))
                        '申請金額
                        drArray.Add(selKojinKoufu(0).Item("APPLY_KINGAKU"))
                        '全項目
                        For i As Integer = 1 To 12
                            ' Columns are interleaved per suffix: BASE_1, ADDA_1, ADDB_1, ADDC_1,
                            ' BASE_2 and so on, not grouped by kind.
                            drArray.Add(selKojinKoufu(0).Item("BASE_" & i.ToString))
                            drArray.Add(selKojinKoufu(0).Item("ADDA_" & i.ToString))
                            drArray.Add(selKojinKoufu(0).Item("ADDB_" & i.ToString))
                            drArray.Add(selKojinKoufu(0).Item("ADDC_" & i.ToString))
                        Next
                        '決定額の合計を出す
                        '基本単位数
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_BASE_SUM"))
                        'I加算
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_ADDA_SUM"))
                        'Ⅱ加算
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_ADDB_SUM"))
                        'Ⅲ加算
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_ADDC_SUM"))
                        '１ヶ月分の単位数
                        drArray.Add(selKojinKoufu(0).Item("DECIDE_SUM"))
                        '備考
                        drArray.Add(selKojinKoufu(0).Item("BIKOU"))

                        objSet.Add(drArray.ToArray)
                        drArray.Clear()

                    End If

                Next
            End If

            '出力パスのフォルダ存在チェック
            If funcCheckFolder(Me.g_OutputPath) = False Then
                ' When the folder check fails, the method returns without writing and without
                ' raising an error.
                Exit Sub
            End If

            ' The folder is joined with the current value of g_strCsvFullFileName and stored back
            ' into that field, so after this line it holds the full path.
            Me.g_strCsvFullFileName = Path.Combine(Me.g_OutputPath, Me.g_strCsvFullFileName) 'パス＋ファイル名取得

            OutputCSV(Me.g_strCsvFullFileName, objSet, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]" & FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the three datasets from column layouts read out of the school database file, without
    ''' loading rows. It replaces any earlier g_dstData. Each display table gets an extra decimal
    ''' ROW_ID column; the decision and stop/resume tables do not.
    ''' </summary>
    Private Sub InitMakeTable()
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]InitMakeTable：開始", Nothing)

            '表示用データテーブルの作成

            Me.g_dstData = New DataSet()

            '進捗フォルダ格納テーブル
            Dim dtStateManage As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_STATE_MANAGE")
            'ROW_ID追加
            dtStateManage.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))


            '申請情報テーブル
            Dim dtShinseiInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_SHINSEIINFO")
            'ROW_ID追加
            dtShinseiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '享受者台帳
            Dim dtJksDaityoBase As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_BASE")
            'ROW_ID追加
            dtJksDaityoBase.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            ' Only T_JKSDAITYO_BASE also gets STATUS. Columns.Add throws on a duplicate name, so
            ' its schema must not already contain a STATUS column.
            dtJksDaityoBase.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))


            Dim dtJksDaityoStatus As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_STATE")
            'ROW_ID追加
            dtJksDaityoStatus.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityoKasan As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_KASAN")
            'ROW_ID追加
            dtJksDaityoKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityoDetail As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            'ROW_ID追加
            dtJksDaityoDetail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '★★★享受者台帳の停止追加★★★
            Dim dtJksDaityoTeishi As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            'ROW_ID追加
            dtJksDaityoTeishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '個人交付情報テーブル
            Dim dtKojinKoufu As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KOJINKOUFUINFO")
            'ROW_ID追加
            dtKojinKoufu.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            '個人交付合計情報テーブル
            Dim dtKojinKoufuGokei As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            'ROW_ID追加
            dtKojinKoufuGokei.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '実績情報テーブル
            'DB接続してSELECT文を発行し、フィールド構成を元にデータテーブルを作成
            Dim dtJissekiInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JISSEIKIINFO")
            'ROW_ID追加
            dtJissekiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '関連度支給情報テーブル
            'DB接続してSELECT文を発行し、フィールド構成を元にデータテーブルを作成
            Dim dtKanendoSikyuInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            'ROW_ID追加
            dtKanendoSikyuInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            'グループIF情報テーブル
            'DB接続してSELECT文を発行し、フィールド構成を元にデータテーブルを作成
            Dim dtGroupInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_GROUP_INFO")
            'ROW_ID追加
            dtGroupInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '地域管理機能追加
            '進捗フォルダ格納テーブル
            Me.g_dstData.Tables.Add(dtStateManage)
            '申請情報テーブル
            Me.g_dstData.Tables.Add(dtShinseiInfo)

            '享受者台帳
            Me.g_dstData.Tables.Add(dtJksDaityoBase)
            ' The other methods look these tables up by name, so they only find them once they are
            ' added here.
            Me.g_dstData.Tables.Add(dtJksDaityoStatus)
            Me.g_dstData.Tables.Add(dtJksDaityoKasan)
            Me.g_dstData.Tables.Add(dtJksDaityoDetail)
            '★★★★★停止追加★★★★★
            Me.g_dstData.Tables.Add(dtJksDaityoTeishi)

            Me.g_dstData.Tables.Add(dtKojinKoufu)
            Me.g_dstData.Tables.Add(dtKojinKoufuGokei)
            Me.g_dstData.Tables.Add(dtJissekiInfo)
            Me.g_dstData.Tables.Add(dtKanendoSikyuInfo)
            Me.g_dstData.Tables.Add(dtGroupInfo)


            '決定情報のテーブル作成
            Me.g_dstDecide = New DataSet

            ' A DataTable can belong to one DataSet only, so the schemas are fetched again instead
            ' of sharing the g_dstData tables. These copies receive the decided records DataSearch
            ' selects by apply count.
            Dim dtKoufuInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KOUFUINFO")
            Dim dtKojinKoufuInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KOJINKOUFUINFO")
            Dim dtKojinKoufuGokeiInfo As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            Dim dtKanendoSikyuInfoDecide As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            Me.g_dstDecide.Tables.Add(dtKoufuInfo)
            Me.g_dstDecide.Tables.Add(dtKojinKoufuInfo)
            Me.g_dstDecide.Tables.Add(dtKojinKoufuGokeiInfo)
            Me.g_dstDecide.Tables.Add(dtKanendoSikyuInfoDecide)

            '停止再開情報のテーブル作成する
            Me.g_dstTeishiInfo = New DataSet

            ' This copy of T_JKSDAITYO_TEISHI is filled by a different query than the one in
            ' g_dstData, and the two are kept apart.
            Dim dtJkdTeishi As DataTable = funcGetDBTableSchema(Me.g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            Me.g_dstTeishiInfo.Tables.Add(dtJkdTeishi)


        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]InitMakeTable：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the loaded report into the work tables in one transaction. It first removes the old
    ''' work data and inserts a new work state record. Then, for each person in T_JKSDAITYO_BASE, it
    ''' inserts an application row, a confirmation record and, when one exists, a personal grant
    ''' row. Last come the summary row and the T_KANENDO_SIKYU_INFO row. Success commits and shows
    ''' MSG_003; any failure rolls back, shows MSG_024 and rethrows.
    ''' </summary>
    Private Sub WorkDataInsert()
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataInsert：開始", Nothing)
            Using db As New clsDBCommon
                Try
                    db.Open(Me.g_strSchoolFile)
                    ' WorkDataDelete runs inside this transaction, so a later failure also
                    ' restores the deleted work data.
                    db.BeginTransaction()
                    '-----------------------------------------------------------
                    '作業用データセットをデータベースに格納
                    '-----------------------------------------------------------
                    '★★配分合計情報の登録は他の処理で行なう
                    'T_WORK_STATE_MANAGEの削除
                    WorkDataDelete(db)

                    'state_Manage SERIAL_NUMBERの最大値を取得する

                    '作業用データテーブルに更新処理
                    Dim intWork_Serial As Integer
                    Dim dtStateMax As New DataTable

                    db.Fill(CreateSQL_SelectWorkStateManage_GetMaxSerialNo(), dtStateMax)

                    ' The new work serial is the current maximum plus one, so SRL_MAX 4 gives 5.
                    ' Every application row inserted below is tied to this serial.
                    intWork_Serial = dtStateMax.Rows(0)("SRL_MAX") + 1

                    db.Execute(CreateSQL_InsertWorkStateManage(intWork_Serial))

                    Dim intKakuteiRecord As Integer = 0
                    Dim dtGetKakuteiRecord As New DataTable
                    '確定レコードの最大SeqNoの取得
                    db.Fill(CreateSQL_GetWorkKakuteiRecordMax(), dtGetKakuteiRecord)
                    ' Confirmation sequence numbers continue from SEQ_MAX. With SEQ_MAX 10 and
                    ' three people, records 11, 12 and 13 are inserted in base-table order.
                    intKakuteiRecord = CInt(dtGetKakuteiRecord.Rows(0)("SEQ_MAX"))
                    'カーソルの破棄（グループ化に変更)
                    Dim drKojinKoufu As DataRow
                    Dim strCertificationID As String

                    Dim i As Integer

                    For Each drKojinKoufu In Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        ' A null CERTIFICATION_ID makes this String assignment throw, which rolls
                        ' back the whole transaction.
                        strCertificationID = drKojinKoufu("CERTIFICATION_ID")
                        intKakuteiRecord = intKakuteiRecord + 1
                        Dim dtGetSHINSEI_Serial As New DataTable

                        '作業用データの個人交付情報の更新
                        db.Fill(CreateSQL_GetWorkShinseiInfoMax(strCertificationID), dtGetSHINSEI_Serial)

                        ' Each person's application serial is that person's own maximum plus one.
                        ' The same value ties the confirmation record and the grant row to the new
                        ' application row.
                        i = dtGetSHINSEI_Serial.Rows(0)("SERIAL_MAX") + 1

                        db.Execute(CreateSQL_InsertWorkShinseiInfo(strCertificationID, i, intWork_Serial))

                        db.Execute(CreateSQL_InsertWorkKakuteiRecord(intKakuteiRecord, strCertificationID, CInt(i)))

                        Dim selKojinKoufu() As DataRow
                        '個人交付情報の取得
                        selKojinKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationID.Replace("'", "''") & "'")
                        ' A person without a T_KOJINKOUFUINFO row still gets the application and
                        ' confirmation rows; only the grant row is skipped.
                        If selKojinKoufu.Length > 0 Then
                            db.Execute(CreateSQL_InsertWorkKojinKoufuInfo(selKojinKoufu(0), CInt(i)))
                        End If

                    Next


                    '実績情報の配分をテンポラリに格納
                    db.Execute(CreateSQL_InsertWorkJissekiInfo(Me.g_dstData.Tables("T_JISSEIKIINFO").Rows(0)))

                    '関連度支給情報の格納
                    db.Execute(CreateSQL_InsertWorkKanendoSikyuInfo(Me.g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)))

                    db.Commit()

                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Catch ex As Exception
                    ' Rollback undoes the delete and all inserts. The outer handler then warns the
                    ' user and rethrows to the caller.
                    db.Rollback()
                    Throw ex
                Finally
                    db.Close()
                End Try
            End Using
        Catch ex As Exception
            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_024", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]WorkDataInsert：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the T_JISSEIKIINFO row used when none is stored. It fills the school keys from form
    ''' fields, STATUS "0" and STUDENT_CNT as the number of T_JKSDAITYO_BASE rows. JISSEIKI_AMOUNT
    ''' is the sum of DECIDE_SUM over T_KOJINKOUFUINFO. The row goes into Me.g_dstData regardless of
    ''' which dataset DataSearch was given.
    ''' </summary>
    Private Sub CreateJissekiInfoTable()
        Dim intSum As Long = 0
        Dim intWork As Long = 0

        Try

            '新規に作成する
            Dim drJiseki As DataRow
            drJiseki = Me.g_dstData.Tables("T_JISSEIKIINFO").NewRow

            With drJiseki
                .Item("TDFK_ID") = _strTDFKCode
                .Item("SCHOOL_SYU") = _strSchoolShu
                .Item("SCHOOL_ID") = _strSchoolCode
                .Item("COURSE") = _strSchoolCource
                .Item("TARGET_YEAR") = _intShoriNendo
                .Item("DELETE_FLG") = 0
                .Item("STATUS") = "0"
                .Item("STUDENT_CNT") = Me.g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count
                '実績金額の計算
                Dim drKojinKoufuKei As DataRow
                For Each drKojinKoufuKei In Me.g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                    If CheckSetValue(drKojinKoufuKei("DECIDE_SUM")) Then
                        ' Values failing CheckSetValue or Long parsing are skipped, not treated as
                        ' errors. For example, DECIDE_SUM values 1200, empty and 800 give 2000.
                        ' The sum is Long, so totals beyond the Integer range still fit.
                        If Long.TryParse(drKojinKoufuKei("DECIDE_SUM").ToString(), intWork) Then
                            intSum = intSum + intWork
                        End If
                    End If

                Next
                .Item("JISSEIKI_AMOUNT") = intSum
            End With

            Me.g_dstData.Tables("T_JISSEIKIINFO").Rows.Add(drJiseki)

            ' AcceptChanges acts on the whole dataset, so pending changes in every g_dstData
            ' table, not only this row, are marked unchanged.
            Me.g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Adds a default T_KANENDO_SIKYU_INFO row with the school keys, APPLY_TIMES 0 and DELETE_FLG
    ''' 0. The amount and remark columns keep whatever defaults the schema gives them. As above,
    ''' AcceptChanges marks all of g_dstData unchanged.
    ''' </summary>
    Private Sub CreatekanendoSikyuInfoTable()

        Try

            '新規に作成する
            Dim drKanendo As DataRow
            drKanendo = Me.g_dstData.Tables("T_KANENDO_SIKYU_INFO").NewRow

            With drKanendo
                .Item("TDFK_ID") = _strTDFKCode
                .Item("SCHOOL_SYU") = _strSchoolShu
                .Item("SCHOOL_ID") = _strSchoolCode
                .Item("COURSE") = _strSchoolCource
                .Item("TARGET_YEAR") = _intShoriNendo
                .Item("APPLY_TIMES") = 0
                .Item("DELETE_FLG") = 0
            End With

            Me.g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add(drKanendo)

            Me.g_dstData.AcceptChanges()


        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Resets the screen and in-memory data before a new search. Amounts go to zero, the report
    ''' date to today, and the grid is emptied with its scroll bars off. The three datasets lose
    ''' their rows but keep their tables and columns, so InitMakeTable need not run again.
    ''' InitMakeTable must have run once, since Clear is called on the datasets directly.
    ''' </summary>
    Private Sub ClearDispData()
        Try
            '取得した交付額をクリア
            Me.g_lKoufuDecideAmount = 0
            Me.g_lJissekiAmount = 0


            '基本情報
            '文書提出日
            Dim dteSetAria As DateTime

            With Me
                dteSetAria = Date.Today

                .dtpReportDay.Value = dteSetAria

                'リスト
                .dgvList.Rows.Clear()

                .dgvList.ScrollBars = ScrollBars.None


                '作業用の期間データをクリア
                '情報テーブル
                Me.g_dstData.Clear()
                Me.g_dstData.AcceptChanges()
                Me.g_dstDecide.Clear()
                Me.g_dstDecide.AcceptChanges()
                Me.g_dstTeishiInfo.Clear()
                Me.g_dstTeishiInfo.AcceptChanges()

                '集計情報のクリア
                '人数
                .txtStudentNum.Text = String.Empty
                '申請額計
                .txtApplySum.Text = String.Empty
                '申請額
                .txtApplyAmount.Text = String.Empty
                '関連度知支給額
                .txtKanendoSum.Text = String.Empty
                '交付決定額
                .txtDecideSum.Text = String.Empty
                '不足額
                .txtShortSum.Text = String.Empty
                '備考
                .txtBikou.Text = String.Empty

            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


End Class
