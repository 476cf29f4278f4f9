' Loads one school's grant-ledger data from the database into a shared DataSet, creates default
' rows when none are saved, writes that data to a CSV file, and copies it into the WORK tables
' inside one transaction. initMakeTable builds the named, empty tables in g_dstData. dataSearch
' fills tables by those names, and createKoufuInfo and createkanendoSikyuInfo append their default
' rows to g_dstData itself. csvFileOut and workDataInsert then read row 0 of T_KOUFUINFO and
' T_KANENDO_SIKYU_INFO together with the per-student rows. State shared across methods includes
' g_dstData, g_iSchoolSerialNo, g_dtKojinKoufuGokeiInfo and g_lPreDecideAmount, and clearDispData
' resets both the screen and that data.
Imports vb = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SQLite
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Collections
Imports System.IO

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form


#Region "◇定数定義(画面ID)"
#End Region

#Region "◇変数宣言"

    '帳票データ<学校>

#End Region

#Region "◇コントロール"
#End Region

#Region "◇メソッド"

    ''' <summary>
    '''  データ検索
    ''' </summary>
    ''' <param name="pDbAcr">DB接続クラス</param>
    ''' <param name="dstData">データセット</param>
    ''' <param name="iDispMode">表示モード変数</param>
    ''' <returns>関数処理結果</returns>
    ''' <remarks></remarks>
    Private Function dataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet,
                                Optional ByVal iDispMode As Integer = 1) As Integer

        Dim iDaityoBaseCnt As Integer = 0
        ' Starts at 1 and is replaced by the confirmed record's APPLY_TIMES when a state row
        ' exists. It selects which saved version of T_KOUFUINFO and T_KANENDO_SIKYU_INFO is
        ' loaded, and is later reused to hold the latest decided apply count.
        Dim iApplyTimes As Integer = 1 '申請回数
        ' Reused for two queries, so it is cleared before the second Fill further down.
        Dim dtDecoded As New DataTable 'デコードリード
        Dim strStatus As String

        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]dataSearch：開始", Nothing)
            ' Result code: 0 when everything loads, 3 when no base ledger rows exist, 5 when no
            ' decided record exists. The early returns in display and decide modes also give 3.
            Dim wStateRet As Integer = 0

            '通番を取得する
            Dim dt As New DataTable
            '交付申請年度.交付台帳状態（同一台帳状態）を取得する
            pDbAcr.Fill(createSQL_StateGetHenkouKoufu(), dt)

            ' Only the first row of the state query is used; it supplies both the serial number
            ' and the status.
            If 0 < dt.Rows.Count Then
                g_iSchoolSerialNo = CInt(dt.Rows(0)("SERIAL_NUMBER"))
                strStatus = CStr(dt.Rows(0)("STATUS"))

                '交付台帳年度確定情報.申請回数（変更1の前回の決定回数）を取得する
                pDbAcr.Fill(createSQL_KakuteiRecordHenkouKoufuGet(g_iSchoolSerialNo), dtDecoded)
                iApplyTimes = CInt(dtDecoded.Rows(0)("APPLY_TIMES"))

            Else
                ' 状態管理がない場合
                g_iSchoolSerialNo = 0
                ' An empty status matches neither "1" nor "3", so with no state row the mode
                ' checks below do not stop or warn.
                strStatus = ""
            End If

            ' Slot 4 of the report parameters always receives the serial, including 0 when no
            ' state row was found.
            g_arReportsParam(4) = g_iSchoolSerialNo

            ' Search mode only warns when the status is "1" and then keeps loading. Display and
            ' decide modes stop before any ledger query when there is no serial or the status is
            ' "3".
            If iDispMode = enDispMode.eSearch Then
                If g_iSchoolSerialNo > 0 Then
                    If strStatus = "1" Then
                        'Ａ－１）ＤＢ.状態管理.交付状態により、表示可否を判断
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                '交付台帳が取得できない場合
                If g_iSchoolSerialNo = 0 Then
                    Return 3
                End If

                If strStatus = "3" Then
                    Return 3
                End If
            End If

            '交付台帳基本情報を取得する
            pDbAcr.Fill(createSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))

            ' Every dependent query runs only when base rows exist; otherwise the result is 3 and
            ' nothing else is loaded.
            If 0 < dstData.Tables("T_JKSDAITYO_BASE").Rows.Count Then
                '交付台帳明細情報を取得する
                pDbAcr.Fill(createSQL_SelectJksDaityo_Detail(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_DETAIL"))

                '交付台帳年度状態管理情報を取得する
                pDbAcr.Fill(createSQL_SelectJksDaityo_State(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_STATE"))

                '交付台帳月状態情報（停止情報）を取得する
                pDbAcr.Fill(createSQL_SelectJksDaityo_Teishi(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_TEISHI"))

                '交付台帳月状態情報（加算情報）を取得する
                pDbAcr.Fill(createSQL_SelectJksDaityo_Kasan(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_KASAN"))

                ' In search mode the per-student tables are built in memory by
                ' createKojinInfoTable and createKojinGokeiInfoTable. Display and decide modes
                ' read the saved ones for the current serial instead.
                If iDispMode = enDispMode.eSearch Then
                    '交付台帳年度状態管理情報.月別交付情報より、障害児情報テーブルと障害児毎交付月情報テーブルの作成

                    '個人別交付情報テーブルを作成
                    createKojinInfoTable()
                    '個人別交付額合計情報テーブルを作成
                    createKojinGokeiInfoTable()
                ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then

                    '申請情報を取得する
                    pDbAcr.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))
                    '個人別交付情報を取得する
                    pDbAcr.Fill(createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))
                    '個人別交付額合計情報
                    pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))
                End If

                Dim lSerialNO As Integer

                ' Clearing removes the state row read at the start, so row 0 below is the latest
                ' decided serial.
                dt.Clear()
                '最新の決定通番
                pDbAcr.Fill(createSQL_JksStateDecideMaxGet(), dt)
                ' When this serial is 0 or less, g_dtKojinKoufuGokeiInfo is not filled. That table
                ' holds the decided totals, separate from the current-serial totals in
                ' T_KOJINKOUFUGOKEIINFO.
                lSerialNO = CInt(dt.Rows(0)("SERIAL_NUMBER"))

                '決定の金額情報を取得する
                If 0 < lSerialNO Then
                    pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(lSerialNO), g_dtKojinKoufuGokeiInfo)
                End If

                '交付情報（変更前）を取得する
                pDbAcr.Fill(createSQL_SelectKoufuInfo(iApplyTimes), dstData.Tables("T_KOUFUINFO"))
                ' When no row is saved for iApplyTimes, createKoufuInfo adds a default row. This
                ' guarantees row 0 for csvFileOut and workDataInsert. Its amount is summed from
                ' T_KOJINKOUFUINFO, which must already be filled above.
                If dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                    '交付情報を自動作成する
                    createKoufuInfo()
                End If

                '登録された情報を取得する
                pDbAcr.Fill(createSQL_SelectKanendoSikyuInfo(iApplyTimes), dstData.Tables("T_KANENDO_SIKYU_INFO"))
                ' Same guarantee for T_KANENDO_SIKYU_INFO: an empty result gets one default row
                ' carrying only key columns.
                If dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                    '交付情報を自動作成する
                    createkanendoSikyuInfo()
                End If

                dtDecoded.Clear()
                pDbAcr.Fill(createSQL_GetKakuteiRecordDecide(), dtDecoded)
                ' From here iApplyTimes means the latest decided apply count, no longer the count
                ' used to select the previous version.
                iApplyTimes = CInt(dtDecoded.Rows(0)("APPLY_TIMES"))

                ' A count of 0 means nothing has been decided yet. Result 5 is returned, and
                ' clearDispData empties g_dstData, including the tables just filled.
                If 0 < iApplyTimes Then

                    Dim dtDecodeAmount As New DataTable
                    pDbAcr.Fill(createSQL_GetDecideAmount(iApplyTimes), dtDecodeAmount) '決定申請額

                    If 0 < dtDecodeAmount.Rows.Count Then
                        ' The previous decided amount is the sum of the two decided columns; for
                        ' example, 120000 + 30000 gives 150000.
                        g_lPreDecideAmount = CLng(dtDecodeAmount.Rows(0)("KOUFU_DECIDE_KINGAKU") + dtDecodeAmount.Rows(0)("KANENDO_DECIDE_KINGAKU")) '決定申請額取得

                        ' In search mode with any status other than "1" (including "" when no
                        ' state row exists), row 0 of T_KANENDO_SIKYU_INFO is overwritten. It
                        ' takes the decided amount and remark, so the screen shows decided values.
                        If iDispMode = enDispMode.eSearch AndAlso strStatus <> "1" Then
                            'iDispMode = 1で状態管理の交付状態が"1"ではない場合、決定時の金額を表示する。
                            dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("APPLY_KINGAKU") = dtDecodeAmount.Rows(0)("KANENDO_DECIDE_KINGAKU")
                            dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)("BIKOU") = dtDecodeAmount.Rows(0)("KANENDO_BIKOU")  '（決定時のDBから備考を読み込んで設定）

                        End If

                    End If

                Else
                    '決定回数が存在しない場合

                    wStateRet = 5
                    Call clearDispData()
                End If


            Else
                '交付台帳が取得できない場合
                wStateRet = 3
            End If

            Return wStateRet

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, including the early Return 3 paths and rethrown exceptions.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]dataSearch：終了", Nothing)
        End Try


    End Function

    ''' <summary>
    ''' csvファイル出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub csvFileOut(Optional ByVal p_intDispMode As Integer = 2)

        Dim l_objKaikeiInfoRow As DataRow
        Dim l_objKanendoInfoRow As DataRow
        Dim arHeaderInfo As ArrayList
        Dim intIdx As Integer

        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]csvFileOut：開始", Nothing)

            ' One buffer is reused per CSV record: ToArray copies it into the output list, then
            ' Clear empties it for the next record.
            Dim arData As New ArrayList '作成レコード

            'csvのヘッダ行を設定
            arHeaderInfo = clsCsvCommon.getCsvHeaderInfoArray(g_strCsvFileName, CDate(dtpApplyDay.Text), clsDefine._intShoriNendo, g_iSchoolSerialNo, g_iModifyNo)

            '---------------
            '学校情報の設定
            If Not (p_intDispMode = enDispMode.eCancel) Then

                ' Row 0 exists after dataSearch loads data, because a default row is created there
                ' when none is saved.
                l_objKaikeiInfoRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)

                l_objKanendoInfoRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

                arData.Add("1") '"学校情報"
                arData.Add(l_objKaikeiInfoRow("APPLY_TIMES").ToString)  '"申請回数
                arData.Add(l_objKaikeiInfoRow("APPLY_BUNSYO_NO").ToString)              '"C文書番号"
                arData.Add(Format(CDate(l_objKaikeiInfoRow("APPLY_DAY").ToString), "yyyy/MM/dd")) '"申請日"

                ' This counts base ledger rows, not the student records written below; students
                ' missing either matching row are still counted.
                arData.Add(g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString) '"対象人数(交付台帳基本情報の件数)"
                arData.Add(l_objKaikeiInfoRow("APPLY_KINGAKU").ToString)                    '"申請月額交付額"

                arData.Add(l_objKanendoInfoRow("APPLY_KINGAKU").ToString)               '"年次予定額"
                arData.Add(l_objKanendoInfoRow("BIKOU").ToString)               '"年次備考"

                arHeaderInfo.Add(arData.ToArray)
                arData.Clear()

                Dim objJksDBaseRows As DataRow
                Dim l_strSeq As String
                Dim arShinseiInfoRows() As DataRow
                Dim arKojinKouhuInfoRows() As DataRow

                '------------------------------
                '交付台帳基本情報レコード数分繰り返す
                For Each objJksDBaseRows In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                    ' CERTIFICATION_ID is the key linking base, application and per-student rows.
                    l_strSeq = objJksDBaseRows("CERTIFICATION_ID").ToString

                    '交付額台帳基本情報に情報があるデータの場合
                    arShinseiInfoRows = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & l_strSeq & "'")
                    arKojinKouhuInfoRows = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & l_strSeq & "'")
                    ' A student produces a record only when both an application row and a
                    ' per-student row match. Otherwise the student is skipped, and only the first
                    ' match of each is used.
                    If 0 < arShinseiInfoRows.Length AndAlso 0 < arKojinKouhuInfoRows.Length Then

                        arData.Add("1") '"学校情報"
                        arData.Add(arKojinKouhuInfoRows(0)("CERTIFICATION_ID")) '"認定ID"
                        arData.Add(arShinseiInfoRows(0)("SERIAL_NUMBER").ToString) '"通番"
                        arData.Add(Format(CDate(arShinseiInfoRows(0)("START_YM").ToString), "yyyy/MM")) '"開始年月"
                        arData.Add(arKojinKouhuInfoRows(0)("APPLY_BUNSYO_NO")) '"申請年度C文書番号"
                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_BUNSYO_NO")) '"決定年度C文書番号"

                        arData.Add(arKojinKouhuInfoRows(0)("APPLY_KINGAKU")) '"申請月額交付額"
                        ' 基本額 加算A額 加算B額 加算C額

                        '月毎情報
                        '基本額（初月）、加算A額(初月）、加算B額（初月）、加算C額（初月）
                        '基本額（12月）、加算A額(12月）、加算B額（12月）、加算C額（12月）
                        For intIdx = 1 To 12
                            arData.Add(arKojinKouhuInfoRows(0)("BASE_" & intIdx.ToString)) '"基本額（初月～12月）"
                            arData.Add(arKojinKouhuInfoRows(0)("ADDA_" & intIdx.ToString)) '"加算A額（初月～12月）"
                            arData.Add(arKojinKouhuInfoRows(0)("ADDB_" & intIdx.ToString)) '"加算B額（初月～12月）"
                            arData.Add(arKojinKouhuInfoRows(0)("ADDC_" & intIdx.ToString)) '"加算C額（初月～12月）"
                        Next

                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_BASE_SUM")) '"基本額合計"
                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_ADDA_SUM")) '"加算A額合計"
                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_ADDB_SUM")) '"加算B額合計"
                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_ADDC_SUM")) '"加算C額合計"
                        arData.Add(arKojinKouhuInfoRows(0)("DECIDE_SUM")) '"総合計"
                        arData.Add(arKojinKouhuInfoRows(0)("BIKOU")) '"備考"

                        arHeaderInfo.Add(arData.ToArray)
                        arData.Clear()

                    End If

                Next

            End If

            ' On failure this throws without writing, so the caller rolls back.
            If Not (clsCommon.funcCheckFolder(g_OutputPath)) Then
                Throw New DirectoryNotFoundException(g_OutputPath)
            End If
            ' The combined path is stored back into the same field that supplied the file name.
            g_strCsvFullFileName = Path.Combine(g_OutputPath, g_strCsvFullFileName)
            clsCsvCommon.OutputCSV(g_strCsvFullFileName, arHeaderInfo, False, True)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]csvFileOut：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' テーブル作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initMakeTable()

        Dim dtStateTable As DataTable   '状態管理テーブル
        Dim dtShinseiInfo As DataTable          '申請情報テーブル
        Dim dtJksDaityoKihon As DataTable       '交付台帳基本情報テーブル
        Dim dtJksDaityoJyoutai As DataTable     '交付台帳状態情報テーブル
        Dim dtJksDaityoKasan As DataTable       '交付台帳月状態情報テーブル（加算・調整額情報）
        Dim dtJksDaityoDetail As DataTable      '交付台帳明細情報テーブル
        Dim dtJksDaityoTeishi As DataTable      '交付台帳月状態情報テーブル
        Dim dtKojinKoufuJyouhou As DataTable    '個人別交付台帳年度状態管理テーブル
        Dim dtKojinKoufuGokei As DataTable      '個人別交付額合計状態管理テーブル
        Dim dtKoufuJyouhou As DataTable          '交付情報テーブル
        Dim dtKanendoSikyuInfo As DataTable          '交付情報テーブル
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]initMakeTable：開始", Nothing)

            'データセットを初期化する
            g_dstData = New DataSet()

            ' Each schema is read from the school database file and gets an extra ROW_ID column
            ' that is not in the database. The base table also gets STATUS.
            dtStateTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            dtStateTable.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtShinseiInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinseiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtJksDaityoKihon = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoKihon.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtJksDaityoKihon.Columns.Add("STATUS", System.Type.GetType("System.Decimal")) '状態
            dtJksDaityoJyoutai = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dtJksDaityoJyoutai.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtJksDaityoKasan = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            dtJksDaityoKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtJksDaityoDetail = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJksDaityoDetail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtJksDaityoTeishi = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dtJksDaityoTeishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtKojinKoufuJyouhou = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKojinKoufuJyouhou.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtKojinKoufuGokei = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKojinKoufuGokei.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtKoufuJyouhou = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            dtKoufuJyouhou.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加
            dtKanendoSikyuInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            dtKanendoSikyuInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))   'スキーマ行を追加

            'データセットに作成した状態管理テーブルを追加する
            g_dstData.Tables.Add(dtStateTable)
            '個人申請情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtShinseiInfo)
            '交付台帳基本情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtJksDaityoKihon)
            '交付台帳状態情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtJksDaityoJyoutai)
            '交付台帳月状態情報テーブル（加算・調整額情報）をデータセットに追加する
            g_dstData.Tables.Add(dtJksDaityoKasan)
            '交付台帳明細情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtJksDaityoDetail)
            '交付台帳状態情報テーブル（停止情報）をデータセットに追加する
            g_dstData.Tables.Add(dtJksDaityoTeishi)
            '個人別交付台帳年度状態管理情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtKojinKoufuJyouhou)
            '個人別交付額合計状態管理情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtKojinKoufuGokei)
            '交付台帳交付情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtKoufuJyouhou)
            '交付台帳採事業情報テーブルをデータセットに追加する
            g_dstData.Tables.Add(dtKanendoSikyuInfo)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]initMakeTable：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' WORKデータ挿入
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub workDataInsert()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataInsert：開始", Nothing)
            Dim l_dtKakuteiRecordMax As DataTable
            Dim l_dtShinseiInfoMax As DataTable
            Dim l_iApplyTimes As Integer ' 申請回数
            Dim l_iSrlMax As Integer  ' シリアルナンバーMAX
            Dim l_iSeqMax As Integer ' 台帳確定情報．SEQMAX
            Dim tmpDataRow As DataRow   '行インスタンス
            Dim l_ShinseiInfoRows() As DataRow
            Dim l_iShinseiInfoMax As Integer
            Dim l_strSeq As String ' 認定ID

            'DB接続クラスの生成
            Using pDbAcr As clsDBCommon = New clsDBCommon()
                Try
                    ' Runs before the database is opened and before any WORK data is deleted.
                    getDispData()

                    'データベースをオープンする
                    Call pDbAcr.Open(g_strSchoolFile)
                    'トランザクションを開始する
                    Call pDbAcr.BeginTransaction()

                    'WORKデータを削除する
                    workDataDelete(pDbAcr)

                    'WORK状態管理テーブル.シリアルナンバー（管理）（MAX）を求める
                    l_dtKakuteiRecordMax = New DataTable
                    pDbAcr.Fill(CreateSQL_SelectWorkStateManage_GetMaxSerialNo(), l_dtKakuteiRecordMax)
                    ' The new WORK state serial is the current maximum plus 1; for example, a
                    ' maximum of 7 gives 8. Every WORK application row below is linked to it.
                    l_iSrlMax = CInt(l_dtKakuteiRecordMax.Rows(0)("SRL_MAX") + 1)

                    'WORK状態管理テーブルに設定する
                    pDbAcr.Execute(createSQL_InsertWorkStateMng(l_iSrlMax))

                    '台帳確定情報テーブル．修正回数（MAX）・シーケンス番号（MAX）を条件にWORK台帳確定情報をＳＥＬＥＣＴする
                    l_dtKakuteiRecordMax = New DataTable
                    pDbAcr.Fill(CreateSQL_GetWorkKakuteiRecordMax(), l_dtKakuteiRecordMax)
                    l_iSeqMax = CInt(l_dtKakuteiRecordMax.Rows(0)("SEQ_MAX"))
                    ' One apply count (maximum + 1, for example 2 becomes 3) is shared by every
                    ' confirmed record, the WORK grant row and the mid-year row written below.
                    l_iApplyTimes = CInt(l_dtKakuteiRecordMax.Rows(0)("APPLY_TIMES_MAX") + 1)

                    '対象データ件数分繰り返す
                    For Each tmpDataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        l_strSeq = CStr(tmpDataRow("CERTIFICATION_ID"))

                        ' SEQ rises by one per base row; starting from a maximum of 10, three
                        ' students get 11, 12 and 13.
                        l_iSeqMax = l_iSeqMax + 1 'WORK台帳確定情報．SEQ+1をカウントアップ

                        l_dtShinseiInfoMax = New DataTable
                        pDbAcr.Fill(CreateSQL_GetWorkShinseiInfoMax(l_strSeq), l_dtShinseiInfoMax)
                        ' Application serials are numbered per certification ID: the maximum for
                        ' that ID plus 1.
                        l_iShinseiInfoMax = CInt(l_dtShinseiInfoMax.Rows(0)("SERIAL_MAX") + 1)

                        'WORK申請情報
                        pDbAcr.Execute(CreateSQL_InsertWorkShinseiInfo(l_strSeq, l_iShinseiInfoMax, l_iSrlMax))
                        'WORK台帳確定情報
                        pDbAcr.Execute(CreateSQL_InsertWorkKakuteiRecord(l_iSeqMax, l_strSeq, l_iShinseiInfoMax, l_iApplyTimes))
                        l_ShinseiInfoRows = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & l_strSeq & "'")


                        ' A WORK per-student row is written only when a per-student row exists for
                        ' this ID.
                        If 0 < l_ShinseiInfoRows.Length Then
                            'WORK個人別交付情報
                            pDbAcr.Execute(createSQL_InsertWorkKojinKoufuInfo(l_ShinseiInfoRows(0), l_iShinseiInfoMax))

                        End If

                    Next

                    'WORK台帳交付情報テーブルに設定する
                    pDbAcr.Execute(createSQL_InsertWorkKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), l_iApplyTimes))

                    'WORK年度途中採事業情報
                    pDbAcr.Execute(createSQL_InsertWorkKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), l_iApplyTimes))

                    'コミットする
                    pDbAcr.Commit()

                    '正常メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Catch ex As Exception
                    'ロールバックする
                    pDbAcr.Rollback()
                    Throw ex
                Finally
                    'データベースをクローズする
                    pDbAcr.Close()
                End Try
            End Using
        Catch ex As Exception
            ' The outer handler shows the failure message and still rethrows, so the caller also
            ' receives the exception.
            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_024", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]workDataInsert：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 交付情報自動作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub createKoufuInfo()

        ' Despite the prefix, both accumulators are Long.
        Dim l_dblApplyKingaku As Long = 0
        Dim l_dblDecideKingaku As Long = 0
        Dim l_objKoufuRow As DataRow
        Dim tmpDataRow As DataRow

        Try

            '交付台帳交付情報（課程別）
            l_objKoufuRow = g_dstData.Tables("T_KOUFUINFO").NewRow()

            With l_objKoufuRow
                .Item("TDFK_ID") = clsDefine._strTDFKCode                           '都道府県ID
                .Item("SCHOOL_SYU") = clsDefine._strSchoolShu                       '学校種
                .Item("SCHOOL_ID") = clsDefine._strSchoolCode                       '学校ID
                .Item("COURSE") = clsDefine._strSchoolCource                       '課程
                .Item("TARGET_YEAR") = clsDefine._intShoriNendo                     '対象年度
                ' APPLY_TIMES 0 marks a row created here rather than loaded from saved data.
                .Item("APPLY_TIMES") = 0                     '申請回数
                .Item("DELETE_FLG") = 0                     '削除フラグ

                .Item("STATUS") = "0"
                .Item("APPLY_DAY") = Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd") ' 申請日
                ' The period's start and end are derived from the processing year by clsCommon.
                .Item("KIKAN_START") = CDate(clsCommon.funcStartDay(clsDefine._intShoriNendo).ToString)
                .Item("KIKAN_END") = CDate(clsCommon.funcEndDay(clsDefine._intShoriNendo).ToString)

                ' Student count equals the number of base ledger rows.
                .Item("TARGET_STUDENT_CNT") = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count

                ' Sums DECIDE_SUM over all per-student rows, skipping values that are not set or
                ' not parseable as Long. For example, 50000, blank and 70000 give 120000.
                For Each tmpDataRow In g_dstData.Tables("T_KOJINKOUFUINFO").Rows

                    If clsCommon.CheckSetValue(tmpDataRow("DECIDE_SUM")) AndAlso Long.TryParse(tmpDataRow("DECIDE_SUM").ToString, l_dblDecideKingaku) Then

                        l_dblApplyKingaku = l_dblApplyKingaku + l_dblDecideKingaku

                    End If

                Next

                .Item("APPLY_KINGAKU") = l_dblApplyKingaku
            End With

            '交付台帳交付情報（課程別）
            g_dstData.Tables("T_KOUFUINFO").Rows.Add(l_objKoufuRow)
            ' AcceptChanges applies to the whole DataSet, so all rows in every table, including
            ' this new one, lose their Added or Modified state.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 年度途中採事業情報自動作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub createkanendoSikyuInfo()

        ' Only key columns, apply count 0 and delete flag 0 are set; amount and remark stay unset
        ' until loaded or edited.
        Dim l_objKanendoRow As DataRow

        Try

            '年度途中採事業情報
            l_objKanendoRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").NewRow()

            With l_objKanendoRow
                .Item("TDFK_ID") = clsDefine._strTDFKCode                           '都道府県ID
                .Item("SCHOOL_SYU") = clsDefine._strSchoolShu                       '学校種
                .Item("SCHOOL_ID") = clsDefine._strSchoolCode                       '学校ID
                .Item("COURSE") = clsDefine._strSchoolCource                       '課程
                .Item("TARGET_YEAR") = clsDefine._intShoriNendo                     '対象年度
                .Item("APPLY_TIMES") = 0                     '申請回数
                .Item("DELETE_FLG") = 0                     '削除フラグ
            End With

            g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add(l_objKanendoRow)
            ' As in createKoufuInfo, this marks every row in every table as unchanged.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 画面表示用変数データクリア
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub clearDispData()
        Try

            txtModifyKbn.Text = String.Empty ' 変更区分（画面無し）
            txtCBunSyoNo.Text = String.Empty ' Ｃ文書番号
            ' The apply date is reset to today, not left empty like the text fields.
            Dim l_drTmpToday As DateTime = System.DateTime.Today '日付型現在日付
            dtpApplyDay.Value = l_drTmpToday ' 申請日
            dgvRegister.Rows.Clear()  ' 実績入力グリッドクリア
            ' With the grid emptied, scroll bars are removed.
            dgvRegister.ScrollBars = ScrollBars.None ' スクロールバー無し

            ' Clear removes rows but keeps the table schemas, so the tables stay addressable by
            ' name for the next load.
            g_dstData.Clear()
            g_dtKojinKoufuGokeiInfo.Clear()

            ' Accepting after Clear leaves no pending deletions in the change state.
            g_dstData.AcceptChanges()

            g_dtKojinKoufuGokeiInfo.AcceptChanges()

            txtStudentNum.Text = String.Empty '対象人数（交付台帳基本情報の件数）
            txtPreDecideAmount.Text = String.Empty ' 前回決定額
            txtKanendoSum.Text = String.Empty     ' 年度途中採事業  年次予定額（自動設定）
            txtChgApplySum.Text = String.Empty ' 合計変更申請額
            txtChgApplyAmount.Text = String.Empty ' 変更申請額（「変更申請額」から「済額」を減算した額）
            txtBalance.Text = String.Empty ' 残額（「前回決定額」から「合計変更申請額」を減算した額）
            txtBikou.Text = String.Empty ' 基本備考
            ' The amount fields are reset to 0 so that no value from an earlier load remains.
            g_lPreDecideAmount = 0 'データ読込後の前回決定額
            g_lChgApplyAmount = 0 'データ読込後の変更申請額

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region

End Class
