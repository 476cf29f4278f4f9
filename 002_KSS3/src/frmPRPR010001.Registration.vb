' Loads, converts and exports one school's grant results between the school information database
' and the form's DataSets. DataSearch uses the serial number from the state management table as
' the key for every later query, and fills g_dstData and g_dstDecide. CreateKojinGokeiInfoTable
' builds per-student total rows from the loaded detail rows. DataInsert runs one transaction: it
' checks the modify count and that totals exist, deletes and rewrites the state, application,
' individual, totals and confirmed records, then switches to mode 2. It then searches again on the
' same connection, redraws the screen and writes the CSV through CsvFileOut before it commits. The
' methods share the fields g_iSchoolSerialNo, g_iModifyNo, g_iCsvModifyNo and
' g_strCsvOutFullFileName, so the order in which they are called decides which values each one
' sees.
Option Explicit On

Imports System.IO
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDefine
Imports KSS3.clsLogCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsSQLCommon
Imports KSS3.clsPRPR010001SQLCommon
Imports KSS3.clsCsvCommon

Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

    'フォームID

    Private g_iModifyNo As Integer                   '認定情報テーブルの更新番号

    ''' <summary>
    ''' データ検索処理
    ''' <para>作成情報：2014/01/10</para>
    ''' <para>改定情報：</para>
    ''' </summary>
    Private Sub DataSearch(ByRef g_dstData As DataSet, ByVal iDispMode As Integer)

        Try

            ' Opens a connection only for this search and passes it to the overload that takes a
            ' clsDBCommon, which lets DataInsert reuse that overload inside its own open
            ' transaction.
            Using dbAcr As New clsDBCommon

                Try
                    '学校情報DBをオープン
                    dbAcr.Open(g_strSchoolFile)

                    DataSearch(dbAcr, g_dstData, iDispMode)

                Catch ex As Exception
                    dbAcr.Rollback()
                    Throw ex
                Finally
                    '学校情報DB切断
                    dbAcr.Close()
                End Try

            End Using

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' データ検索処理
    ''' <para>作成情報：2014/01/20</para>
    ''' <para>改定情報：</para>
    ''' </summary>
    Private Sub DataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet, ByVal iDispMode As Integer)

        Dim iMaxSaiNo As Integer     '最大交付者
        Dim iSaiShinCnt As Integer  '取自新規連番用
        Dim dtData As DataTable

        iMaxSaiNo = 0
        iSaiShinCnt = 0

        dtData = New DataTable

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]DataSearch：開始", Nothing)

            Dim dtLatestData As DataTable = New DataTable

            '状態管理テーブルから更新番号取得
            pDbAcr.Fill(CreateSQL_SelectStateManage_Touroku(iDispMode), dtLatestData)

            ' Takes SERIAL_NUMBER from the first row of the state query for this mode, so the
            ' query must return at least one row. The value becomes the shared g_iSchoolSerialNo
            ' and report parameter 4, and keys every following query.
            g_iSchoolSerialNo = CInt(dtLatestData.Rows(0).Item("SERIAL_NUMBER"))
            g_arReportsParam.Item(4) = g_iSchoolSerialNo

            ' In mode 1 a positive serial means data is already registered, so an information
            ' message is shown; loading still continues afterwards.
            If iDispMode = 1 Then
                'モード＝登録時に、開始対象データが存在する場合
                If g_iSchoolSerialNo > 0 Then
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_014", "", "", ""), Windows.Forms.MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                iMaxSaiNo = 0
            End If

            ' All later fills run only when this base table has rows. With an empty base, the
            ' detail, application, grant, result and decided tables are not filled by this call.
            pDbAcr.Fill(CreateSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))

            'テーブルにデータが存在する場合
            If dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                'モードが最新データ、確定済みデータのとき
                If iDispMode = 2 OrElse iDispMode = 3 Then
                    '状態管理テーブルから更新番号取得
                    pDbAcr.Fill(CreateSQL_SelectStateManage_BySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_STATE_MANAGE"))

                    ' For modes 2 and 3 the MODIFY_TIMES of the first state row is kept in
                    ' g_iCsvModifyNo. DataInsert later compares that field with the table's
                    ' current maximum.
                    If dstData.Tables("T_STATE_MANAGE").Rows.Count > 0 Then
                        g_iCsvModifyNo = CInt(dstData.Tables("T_STATE_MANAGE").Rows(0).Item("MODIFY_TIMES"))
                    End If

                End If

                '13)V2.0.0.G修正 直接入力対応 start
                pDbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_DETAIL"))
                '13)V2.0.0.G修正 直接入力対応 end

                '交付申請情報(T_SHINSEIINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectShinseiInfo_BySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))

                '個人交付情報(T_KOJINKOUFUINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))

                '個人交付合計情報(T_KOJINKOUFUGOKEIINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                '交付実績情報(T_JISSEIKIINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectJissekiInfo(), dstData.Tables("T_JISSEIKIINFO"))

                '当該年度支給情報(T_KANENDO_SIKYU_INFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo(), dstData.Tables("T_KANENDO_SIKYU_INFO"))

                '------------確定データの読み込み----------

                Dim dtApplyTimesData As New DataTable

                '学校分担金交付状況管理テーブルから確定申請回数取得
                pDbAcr.Fill(CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(iDispMode, g_iSchoolSerialNo), dtApplyTimesData)

                ' MAX_APPLY_TIMES from the first row is passed to each of the four _Decide queries
                ' below, which fill g_dstDecide rather than g_dstData.
                Dim iKakuteiApplyTimes As Integer = CInt(dtApplyTimesData.Rows(0).Item("MAX_APPLY_TIMES"))

                '-----------------------------------確定削除処理後にデータベースのデータ読み込み

                '交付情報テーブル
                pDbAcr.Fill(CreateSQL_SelectKoufuInfo_Decide(iKakuteiApplyTimes), g_dstDecide.Tables("T_KOUFUINFO"))

                '個人交付情報(T_KOJINKOUFUINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo_Decide(iKakuteiApplyTimes), g_dstDecide.Tables("T_KOJINKOUFUINFO"))

                '個人交付合計情報(T_KOJINKOUFUGOKEIINFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo_Decide(iKakuteiApplyTimes), g_dstDecide.Tables("T_KOJINKOUFUGOKEIINFO"))

                '当該年度支給情報(T_KANENDO_SIKYU_INFO)テーブル検索
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo_Decide(iKakuteiApplyTimes), g_dstDecide.Tables("T_KANENDO_SIKYU_INFO"))

            End If

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]DataSearch：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' ＣＳＶ出力実行
    ''' <para>作成情報：2014/01/10</para>
    ''' <para>改定情報：</para>
    ''' </summary>
    Private Sub CsvFileOut()

        Dim aryCSVData As ArrayList             'データセット
        Dim aryRowData As ArrayList             'データセット(1行分)
        Dim drData1 As DataRow                  '交付実績情報
        Dim drData2 As DataRow                  '当該年度支給情報
        Dim dr() As System.Data.DataRow         'データセットデータ.
        Dim drKojinData() As DataRow            '個人交付情報データセット
        Dim strCertificationId As String        '認定情報ID
        Dim drData As DataRow
        Dim iLoop1 As Integer

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CsvFileOut：開始", Nothing)

            'CSV出力用
            aryCSVData = New ArrayList

            'データセット(1行)
            aryRowData = New ArrayList

            'インスタンス生成
            aryCSVData = clsCsvCommon.getCsvHeaderInfoArray(g_strOutCsvFileName, CDate(dtpNotifyDay.Text), _intShoriNendo, g_iSchoolSerialNo, g_iModifyNo)

            '■交付実績情報▼
            drData1 = g_dstData.Tables("T_JISSEIKIINFO").Rows(0)

            ' aryCSVData starts with whatever getCsvHeaderInfoArray returns, built from the output
            ' name, notify date, processing year, serial and g_iModifyNo. Each data row appended
            ' after it begins with the data kind value "1".
            aryRowData.Add("1")                                         'データ区分(1:1行目)
            aryRowData.Add(drData1("BUNSYO_NO").ToString)               '交付決定文書番号
            aryRowData.Add(drData1("DECIDE_DAY").ToString)              '交付決定日
            aryRowData.Add(drData1("STATUS").ToString)                  '状態
            aryRowData.Add(drData1("STUDENT_CNT").ToString)             '生徒数
            aryRowData.Add(drData1("JISSEIKI_AMOUNT").ToString)         '交付実績額

            '配列に1行追加
            aryCSVData.Add(aryRowData.ToArray)

            'データセットクリア
            aryRowData.Clear()
            '■交付実績情報▲

            '■当該年度支給情報▼
            drData2 = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            ' Only the first row of T_KANENDO_SIKYU_INFO is written, as with T_JISSEIKIINFO above,
            ' so both tables need at least one row before this method runs.
            aryRowData.Add("1")                                         'データ区分(1:1行目)
            aryRowData.Add(drData2("APPLY_TIMES").ToString)             '申請回数
            aryRowData.Add(drData2("APPLY_KINGAKU").ToString)           '当該年度支給金額
            aryRowData.Add(drData2("DECIDE_KINGAKU").ToString)          '交付決定額内訳
            aryRowData.Add(drData2("BIKOU").ToString)                   '備考

            '配列に1行追加
            aryCSVData.Add(aryRowData.ToArray)

            'データセットクリア
            aryRowData.Clear()
            '■当該年度支給情報▲

            '■交付（内訳）情報▼
            For Each drData In CType(g_dstData.Tables("T_JKSDAITYO_BASE").Rows, System.Data.DataRowCollection)

                '認定ID
                strCertificationId = drData.Item("CERTIFICATION_ID").ToString()

                '交付申請情報
                dr = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" + strCertificationId + "'")

                '個人交付情報
                drKojinData = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" + strCertificationId + "'")

                ' A student gets a CSV row only when the certification ID matches both an
                ' application row and an individual grant row, and only the first match of each is
                ' used. A student missing either one is left out without any message.
                If dr.Length > 0 AndAlso drKojinData.Length > 0 Then
                    ' Each student row has 66 values: 12 leading fields up to the applied amount,
                    ' 48 monthly amounts from the loop, and 6 trailing decided totals and remarks.
                    aryRowData.Add("1")                                                                 'データ区分(1:1行目)
                    aryRowData.Add(drKojinData(0).Item("CERTIFICATION_ID"))                             '認定ID
                    aryRowData.Add(dr(0).Item("SERIAL_NUMBER").ToString())                              '連番
                    ' APPLY_DAY is parsed from its string form and written with day precision as
                    ' yyyy/MM/dd. START_YM two lines below keeps only year and month as yyyy/MM.
                    aryRowData.Add(Format(CDate(dr(0).Item("APPLY_DAY").ToString()), "yyyy/MM/dd"))     '申請年月
                    aryRowData.Add(dr(0).Item("APPLY_KUBUN").ToString())                                '申請区分
                    aryRowData.Add(Format(CDate(dr(0).Item("START_YM").ToString()), "yyyy/MM"))         '支給対象期間開始年月
                    aryRowData.Add(dr(0).Item("STATUS").ToString())                                     '状態
                    aryRowData.Add(dr(0).Item("SETVALUE9").ToString())                                  '非対象年度フラグ
                    aryRowData.Add(dr(0).Item("SETVALUE10").ToString())                                 '対象外フラグ
                    aryRowData.Add(drKojinData(0).Item("APPLY_BUNSYO_NO"))                              '申請分担金交付決定文書番号
                    aryRowData.Add(drKojinData(0).Item("DECIDE_BUNSYO_NO"))                             '交付決定分担金交付決定文書番号
                    aryRowData.Add(drKojinData(0).Item("APPLY_KINGAKU"))                                '申請額
                    ' Adds four columns per month in the order BASE, ADDA, ADDB, ADDC. Month 1
                    ' writes BASE_1, ADDA_1, ADDB_1 and ADDC_1 before any month 2 column, and
                    ' anything reading the file depends on this order.
                    For iLoop1 = 1 To 12
                        aryRowData.Add(drKojinData(0).Item("BASE_" & iLoop1.ToString()))                '基本額_①
                        aryRowData.Add(drKojinData(0).Item("ADDA_" & iLoop1.ToString()))                '加算額A_①
                        aryRowData.Add(drKojinData(0).Item("ADDB_" & iLoop1.ToString()))                '加算額B_①
                        aryRowData.Add(drKojinData(0).Item("ADDC_" & iLoop1.ToString()))                '加算額C_①
                    Next
                    aryRowData.Add(drKojinData(0).Item("DECIDE_BASE_SUM"))                              '交付決定基本額_計        V2.0.0.C 2014/05/22 修正
                    aryRowData.Add(drKojinData(0).Item("DECIDE_ADDA_SUM"))                              '交付決定加算額A_計       V2.0.0.C 2014/05/22 修正
                    aryRowData.Add(drKojinData(0).Item("DECIDE_ADDB_SUM"))                              '交付決定加算額B_計       V2.0.0.C 2014/05/22 修正
                    aryRowData.Add(drKojinData(0).Item("DECIDE_ADDC_SUM"))                              '交付決定加算額C_計       V2.0.0.C 2014/05/22 修正
                    aryRowData.Add(drKojinData(0).Item("DECIDE_SUM"))                                   '交付決定額               V2.0.0.C 2014/05/22 修正
                    aryRowData.Add(drKojinData(0).Item("BIKOU"))                                        '備考

                    '配列に1行追加
                    aryCSVData.Add(aryRowData.ToArray)

                    'データセットクリア
                    aryRowData.Clear()

                End If

            Next
            '■交付（内訳）情報▲

            '出力フォルダ確認
            If Not clsCommon.funcCheckFolder(g_OutputPath) Then
                ' When funcCheckFolder reports failure, no file is written and the method returns
                ' normally. DataInsert, which calls this method, therefore still goes on to
                ' commit.
                Exit Sub
            End If

            '出力フルパスのファイル名
            g_strCsvOutFullFileName = Path.Combine(g_OutputPath, g_strCsvOutFullFileName)

            'ＣＳＶ出力処理
            OutputCSV(g_strCsvOutFullFileName, aryCSVData, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CsvFileOut：終了", Nothing)

        End Try

    End Sub


    ''' <summary>
    ''' 個人交付合計情報テーブル作成
    ''' <para>作成情報：2014/02/04</para>
    ''' <para>改定情報：</para>
    ''' </summary>
    Private Sub CreateKojinGokeiInfoTable()

        Dim drBase As DataRow
        Dim drDetail() As DataRow   '交付内訳情報
        Dim drKojin() As DataRow    '個人交付情報
        Dim drInsert As DataRow
        Dim strCertificationId As String    '認定ID

        Dim iLop As Integer

        Try
            ' Appends one new T_KOJINKOUFUGOKEIINFO row per base row and does not remove rows
            ' already there. Running it twice on the same data adds a second total row per
            ' certification ID.
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CreateKojinGokeiInfoTable：開始", Nothing)

            For Each drBase In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                '大臣認定ID
                strCertificationId = CStr(drBase("CERTIFICATION_ID"))

                '選択した状態の対象生徒の交付内訳情報
                drDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCertificationId & "' ")

                '選択した状態の対象生徒の個人交付決定情報
                drKojin = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationId & "' ")

                '個人交付合計情報の行を作成
                drInsert = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow

                ' TARGET_YEAR and APPLY_TIMES come from the student's first individual grant row,
                ' so each base student needs one. SUM_n and DECIDE_SUM are copied from the first
                ' detail row only where CheckSetValue accepts the source; otherwise the new row
                ' keeps its column default.
                With drInsert
                    .Item("CERTIFICATION_ID") = drBase("CERTIFICATION_ID")                  '認定ID
                    .Item("TARGET_YEAR") = drKojin(0).Item("TARGET_YEAR")                   '支給対象年度     V2.0.0.C 2014/05/22 修正
                    .Item("APPLY_TIMES") = drKojin(0).Item("APPLY_TIMES")                   '対象回数
                    .Item("DELETE_FLG") = 0                                                 '削除フラグ


                    '支給決定額の算出は交付内訳情報取得件数が１件以上
                    If drDetail.Length > 0 Then
                        'V2.0.0.G 非課税世帯区分追加 2014/12/05 start
                        For iLop = 1 To 12
                            '月別の合計額
                            If Not CheckSetValue(drDetail(0).Item("TOTAL_AMOUNT_" & iLop.ToString())) Then
                                '入力された値が存在しない場合
                            Else
                                '入力された値が存在する場合
                                .Item("SUM_" & iLop.ToString()) = drDetail(0).Item("TOTAL_AMOUNT_" & iLop.ToString())
                            End If
                        Next

                        ' ALL_TOTAL goes to DECIDE_SUM under the same CheckSetValue rule as the
                        ' monthly copies above, where for example TOTAL_AMOUNT_7 fills SUM_7.
                        If Not CheckSetValue(drDetail(0).Item("ALL_TOTAL")) Then
                            '入力された値が存在しない場合
                        Else
                            '入力された値が存在する場合
                            .Item("DECIDE_SUM") = drDetail(0).Item("ALL_TOTAL")
                        End If
                        'V2.0.0.G 非課税世帯区分追加 2014/12/05 end
                    End If

                End With
                ' The rows stay in the Added state until AcceptChanges is called, which DataInsert
                ' does before it searches again.
                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(drInsert)
            Next

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CreateKojinGokeiInfoTable：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 実績確認データ変換処理
    ''' <para>作成情報：2014/01/30</para>
    ''' <para>改定情報：</para>
    ''' </summary>
    Private Function DataInsert(ByVal iDispMode As Integer) As Integer

        ' Return codes are 0 for committed, 1 for stopped by missing totals, 2 for overwrite
        ' cancelled and 3 for data changed since loading. iRet starts at 1, and exceptions are
        ' rethrown rather than returned.
        Dim iRet As Integer = 1

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]DataInsert：開始", Nothing)

            ' 学校情報DBオブジェクト生成
            Using dbAcr As New clsDBCommon
                Try
                    'ローカル変数--------
                    Dim bInsertFlg As Boolean = True    '「true」の場合、登録処理／「false」の場合、更新処理
                    Dim dtLatestData As DataTable       '学校別交付状況管理テーブルデータセット
                    Dim iSchoolSerialNo As Integer      '学校シリアル番号
                    Dim dtMaxData As DataTable          '修正回数の最大値のデータセット

                    Dim strCertificationId As String    '認定ID

                    Dim iLoop As Integer
                    '-----------------------------------------------------------------

                    'ローカル変数初期化
                    dtLatestData = New DataTable

                    '学校情報DBと接続する。
                    dbAcr.Open(g_strSchoolFile)

                    'トランザクション制御を開始する
                    dbAcr.BeginTransaction()

                    '状態管理テーブルから更新番号取得
                    dtLatestData.Clear()
                    dbAcr.Fill(CreateSQL_SelectStateManage_Touroku(iDispMode), dtLatestData)
                    ' This serial decides between insert and overwrite. A positive value asks the
                    ' user to confirm overwriting, with Cancel as the default button.
                    iSchoolSerialNo = CInt(dtLatestData.Rows(0).Item("SERIAL_NUMBER"))

                    If iSchoolSerialNo > 0 Then
                        '「登録対象データが存在している場合の確認メッセージ」
                        'クエッション表示：「すでに登録されています。上書きしますか？」
                        Select Case funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_011", "", "", ""), Windows.Forms.MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
                            ' Cancel rolls back the transaction just begun and returns 2. Any
                            ' other answer continues down the overwrite path, which deletes the
                            ' existing records before writing.
                            Case Windows.Forms.DialogResult.Cancel
                                dbAcr.Rollback()
                                iRet = 2  '「2」キャンセルの場合、処理を抜ける
                                Return iRet
                        End Select
                        bInsertFlg = False    '「false」の場合、更新処理
                    End If

                    '状態管理テーブル「修正回数の最大番号」を取得するSELECT文をDBへ発行
                    dtMaxData = New DataTable
                    dbAcr.Fill(CreateSQL_SelectStateManage_GetMaxModify(), dtMaxData)
                    ' MDFY_MAX is the highest modify count now in the state table. In mode 1, a
                    ' held g_iCsvModifyNo of 4 against a maximum of 5 rolls back and returns 3,
                    ' while 5 against 5 continues and stores 5 in g_iModifyNo for the header.
                    g_iModifyNo = CInt(dtMaxData.Rows(0).Item("MDFY_MAX"))


                    '具体的には以下のとおりとする。
                    'パラメータ修正回数 < 番号管理テーブル修正回数　:ロールバック。処理中断。
                    'パラメータ修正回数 >= 番号管理テーブル修正回数:新規データセット取り込み開始。
                    If iDispMode = 1 AndAlso g_iCsvModifyNo < g_iModifyNo Then
                        'CSVロード以降に最新データの取り込み処理が行われた場合
                        'ロールバック
                        dbAcr.Rollback()
                        iRet = 3
                        Return iRet
                    Else
                        '"「パラメータ修正回数＝番号管理テーブル修正回数」の場合、パラメータ修正回数をそのまま使用して管理テーブル更新。"
                        g_iModifyNo = g_iCsvModifyNo
                    End If

                    ' Only on overwrite is the existing state row deleted before the new one is
                    ' inserted. The result and current-year tables are cleared on both paths.
                    If Not bInsertFlg Then
                        '「InsertFlg == False」の場合　：
                        '学校分担金交付状況管理テーブルを削除
                        dbAcr.Execute(CreateSQL_DeleteStateManage())
                    End If

                    '交付実績情報テーブルのレコードを削除
                    dbAcr.Execute(CreateSQL_DeleteJissekiInfo())

                    '当該年度支給情報テーブルのレコードを削除
                    Dim dicParam As New Dictionary(Of String, Object)
                    ' The SQL builder fills dicParam with the parameters that its statement
                    ' expects, and ExecuteParam receives that same dictionary.
                    dbAcr.ExecuteParam(CreateSQL_DeleteKanendoSikyuInfo(dicParam), dicParam)

                    '学校分担金交付状況管理テーブルへインサート
                    dbAcr.Execute(CreateSQL_InsertStateManage())

                    '-----【Start】個人交分体内訳にデータが存在しない申請中のデータが存在するかをチェック ※申請中はテーブルから消させない-----
                    'ローカル変数
                    Dim bDeleteErr As Boolean = False
                    Dim arDeleteNo As New ArrayList
                    Dim strDeleteMes1 As String
                    Dim strDeleteMes2 As String
                    Dim strDeleteMes3 As String

                    ' Runs before any per-student write: every application row must have a totals
                    ' row with the same certification ID. IDs without one are collected, and a
                    ' single such ID stops the whole conversion.
                    For Each drBase As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows   '選択した状態の対象生徒件数分ループ

                        '対象生徒の認定番号を取得
                        strCertificationId = CStr(drBase("CERTIFICATION_ID"))
                        '個人交付合計情報が取得できない場合
                        If Not g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'").Length > 0 Then
                            bDeleteErr = True
                            '申請情報データの番号を取得
                            arDeleteNo.Add(strCertificationId)
                        End If
                    Next

                    If bDeleteErr Then
                        '交付額確定データが存在しない場合は以下メッセージを表示
                        'n_メッセージ定義(変更情報：2015/05/19)
                        strDeleteMes1 = String.Empty
                        strDeleteMes2 = String.Empty
                        strDeleteMes3 = String.Empty
                        If arDeleteNo.Count > 0 Then
                            For iLoop = 0 To arDeleteNo.Count - 1
                                ' The message text gets only the first _intMsgDspCertificaionIdCnt
                                ' IDs, while strDeleteMes1 collects all of them for the log. With
                                ' a limit of 5 and 8 IDs, the message shows 5 IDs, three dot
                                ' lines, the "others" marker and a total of 8.
                                If iLoop <= _intMsgDspCertificaionIdCnt - 1 Then
                                    '表示件数の上限まで表示
                                    strDeleteMes2 += vbCrLf & arDeleteNo(iLoop).ToString
                                End If
                                strDeleteMes1 += vbCrLf & arDeleteNo(iLoop).ToString    'ログ出力用の件数
                            Next
                            '取得した件数が表示件数の上限を越える場合は、以後を「・」にする
                            If arDeleteNo.Count > _intMsgDspCertificaionIdCnt Then
                                For iLoop = 1 To 3
                                    strDeleteMes3 += "・" & vbCrLf
                                Next
                                strDeleteMes3 += "、他" & vbCrLf
                            End If
                            strDeleteMes3 += "全" & arDeleteNo.Count & "名"
                            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]【ERROR】データベース未登録の認定番号（全" & arDeleteNo.Count & "名）：" & strDeleteMes1, Nothing)
                            ' MSG_019 is shown with the limited ID list and the count text as its
                            ' two parameters, and the full list goes only to the trace log.
                            funcShowMsgErr(GetMessage(FRM_ID, "MSG_019", strDeleteMes2, strDeleteMes3, ""), Windows.Forms.MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        End If
                        '全てロールバック
                        dbAcr.Rollback()

                        ' The rollback just before this undoes the state and summary deletions and
                        ' the new state row, so returning 1 leaves the database as it was before
                        ' the call.
                        iRet = 1
                        Return iRet
                    End If
                    '-----【End】 個人交分体内訳にデータが存在しない申請中のデータが存在するかをチェック ※申請中はテーブルから消させない-----

                    '■交付申請の件数分ループ▼
                    For Each drBase As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows   '選択した状態の対象生徒件数分ループ

                        '対象生徒の認定番号を取得
                        strCertificationId = CStr(drBase("CERTIFICATION_ID"))

                        '対象生徒の連番を取得
                        iSchoolSerialNo = CInt(drBase("SERIAL_NUMBER"))

                        '既に登録されている場合
                        If Not bInsertFlg Then
                            '申請情報レコード削除処理(レコード)
                            dbAcr.Execute(CreateSQL_DeleteShinseiInfo(strCertificationId, iSchoolSerialNo))

                            '個人交付情報レコード削除処理(レコード)
                            dbAcr.Execute(CreateSQL_DeleteKojinKoufuInfo(strCertificationId, iSchoolSerialNo))

                            '個人交付合計情報レコード削除処理(レコード)
                            dbAcr.Execute(CreateSQL_DeleteKojinKoufuGokeiInfo(strCertificationId, iSchoolSerialNo))

                            '交付額確定情報(レコード)
                            dbAcr.Execute(CreateSQL_DeleteKakuteiRecord(strCertificationId, iSchoolSerialNo))

                        End If

                        '大臣認定情報テーブルを検索(レコード)
                        Dim drInf() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                        ' On overwrite, old records are deleted for every application row, but new
                        ' records are written only when the ID also appears in the base table.
                        ' iSchoolSerialNo now holds the SERIAL_NUMBER of the current application
                        ' row, not the state serial.
                        If drInf.Length > 0 Then

                            '交付申請情報INSERT
                            dbAcr.Execute(CreateSQL_InsertShinseiInfo(drBase, iSchoolSerialNo))

                            '個人交付情報INSERT
                            Dim drKF() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                            'V2.0.0.G 非課税世帯区分追加 2014/12/03 No.104
                            dbAcr.Execute(CreateSQL_InsertKojinKoufuInfo(drKF(0), iSchoolSerialNo))

                            '個人交付合計情報INSERT
                            Dim drKG() As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")
                            ' The totals check above makes sure drKG holds at least one row, and
                            ' only the first matching row is inserted.
                            dbAcr.Execute(CreateSQL_InsertKojinKoufuGokeiInfo(drKG(0), iSchoolSerialNo))

                            '交付額確定情報INSERT
                            '確定レコードの最大番号＋1
                            Dim dtKakuteiData As DataTable = New DataTable
                            '交付額確定情報テーブル.SEQの最大値を取得
                            dbAcr.Fill(CreateSQL_SelectKakuteiRecord_GetMaxSeq(), dtKakuteiData)
                            ' SEQ is read again for each student inside the same transaction,
                            ' after the previous insert. A maximum of 10 gives 11 for this student
                            ' and 12 for the next one.
                            Dim iSEQ As Integer = CInt(dtKakuteiData.Rows(0).Item("SEQ_MAX") + 1)
                            dbAcr.Execute(CreateSQL_InsertKakuteiRecord(iSEQ, strCertificationId, iSchoolSerialNo))
                        End If
                    Next
                    '■交付申請の件数分ループ▲

                    '交付実績情報INSERT
                    dbAcr.Execute(CreateSQL_InsertJissekiInfo(g_dstData.Tables("T_JISSEIKIINFO").Rows(0)))

                    '当該年度支給情報INSERT
                    dicParam = New Dictionary(Of String, Object)
                    ' Uses a new dictionary because the earlier one was filled for the deletion
                    ' statement. The row comes from the first T_KANENDO_SIKYU_INFO row.
                    dbAcr.ExecuteParam(CreateSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), dicParam), dicParam)

                    '処理が完了したら「データを変換しました。」メッセージを表示する。
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_009", "", "", ""), Windows.Forms.MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    'モード＝2　残高確定(Mode = 2)
                    '2015/01/04 V2.0.0.G START

                    'Reportヘッダー用パラメータ
                    g_iDispMode = 2
                    ' Switches to mode 2 and reloads through the still uncommitted connection, so
                    ' the search reads this transaction's own rows. It then redraws the screen and
                    ' writes the CSV from the reloaded g_dstData.
                    g_arReportsParam.Item(4) = g_iSchoolSerialNo

                    'データセットをクリアする
                    ClearDispData()

                    '本テーブルへの正常登録後、表示モードを（2:残高確定済み）に変更し、再検索を行う。
                    '再検索するに辺りデータセットのクリア処理とデータセットの受入れ処理を追加
                    g_dstData.AcceptChanges()

                    '再検索
                    DataSearch(dbAcr, g_dstData, g_iDispMode)

                    '画面再表示
                    setDispData(g_iDispMode)

                    '2015/01/04 V2.0.0.G end

                    '出力処理追加対応
                    CsvFileOut()

                    '全てコミット
                    dbAcr.Commit()

                    ' 0 is set only after a successful commit. If the search, redraw or CsvFileOut
                    ' throws, the catch below rolls back instead.
                    iRet = 0

                Catch ex As Exception
                    'ロールバック
                    Call clsLogCommon.WriteLog(enmLogType.LOG_ERROR, "[例外処理]", ex)
                    dbAcr.Rollback()
                    ' After the rollback, the CSV at g_strCsvOutFullFileName is deleted so no
                    ' output file is left behind for data that was never committed.
                    Call clsCsvCommon.DeleteFile(g_strCsvOutFullFileName)
                    Throw ex
                Finally
                    '学校情報DB切断
                    dbAcr.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]DataInsert：終了", Nothing)
        End Try
        Return iRet

    End Function

End Class
