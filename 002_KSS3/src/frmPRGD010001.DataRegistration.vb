' Moves this form's data between a DataSet, the screen and a school database file, and writes a
' result CSV. initMakeTable must run first: it rebuilds g_dstData with the eight table schemas
' that every other method reads by name. dataSearch fills those tables for a display mode;
' getDispData copies screen input into the loaded rows; createKojinGokeiInfoTable derives
' per-person total rows from the ledger tables. dataInsert then runs one transaction: it checks
' registration state, serial and modify numbers, deletes and reinserts rows, reloads, writes the
' CSV through csvFileOut and commits. The methods share g_dstData, g_iSchoolSerialNo, g_iModifyNo,
' g_iCsvModifyNo and g_strCsvFullFileName.
Imports System.IO
Imports KSS3.clsDefine
Imports KSS3.clsCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsLogCommon
Imports KSS3.clsCsvCommon

Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    ' 変数定義
    '-------------------------------------------------------------------------------

    ''' <summary>
    ''' 各種データをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDispData()
        ' Copies screen input into the loaded rows, then calls AcceptChanges so the edits count as
        ' unchanged. It needs at least one row in T_KOUFUINFO and T_KANENDO_SIKYU_INFO, and
        ' dataSearch fills those only when T_JKSDAITYO_BASE returned rows.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]getDispData：開始", Nothing)

            Dim iDtlRecUsingSuu As Integer

            Dim drKoufuInfo As DataRow
            Dim drKanendoShikyuInfo As DataRow
            Dim drKojinKoufuInfo As DataRow
            Dim drShinseiInfo As DataRow

            ' Only the first row of each of these tables is edited; Rows(0) throws if the table is
            ' empty.
            drKoufuInfo = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            drKanendoShikyuInfo = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            ' 交付文書番号
            drKoufuInfo("DECIDE_BUNSYO_NO") = txtDBunsyoNo.Text

            ' 交付申請個人別交付額情報
            For Each drKojinKoufuInfo In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                ' Every per-person row gets the same document number as the header row, so later
                ' inserts carry matching numbers.
                drKojinKoufuInfo("DECIDE_BUNSYO_NO") = txtDBunsyoNo.Text
            Next

            ' 交付決定日
            drKoufuInfo("DECIDE_DAY") = Format(CDate(dtpDecideDay.Text), "yyyy/MM/dd")
            ' 交付額（交付決定額）
            drKoufuInfo("DECIDE_KINGAKU") = drKoufuInfo("APPLY_KINGAKU")

            ' 今年度事業費繰越額
            drKanendoShikyuInfo("DECIDE_KINGAKU") = Nothing
            ' DECIDE_KINGAKU was just cleared, so it keeps a value only when the text is set and
            ' parses. For example "\1,234" loses the backslash and the commas and becomes 1234.
            If (CheckSetValue(txtKanendoSum.Text)) Then
                ' The zero only feeds the format below; it is not a count here.
                iDtlRecUsingSuu = 0
                Dim strWork As String
                strWork = txtKanendoSum.Text
                ' In this pattern "\\" escapes a backslash, so 0 formats as "\0" and Mid takes its
                ' first character, the backslash. Every backslash in the input is then removed.
                strWork = Replace(strWork, Mid(iDtlRecUsingSuu.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty)
                strWork = Replace(strWork, ",", String.Empty)

                Dim lResult As Long
                ' TryParse fails on empty, non-numeric or out-of-range text, and the amount then
                ' stays cleared.
                If Long.TryParse(strWork, lResult) Then
                    drKanendoShikyuInfo("DECIDE_KINGAKU") = lResult
                End If
            End If

            ' 備考
            If (CheckSetValue(txtBikou.Text)) Then
                ' The remark is stored as typed. Empty input clears the field instead of storing
                ' an empty string.
                drKanendoShikyuInfo("BIKOU") = txtBikou.Text
            Else
                drKanendoShikyuInfo("BIKOU") = Nothing
            End If

            ' 申請書情報
            For Each drShinseiInfo In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' Each application row takes the decision day already formatted as yyyy/MM/dd, so
                ' the application and grant rows hold the same string.
                drShinseiInfo("DECIDE_DAY") = drKoufuInfo("DECIDE_DAY")
                ' SETVALUE9 holds the notice date and SETVALUE10 the grant document number;
                ' csvFileOut writes these two fields as the notice date and notice document
                ' number.
                drShinseiInfo("SETVALUE9") = Format(CDate(dtpNotifyDay.Text), "yyyy/MM/dd")
                drShinseiInfo("SETVALUE10") = drKoufuInfo("DECIDE_BUNSYO_NO")
            Next

            ' データ変更設定
            g_dstData.AcceptChanges()

        Catch excThrow As Exception
            Throw excThrow
        Finally
            ' The trace line is written whether the method finishes or throws.
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]getDispData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 交付台帳基本・交付台帳詳細から個人別交付額計情報を作成する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub createKojinGokeiInfoTable()
        ' Appends one T_KOJINKOUFUGOKEIINFO row per ledger base row, keyed by certification ID.
        ' Its month sums and decided total come from the first matching ledger detail row.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]createKojinGokeiInfoTable：開始", Nothing)

            Dim iMonthNo As Integer                     ' 月No.
            Dim strCertificationID As String            ' 認定ID
            Dim drKojinGokeiInfo As DataRow
            Dim drJksDaityoBase As DataRow
            Dim drJksDaityoDetail() As DataRow
            Dim drKojinKoufuInfo() As DataRow

            ' The row filters below are built by string concatenation, so an ID containing a quote
            ' would break the filter expression.
            For Each drJksDaityoBase In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                ' 認定ID取得
                strCertificationID = drJksDaityoBase("CERTIFICATION_ID")

                ' 交付台帳詳細レコード取得
                drJksDaityoDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select( _
                                        "CERTIFICATION_ID='" & strCertificationID & "' ")

                ' 個人別交付額情報レコード取得
                drKojinKoufuInfo = g_dstData.Tables("T_KOJINKOUFUINFO").Select( _
                                        "CERTIFICATION_ID='" & strCertificationID & "' ")

                ' NewRow takes the target table's schema, so every column, including ROW_ID,
                ' exists before the values are set.
                drKojinGokeiInfo = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow()
                With drKojinGokeiInfo
                    .Item("CERTIFICATION_ID") = drJksDaityoBase("CERTIFICATION_ID")
                    ' Year and apply times come from the first per-person row with the same ID.
                    ' Each base row must have at least one such row, or indexing (0) throws.
                    .Item("TARGET_YEAR") = drKojinKoufuInfo(0)("TARGET_YEAR")
                    .Item("APPLY_TIMES") = drKojinKoufuInfo(0)("APPLY_TIMES")
                    ' New total rows always start as not deleted.
                    .Item("DELETE_FLG") = 0

                    ' 交付台帳詳細からのコピー
                    If (drJksDaityoDetail.Length > 0) Then

                        ' 月度ループ処理
                        For iMonthNo = 1 To 12 Step 1

                            ' 金額チェック
                            If (CheckSetValue(drJksDaityoDetail(0)("TOTAL_AMOUNT_" + (iMonthNo).ToString()))) Then
                                ' Month n copies TOTAL_AMOUNT_n into SUM_n. For example, month 3
                                ' reads TOTAL_AMOUNT_3 into SUM_3. Unset months leave the column
                                ' at its default.
                                .Item("SUM_" + (iMonthNo).ToString()) = drJksDaityoDetail(0)("TOTAL_AMOUNT_" + (iMonthNo).ToString())
                            End If
                        Next

                        ' 交付決定額
                        If (CheckSetValue(drJksDaityoDetail(0)("ALL_TOTAL"))) Then
                            ' The ledger's grand total becomes the decided sum only when set. With
                            ' no detail row, both the month sums and this sum stay unset.
                            .Item("DECIDE_SUM") = drJksDaityoDetail(0)("ALL_TOTAL")
                        End If
                    End If
                End With
                ' The added row stays in the Added state until AcceptChanges is called.
                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(drKojinGokeiInfo)
            Next

        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]createKojinGokeiInfoTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データを抽出する(ClsDBCommon用)
    ''' </summary>
    ''' <param name="g_dstData"></param>
    ''' <param name="iDispMode"></param>
    ''' <remarks></remarks>
    Private Sub dataSearch(ByRef g_dstData As DataSet, ByVal iDispMode As Integer)
        ' Wraps the working overload with its own connection to the school file. On failure it
        ' rolls back and rethrows, and it always closes the connection.
        Try
            Using clsDb As New clsDBCommon()
                Try
                    ' DBオープン
                    clsDb.Open(g_strSchoolFile)
                    ' Delegates to the overload below, which takes an already open clsDBCommon.
                    dataSearch(clsDb, g_dstData, iDispMode)
                Catch excThrow As Exception
                    ' Runs only when opening or searching throws, before the exception goes on to
                    ' the caller.
                    clsDb.Rollback()
                    Throw excThrow
                Finally
                    clsDb.Close()
                End Try
            End Using
        Catch excThrow As Exception
            Throw excThrow
        End Try
    End Sub

    ''' <summary>
    ''' データを抽出する
    ''' </summary>
    ''' <param name="pDbAcr"></param>
    ''' <param name="dstData"></param>
    ''' <remarks></remarks>
    Private Sub dataSearch(ByRef pDbAcr As clsDBCommon, _
                           ByRef dstData As DataSet, _
                           ByVal iDispMode As Integer)

        Dim iSerialNo As Integer = 0
        ' Stays 1 in entry mode; other modes replace it with the apply times from the confirmed
        ' record.
        Dim iApplyTimes As Integer = 1                  ' 申請回数
        Dim dt As New DataTable

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]dataSearch：開始", Nothing)

            Dim dtTouroku As New DataTable

            ' The registration query must return one row. Its SERIAL_NUMBER is above 0 when this
            ' school already has data.
            pDbAcr.Fill(createSQL_JksStateGetTouroku, dtTouroku)
            g_iSchoolSerialNo = dtTouroku.Rows(0)("SERIAL_NUMBER")
            ' The school serial number goes into slot 4 of the report parameters so later reports
            ' use the same school.
            g_arReportsParam(4) = g_iSchoolSerialNo

            ' In entry mode an existing registration only produces an information message; the
            ' data is still read.
            If (iDispMode = C_ENTRY_MODE) Then             ' 確定処理

                ' 通常運用時（アップロード時）
                If (g_iSchoolSerialNo > 0) Then
                    ' データが存在する場合は、該当学校データを取込対象
                    ' メッセージ（MSG_016）
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_016", "", "", ""), _
                                           MessageBoxIcon.Information, _
                                           MessageBoxButtons.OK, _
                                           MessageBoxDefaultButton.Button1)
                End If
            Else

                ' Outside entry mode the confirmed record supplies the apply times, which select
                ' the grant and carry-over rows below. Rows(0) requires that record to exist.
                pDbAcr.Fill(createSQL_KakuteiRecordKoufuGet(g_iSchoolSerialNo), dt)

                iApplyTimes = dt.Rows(0)("APPLY_TIMES")
            End If

            ' 交付台帳基本
            pDbAcr.Fill(createSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), dstData.Tables("T_JKSDAITYO_BASE"))

            ' The other tables are read only when ledger base rows exist; otherwise they stay
            ' empty, and methods that use Rows(0) on them would throw.
            If (dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0) Then

                ' The state row is read only in report and display modes. In entry mode
                ' g_iCsvModifyNo keeps its prior value, which dataInsert compares against the
                ' database maximum.
                If (iDispMode = C_REPORT_MODE Or iDispMode = C_DISP_MODE) Then
                    ' 状態管理マスタ
                    pDbAcr.Fill(createSQL_SelectStateManageBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_STATE_MANAGE"))

                    If (dstData.Tables("T_STATE_MANAGE").Rows.Count > 0) Then
                        ' MODIFY_TIMES of the first state row becomes the modify number that
                        ' dataInsert checks and writes to the CSV header.
                        g_iCsvModifyNo = dstData.Tables("T_STATE_MANAGE").Rows(0)("MODIFY_TIMES")
                    End If
                End If

                ' 交付台帳詳細
                pDbAcr.Fill(createSQL_SelectJksDaityo_Detail(iDispMode), dstData.Tables("T_JKSDAITYO_DETAIL"))
                ' 申請書情報
                pDbAcr.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))
                ' 個人別交付額情報
                pDbAcr.Fill(createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))
                ' 個人別交付額計情報
                pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))
                ' 交付情報
                pDbAcr.Fill(createSQL_SelectKoufuInfo(iApplyTimes), dstData.Tables("T_KOUFUINFO"))
                ' 今年度事業費繰越額情報
                pDbAcr.Fill(createSQL_SelectKanendoSikyuInfo(iApplyTimes), dstData.Tables("T_KANENDO_SIKYU_INFO"))
            End If

        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]dataSearch：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' CSVファイルを出力する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub csvFileOut()
        ' Builds the CSV as a list of string arrays: the header from getCsvHeaderInfoArray, then
        ' three rows that each start with row type "1". The rows hold grant info, carry-over
        ' amount and notice data, in that order.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]csvFileOut：開始", Nothing)

            Dim strData As ArrayList
            ' One list is reused for every row; ToArray copies it before Clear, so rows already
            ' added are unaffected.
            strData = New ArrayList

            ' CSVファイル出力用ArrayList
            Dim g_arCsvData As ArrayList

            ' ヘッダー情報作成
            g_arCsvData = getCsvHeaderInfoArray(g_strCsvFileName, CDate(dtpNotifyDay.Text), _intShoriNendo, g_iSchoolSerialNo, g_iModifyNo)

            ' 交付情報
            Dim drKoufuInfo As DataRow
            ' Only the first grant row is written; getDispData filled its document number and
            ' dates.
            drKoufuInfo = g_dstData.Tables("T_KOUFUINFO").Rows(0)

            strData.Add("1")                                                        ' 行種別
            strData.Add(drKoufuInfo("APPLY_TIMES").ToString)                        ' 申請回数
            strData.Add(drKoufuInfo("APPLY_BUNSYO_NO").ToString)                    ' 申請文書番号
            strData.Add(drKoufuInfo("DECIDE_BUNSYO_NO").ToString)                   ' 交付文書番号
            strData.Add(Format(CDate(drKoufuInfo("APPLY_DAY").ToString), "yyyy/MM/dd"))         ' 申請日
            strData.Add(Format(CDate(drKoufuInfo("DECIDE_DAY").ToString), "yyyy/MM/dd"))    ' 交付決定日
            strData.Add(drKoufuInfo("TARGET_STUDENT_CNT").ToString)                 ' 対象学生者数
            strData.Add(drKoufuInfo("APPLY_KINGAKU").ToString)                      ' 交付申請時金額
            strData.Add(drKoufuInfo("DECIDE_KINGAKU").ToString)                     ' 交付決定額
            g_arCsvData.Add(strData.ToArray)
            strData.Clear()

            ' 今年度事業費繰越額
            Dim drKanendoShikyu As DataRow
            ' DECIDE_KINGAKU may be empty here when getDispData cleared it, and ToString then
            ' writes an empty field.
            drKanendoShikyu = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            strData.Add("1")                                                            ' 行種別
            strData.Add(drKanendoShikyu("APPLY_KINGAKU").ToString)                      ' 交付申請時金額
            strData.Add(drKanendoShikyu("DECIDE_KINGAKU").ToString)                     ' 交付決定額
            strData.Add(drKanendoShikyu("BIKOU").ToString)                              ' 備考
            g_arCsvData.Add(strData.ToArray)
            strData.Clear()

            ' 申請書情報
            Dim drShinseiInfo As DataRow
            ' Only the first application row is written. getDispData gave every application row
            ' the same SETVALUE9 and SETVALUE10, so any row would give the same output.
            drShinseiInfo = g_dstData.Tables("T_SHINSEIINFO").Rows(0)

            strData.Add("1")                                                            ' 行種別
            strData.Add(drShinseiInfo("SETVALUE9").ToString)                            ' 通知日
            strData.Add(drShinseiInfo("SETVALUE10").ToString)                           ' 通知文書番号
            g_arCsvData.Add(strData.ToArray)
            strData.Clear()

            ' フォルダの存在チェック
            If funcCheckFolder(g_OutputPath) = False Then
                ' If the folder check fails, the method returns without writing and without an
                ' exception, so dataInsert still goes on to commit.
                Exit Sub
            End If

            ' 出力パス指定
            g_strCsvFullFileName = Path.Combine(g_OutputPath, g_strCsvFullFileName)

            ' CSVファイル出力
            OutputCSV(g_strCsvFullFileName, g_arCsvData, False, True)

        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]csvFileOut：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ＤＢ用データテーブル作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initMakeTable()
        ' Replaces g_dstData with eight empty tables built from the school file's schemas. Each
        ' gets an extra decimal ROW_ID column, and the ledger base table also gets STATUS. Table
        ' names must match the strings the other methods use.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]initMakeTable：開始", Nothing)

            ' Creating a new DataSet drops every earlier row and table, so this must run before
            ' any dataSearch.
            g_dstData = New DataSet()

            ' 状態管理マスタ
            Dim dtStateManage As DataTable
            dtStateManage = funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' ROW_ID is not part of the database schema; it exists only in memory.
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 申請書情報
            Dim dtShinseiInfo As DataTable
            dtShinseiInfo = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 交付台帳基本
            Dim dtJksDaityoBase As DataTable
            dtJksDaityoBase = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' STATUS is the in-memory status for strikethrough display on the ledger base rows.
            dtJksDaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))       ' 見え消し用ステータス

            ' 交付台帳詳細
            Dim dtJksDaityoDetail As DataTable
            dtJksDaityoDetail = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJksDaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 個人別交付額情報
            Dim dtKojinKoufuInfo As DataTable
            dtKojinKoufuInfo = funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKojinKoufuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 個人別交付額計情報
            Dim dtKojinkoufuGokeiInfo As DataTable
            dtKojinkoufuGokeiInfo = funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKojinkoufuGokeiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 交付情報
            Dim dtKoufuInfo As DataTable
            dtKoufuInfo = funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            dtKoufuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 今年度事業費繰越額情報
            Dim dtKanendoSikyuInfo As DataTable
            dtKanendoSikyuInfo = funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            dtKanendoSikyuInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' テーブルの定義
            g_dstData.Tables.Add(dtStateManage)                                     ' 状態管理マスタ
            ' Tables are added only after their extra columns exist, so the DataSet holds the
            ' final column sets.
            g_dstData.Tables.Add(dtShinseiInfo)                                     ' 申請書情報
            g_dstData.Tables.Add(dtJksDaityoBase)                                   ' 交付台帳基本
            g_dstData.Tables.Add(dtJksDaityoDetail)                                 ' 交付台帳詳細
            g_dstData.Tables.Add(dtKojinKoufuInfo)                                  ' 個人別交付額情報
            g_dstData.Tables.Add(dtKojinkoufuGokeiInfo)                             ' 個人別交付額計情報
            g_dstData.Tables.Add(dtKoufuInfo)                                       ' 交付情報
            g_dstData.Tables.Add(dtKanendoSikyuInfo)                                ' 今年度事業費繰越額情報

        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]initMakeTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示データをクリアする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub clearDispData()
        ' Empties every table, then AcceptChanges leaves no pending row states. Screen fields are
        ' reset, and both date pickers go to today.
        Try
            ' データ削除
            g_dstData.Clear()

            ' 変更ありレコードをコミット
            g_dstData.AcceptChanges()

            ' 交付文書番号
            txtDBunsyoNo.Text = String.Empty

            ' 交付決定日
            Dim dtDayDate As Date = Date.Today
            ' The decision and notice dates both reset to the same day.
            dtpDecideDay.Value = dtDayDate
            dtpNotifyDay.Value = dtDayDate

            ' 添付資料
            dgvCsvIn.Rows.Clear()

            ' 対象学生者数
            txtStudentNum.Text = String.Empty

            ' 交付申請時金額
            txtApplyAmount.Text = String.Empty

            ' 今年度事業費繰越額
            txtKanendoSum.Text = String.Empty

            ' 合計
            txtApplySum.Text = String.Empty

            ' 備考
            txtBikou.Text = String.Empty

        Catch excThrow As Exception
            Throw excThrow
        End Try
    End Sub

    ''' <summary>
    ''' データを登録する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function dataInsert(ByVal iDispMode As Integer) As Integer
        ' Result codes: 0 is success, 1 means application IDs are missing from the totals, 2 means
        ' the user cancelled an overwrite, 5 means a serial number conflict, and 7 means an
        ' outdated modify number. The default of 1 is what is returned when the ID check fails.
        Dim iResult As Integer = 1
        Dim iApplyTimes As Integer
        Dim bInsertMode As Boolean

        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]dataInsert：開始", Nothing)

            Using clsDb As New clsDBCommon()
                Try
                    ' True means a fresh registration. False means this school's existing rows are
                    ' deleted and reinserted in the same transaction.
                    bInsertMode = True

                    Dim dt As New DataTable

                    ' DBオープン
                    clsDb.Open(g_strSchoolFile)

                    ' トランザクション開始
                    clsDb.BeginTransaction()

                    ' 申請回数を取得
                    iApplyTimes = g_dstData.Tables("T_KOUFUINFO").Rows(0)("APPLY_TIMES")


                    ' 登録処理済み確認
                    dt.Clear()
                    ' The same registration query as dataSearch, repeated inside the transaction;
                    ' a SERIAL_NUMBER above 0 means data already exists.
                    clsDb.Fill(createSQL_JksStateGetTouroku, dt)
                    Dim iTourokuUnit As Integer = dt.Rows(0)("SERIAL_NUMBER")
                    If iTourokuUnit > 0 Then
                        ' Overwriting needs confirmation. The default button is Cancel, and
                        ' cancelling rolls back and returns 2.
                        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_011", "", "", ""), _
                                               MessageBoxIcon.Question, _
                                               MessageBoxButtons.OKCancel, _
                                               MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then

                            ' ロールバック
                            clsDb.Rollback()
                            iResult = 2
                            Return iResult
                        End If

                        ' Confirmed overwrite: the delete steps below will run.
                        bInsertMode = False
                    End If

                    ' 状態管理マスタを検索
                    dt.Clear()
                    ' Reads the highest school serial number in the state table.
                    clsDb.Fill(createSQL_JksStateMaxGet, dt)

                    ' 登録対象学校のSerial-noの最大値を取得
                    Dim iMaxSerialNo As Integer = dt.Rows(0)("SERIAL_NUMBER")

                    ' マスタより該当学校の存在有無を調査
                    If g_iSchoolSerialNo > 0 AndAlso _
                       iMaxSerialNo > g_iSchoolSerialNo Then

                        ' ロールバック
                        clsDb.Rollback()
                        ' A registered school whose serial number is lower than the table maximum
                        ' is refused. For example, school 3 with maximum 5 rolls back and returns
                        ' 5. An unregistered school (serial 0) skips this check.
                        iResult = 5
                        Return iResult
                    End If

                    ' Modifyコードの設定
                    dt = New DataTable
                    clsDb.Fill(createSQL_ModifyMaxGet(), dt)
                    ' The current highest modify number in the database.
                    g_iModifyNo = dt.Rows(0)("MDFY_MAX")                     ' 現在連番の取得 

                    ' In entry mode the CSV's modify number must not be lower than the database's.
                    ' For example, CSV 2 against database 3 returns 7; equal numbers pass.
                    If iDispMode = C_ENTRY_MODE AndAlso _
                             g_iCsvModifyNo < g_iModifyNo Then

                        ' ロールバック
                        clsDb.Rollback()
                        iResult = 7
                        Return iResult
                    End If

                    ' After the check, the CSV's number replaces the database maximum; csvFileOut
                    ' writes it in the header.
                    g_iModifyNo = g_iCsvModifyNo

                    ' レコードが存在する場合は状態管理マスタと関連テーブルを削除
                    If bInsertMode = False Then

                        ' 状態管理マスタ
                        clsDb.Execute(createSQL_DeleteSt())

                        ' 交付情報
                        clsDb.Execute(createSQL_DeleteKoufuInfo(iApplyTimes))

                        ' 今年度事業費繰越額情報
                        clsDb.Execute(createSQL_DeleteKanendoSikyuInfo(iApplyTimes))

                    End If

                    ' 状態管理マスタ（新規）
                    clsDb.Execute(createSQL_InsertSt())

                    ' 申請書情報と他テーブルの整合性を確認（CSVファイルの内容が間違っている可能性がある）
                    Dim bNoShinseiInfo As Boolean = False
                    ' Collects every application ID that has no per-person total row.
                    Dim arrShinseiInfoNotExists As New ArrayList

                    ' データチェック（個人別交付額計情報と申請書情報の認定IDが一致しない場合エラー）
                    For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                        Dim strWkCertificaionId As String
                        strWkCertificaionId = drShinseiInfo("CERTIFICATION_ID")

                        ' 個人別交付額計情報にデータがない場合
                        If g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" + strWkCertificaionId + "'").Length <= 0 Then
                            ' The state row was already deleted and reinserted above. Rollback
                            ' below undoes that if any ID is missing.
                            bNoShinseiInfo = True
                            arrShinseiInfoNotExists.Add(strWkCertificaionId)

                        End If
                    Next

                    If True = bNoShinseiInfo Then

                        ' The message lists at most _intMsgDspCertificaionIdCnt IDs, while the log
                        ' gets all of them. For example, with a limit of 3 and 5 missing IDs,
                        ' strMsg1 shows 3 IDs and strMsg3 becomes three "・" lines, "、他" and "全5名".
                        Dim i As Integer
                        Dim strMsg1 As String = String.Empty
                        Dim strMsg2 As String = String.Empty
                        Dim strMsg3 As String = String.Empty

                        If arrShinseiInfoNotExists.Count > 0 Then
                            For i = 0 To arrShinseiInfoNotExists.Count - 1
                                If i <= _intMsgDspCertificaionIdCnt - 1 Then
                                    strMsg1 = strMsg1 & vbCrLf & arrShinseiInfoNotExists(i).ToString
                                End If
                                strMsg2 = strMsg2 & vbCrLf & arrShinseiInfoNotExists(i).ToString
                            Next

                            If arrShinseiInfoNotExists.Count > _intMsgDspCertificaionIdCnt Then
                                ' Three bullet lines mark that more IDs exist than are shown.
                                For i = 1 To 3
                                    strMsg3 = strMsg3 & "・" & vbCrLf
                                Next

                                strMsg3 = strMsg3 & "、他" & vbCrLf
                            End If

                            strMsg3 = strMsg3 & "全" & arrShinseiInfoNotExists.Count & "名"

                            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]" &
                                                       "【ERROR】データベース未登録の認定番号" &
                                                       "（全" & arrShinseiInfoNotExists.Count & "名）：" & strMsg2, Nothing)

                            funcShowMsgErr(
                                GetMessage(FRM_ID, "MSG_024", strMsg1, strMsg3, ""),
                                MessageBoxIcon.Error,
                                MessageBoxButtons.OK,
                                MessageBoxDefaultButton.Button1
                                )
                        End If

                        ' ロールバック
                        clsDb.Rollback()
                        ' Every application ID is reported before the rollback, and the result is
                        ' 1.
                        iResult = 1
                        Return iResult
                    End If

                    ' 申請書情報
                    For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                        Dim iSerialNo As Integer
                        Dim strCertificationId As String

                        strCertificationId = drShinseiInfo("CERTIFICATION_ID")
                        iSerialNo = drShinseiInfo("SERIAL_NUMBER")

                        ' In overwrite mode each application's four per-person rows are deleted by
                        ' ID and serial number, even when no ledger base row exists to reinsert
                        ' them.
                        If bInsertMode = False Then

                            ' 申請書情報
                            clsDb.Execute(createSQL_DeleteShinseiInfo(strCertificationId, iSerialNo))

                            ' 個人別交付額情報（交付決定額）
                            clsDb.Execute(createSQL_DeleteKojinKoufuInfo(strCertificationId, iSerialNo))

                            ' 個人別交付額計情報
                            clsDb.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strCertificationId, iSerialNo))

                            ' 確定記録ファイル
                            clsDb.Execute(createSQL_DeleteKakuteiRecord(strCertificationId, iSerialNo))
                        End If

                        ' 整合性チェック
                        Dim drDaityoBase() As DataRow
                        drDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" + strCertificationId + "'")
                        ' Rows are reinserted only for IDs that have a ledger base row; other
                        ' applications are left deleted.
                        If drDaityoBase.Length > 0 Then

                            ' 申請書情報
                            clsDb.Execute(createSQL_InsertShinseiInfo(drShinseiInfo, iSerialNo)) ' 申請書情報（新規）

                            ' 個人別交付額情報
                            Dim drKojinKoufuInfo() As DataRow
                            drKojinKoufuInfo = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" + strCertificationId + "'")

                            ' The first per-person row is used; a missing row would make (0) throw
                            ' and roll everything back through the catch.
                            clsDb.Execute(createSQL_InsertKojinKoufuInfo(drKojinKoufuInfo(0), iSerialNo))   ' 個人別交付額情報（新規）

                            ' 個人別交付額計情報
                            Dim drKojinKoufuGokeiInfo() As DataRow
                            drKojinKoufuGokeiInfo = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" + strCertificationId + "'")

                            ' The earlier ID check guarantees a total row exists for this ID.
                            clsDb.Execute(createSQL_InsertKojinKoufuGokeiInfo(drKojinKoufuGokeiInfo(0), iSerialNo))   ' 個人別交付額計情報（新規）

                            ' 確定記録ファイルの作成
                            Dim tblKakuteiRecord As New DataTable
                            clsDb.Fill(createSQL_KakuteiRecordMaxSeqGet(), tblKakuteiRecord)                 ' 現在連番の取得

                            ' The maximum is re-read per person inside the transaction, so each
                            ' insert takes the next number. For example, a maximum of 41 gives 42,
                            ' then the next person gets 43.
                            Dim iCurMaxSeqNo As Integer = tblKakuteiRecord.Rows(0)("SEQ_MAX") + 1           ' 次の連番を作成

                            clsDb.Execute(createSQL_InsertKakuteiRecord(iCurMaxSeqNo,
                                                                        strCertificationId,
                                                                        iSerialNo,
                                                                        iApplyTimes))                        ' 確定記録ファイル（新規）
                        End If
                    Next

                    ' 交付情報（新規）
                    clsDb.Execute(createSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTimes))

                    ' 今年度事業費繰越額情報（新規）
                    clsDb.Execute(createSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTimes))

                    ' メッセージ（MSG_009）
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_009", "", "", ""),
                                           MessageBoxIcon.Information,
                                           MessageBoxButtons.OK,
                                           MessageBoxDefaultButton.Button1)

                    ' 確定処理の場合、表示を新規（学校単位のため反映が必要)
                    g_iDispMode = C_REPORT_MODE
                    ' Report mode makes the reload below read apply times from the confirmed
                    ' record just inserted and read MODIFY_TIMES from the new state row. The
                    ' reload reuses clsDb, so it runs inside the still-open transaction.
                    g_arReportsParam(4) = g_iSchoolSerialNo

                    ' 初期化
                    clearDispData()

                    ' データ変更設定
                    g_dstData.AcceptChanges()

                    ' データ取得
                    dataSearch(clsDb, g_dstData, g_iDispMode)

                    ' データ表示
                    setDispData(g_iDispMode)


                    ' CSVファイルを出力して終了
                    csvFileOut()

                    ' コミット
                    clsDb.Commit()
                    ' Commit comes only after the reload, redisplay and CSV write succeed.
                    iResult = 0

                Catch excThrow As Exception
                    ' ロールバック
                    WriteLog(enmLogType.LOG_ERROR, "[例外処理]", excThrow)
                    ' Any exception rolls back all deletes and inserts, and the CSV file that
                    ' csvFileOut may have written is deleted.
                    clsDb.Rollback()

                    ' CSVファイル削除
                    DeleteFile(g_strCsvFullFileName)
                    Throw excThrow
                Finally
                    ' The early Returns above also pass through this Finally, so the connection is
                    ' closed on every path.
                    clsDb.Close()
                End Try
            End Using
        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]dataInsert：終了", Nothing)
        End Try

        Return iResult
    End Function

    ''' <summary>
    ''' 表示データチェック
    ''' </summary>
    ''' <returns> True / False</returns>
    ''' <remarks></remarks>
    Private Function chkDispData() As Boolean
        ' Only the grant document number is required. When it is empty, a warning is shown and
        ' False stops the registration.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]chkDispData：開始", Nothing)

            ' 交付文書番号
            If Not CheckSetValue(txtDBunsyoNo.Text) Then

                ' メッセージ（MSG_015）
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                                   MessageBoxIcon.Warning, _
                                   MessageBoxButtons.OK, _
                                   MessageBoxDefaultButton.Button1)
                Return False
            End If

            Return True

        Catch excThrow As Exception
            Throw excThrow
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[" & FRM_ID & "][交付申請確認 ]chkDispData：終了", Nothing)
        End Try
    End Function

End Class
