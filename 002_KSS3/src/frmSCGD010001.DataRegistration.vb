' Builds and saves one school's grant application, and writes the matching CSV file. initMakeTable
' builds g_dstData from the school database's table schemas. createKoufuInfo and
' createkanendoSikyuInfo each add one header row, and other methods of the form fill the
' per-person tables. workDataInsert copies that data into work tables in one transaction.
' dataInsert checks the application state, inserts new records or replaces the current ones,
' reloads them, writes the CSV through csvFileOut and then commits. The methods share g_dstData,
' g_iSchoolSerialNo, g_iModifyNo and g_strCsvFullFileName, so initMakeTable must run before any of
' the others touch the tables.
Option Explicit On
Option Infer Off

Imports KSS3.clsCsvCommon
Imports KSS3.clsCommon
Imports KSS3.clsLogCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsDefine

Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    '===========================================================================================
    '   処理名　 ： frmSCGD010001
    '   処理　　 ： スーパー交付申請画面
    '   備考　　 ：
    '===========================================================================================

    '-------------------------------------------------------------------------------------------
    '   定数定義
    '-------------------------------------------------------------------------------------------
    '画面ID

    '-------------------------------------------------------------------------------------------
    '   変数定義
    '-------------------------------------------------------------------------------------------
    'データセット
    '表示モード(1：生データ参照、2：確定データ参照、3：新規申請、4：交付状況登録)
    'レポートクラスに渡すパラメータ格納エリア
    '学校データファイル名
    'OutPut先
    'CSVファイル名（項目）
    'csvファイル名(フル)
    '学校シリアル番号
    '改訂No

    '-------------------------------------------------------------------------------------------
    'CSV作成
    '-------------------------------------------------------------------------------------------
    Private Sub csvFileOut(Optional p_intDispMode As Integer = 2)
        'スーパー用CSV作成

        Try
            'ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]csvFileOut：開始", Nothing)

            'CSV用データ
            Dim p_alCsvData As ArrayList = New ArrayList

            'ヘッダ情報作成
            Dim p_CsvArray As ArrayList = clsCsvCommon.getCsvHeaderInfoArray(g_strCsvFileName, CDate(dtpApplyDay.Text), _intShoriNendo, g_iSchoolSerialNo, g_iModifyNo)
            ' In cancel mode the file holds only the rows returned by getCsvHeaderInfoArray. Every
            ' other mode adds one summary row and then one row for each person.
            If p_intDispMode = enDispMode.eCancel Then
            Else
                '明細情報作成
                '1行目はデータ行固定
                '交付情報取得
                Dim drKoufu As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
                ' Both header tables are read at row 0 only, so they must already hold a row, from
                ' the create methods or from dataSearch. An empty table makes Rows(0) throw, and
                ' the Catch passes the exception to the caller.
                Dim drKanendo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                ' The summary row holds, in order: a marker, the application count, the document
                ' number, the date as yyyy/MM/dd, the head count, the total amount, and then the
                ' amount and remark from T_KANENDO_SIKYU_INFO.
                p_alCsvData.Add("1")  'データ行
                p_alCsvData.Add(drKoufu.Item("APPLY_TIMES").ToString())  '交付回数
                p_alCsvData.Add(drKoufu.Item("APPLY_BUNSYO_NO").ToString())  '申請文書番号（申請データの審査結果通知書番号）
                p_alCsvData.Add(Format(CDate(drKoufu.Item("APPLY_DAY").ToString()), "yyyy/MM/dd"))  '交付申請課日
                ' This counts every base row, including people skipped below for lacking matching
                ' records, so it can exceed the number of detail rows written.
                p_alCsvData.Add(g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString())  '交付(判定結果)対象者数
                p_alCsvData.Add(drKoufu.Item("APPLY_KINGAKU").ToString())  '交付申請額（合計）
                p_alCsvData.Add(drKanendo.Item("APPLY_KINGAKU").ToString())
                p_alCsvData.Add(drKanendo.Item("BIKOU").ToString())  '備考

                ' ToArray takes a copy of the fields gathered so far, which is why the same list
                ' can be cleared and reused for the next row.
                p_CsvArray.Add(p_alCsvData.ToArray())
                p_alCsvData.Clear()

                Dim drs() As DataRow
                Dim drk() As DataRow
                Dim strCertID As String
                ' Writes one detail row per person in T_JKSDAITYO_BASE order, joined to the other
                ' tables by CERTIFICATION_ID.
                For Each drJksBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                    strCertID = drJksBase.Item("CERTIFICATION_ID").ToString()

                    ' Both lookups filter by the person's ID, and only the first match of each is
                    ' used.
                    drs = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & strCertID & "'")
                    drk = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertID & "'")

                    ' A person without both an application row and a personal grant row gets no
                    ' CSV row, and no error is raised.
                    If drs.Length > 0 AndAlso drk.Length > 0 Then
                        'データ行
                        p_alCsvData.Add("1")  'データ行
                        p_alCsvData.Add(drk(0).Item("CERTIFICATION_ID"))  '事業所番号
                        p_alCsvData.Add(drs(0).Item("SERIAL_NUMBER").ToString())  '児童番号
                        ' START_YM is parsed as a date and cut to year and month, so a value that
                        ' CDate cannot parse throws and stops the whole file.
                        p_alCsvData.Add(Format(CDate(drs(0).Item("START_YM").ToString()), "yyyy/MM"))  '支給年月(YYYY/MM形式で出力 ※年月のみ出力)
                        p_alCsvData.Add(drk(0).Item("APPLY_BUNSYO_NO"))  '申請仮決定(連番は[1][2]…のような半角括弧の数字。 「不支給の場合は0と出力)
                        p_alCsvData.Add(drk(0).Item("DECIDE_BUNSYO_NO"))  '支給仮決定(連番は[1][2]…のような半角括弧の数字。 「不支給の場合は0と出力)
                        p_alCsvData.Add(drk(0).Item("APPLY_KINGAKU"))  '金額(申請仮決定金額を設定)

                        ' Writes 48 monthly fields in month order, four per month: BASE, ADDA,
                        ' ADDB and ADDC for month 1, then for month 2, and so on. Swapping the
                        ' nesting would change the column layout of the file.
                        For i As Integer = 1 To 12
                            p_alCsvData.Add(drk(0).Item("BASE_" & i.ToString()))
                            p_alCsvData.Add(drk(0).Item("ADDA_" & i.ToString()))
                            p_alCsvData.Add(drk(0).Item("ADDB_" & i.ToString()))
                            p_alCsvData.Add(drk(0).Item("ADDC_" & i.ToString()))
                        Next

                        ' The five total fields come after all monthly fields, followed by the
                        ' remark.
                        p_alCsvData.Add(drk(0).Item("DECIDE_BASE_SUM"))
                        p_alCsvData.Add(drk(0).Item("DECIDE_ADDA_SUM"))
                        p_alCsvData.Add(drk(0).Item("DECIDE_ADDB_SUM"))
                        p_alCsvData.Add(drk(0).Item("DECIDE_ADDC_SUM"))
                        p_alCsvData.Add(drk(0).Item("DECIDE_SUM"))
                        p_alCsvData.Add(drk(0).Item("BIKOU"))  '備考 申請仮決定に登録されている内容を出力

                        'CSVデータ配列にデータ追加
                        p_CsvArray.Add(p_alCsvData.ToArray())
                        ' The list is cleared so the next person's row starts empty.
                        p_alCsvData.Clear()
                    End If
                Next
            End If
            ' On failure this throws without writing, so the caller rolls back.
            If funcCheckFolder(g_OutputPath) = False Then
                Throw New IO.DirectoryNotFoundException(g_OutputPath)
            End If
            ' The output folder is joined with the current value of g_strCsvFullFileName, and the
            ' result is stored back in that field. dataInsert uses this field to delete the file
            ' when a later step fails.
            g_strCsvFullFileName = IO.Path.Combine(g_OutputPath, g_strCsvFullFileName)
            'CSV作成開始
            clsCsvCommon.OutputCSV(g_strCsvFullFileName, p_CsvArray, False, True)

        Catch ex As Exception
            '例外をスローする
            Throw ex
        Finally

            'ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]csvFileOut：終了", Nothing)
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    'メモリテーブル作成
    '-------------------------------------------------------------------------------------------
    Private Sub initMakeTable()
        ' Replaces g_dstData with a new DataSet, so any tables or rows held before are dropped.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]initMakeTable：開始", Nothing)
            ' データセットの作成
            g_dstData = New System.Data.DataSet
            'WK_STATE_MANEGE
            Dim dtStateManage As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Each table copies its schema from the school database through funcGetDBTableSchema
            ' and then gains a Decimal ROW_ID column that the schema lacks.
            dtStateManage.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_SHINSEIINFO
            Dim dtShinseiInfo As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinseiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_JKSDAITYO_BASE
            Dim dtJksDaityoBase As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoBase.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            ' The base table alone also gains a Decimal STATUS column.
            dtJksDaityoBase.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))
            'WK_JKSDAITYO_STATE
            Dim dtJksDaityoState As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dtJksDaityoState.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_JKSDAITYO_KASAN
            Dim dtJksDaityoKasan As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            dtJksDaityoKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_JKSDAITYO_DETAIL
            Dim dtJksDaityoDetail As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJksDaityoDetail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_JKSDAITYO_TEISHI
            Dim dtJksDaityoTeishi As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dtJksDaityoTeishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_KOJINKOUFUINFO
            Dim dtKojinKoufuInfo As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKojinKoufuInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'WK_KOJINKOUFUGOKEIINFO
            Dim dtKojinKoufuGokeiInfo As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKojinKoufuGokeiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'KOUFUINFO
            Dim dtKoufuInfo As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            dtKoufuInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            'KANENDOSIKYUINFO
            Dim dtKanendoSikyuInfo As System.Data.DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            dtKanendoSikyuInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            'テーブル登録時の順番に要注意 2013/01/17
            g_dstData.Tables.Add(dtStateManage)
            ' The other methods reach these tables by their schema names, such as "T_KOUFUINFO",
            ' so those names must match the strings used there. The note above asks that this add
            ' order be kept, which fixes each table's index in the collection.
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtJksDaityoBase)
            g_dstData.Tables.Add(dtJksDaityoState)
            g_dstData.Tables.Add(dtJksDaityoKasan)
            g_dstData.Tables.Add(dtJksDaityoDetail)
            g_dstData.Tables.Add(dtJksDaityoTeishi)
            g_dstData.Tables.Add(dtKojinKoufuInfo)
            g_dstData.Tables.Add(dtKojinKoufuGokeiInfo)
            g_dstData.Tables.Add(dtKoufuInfo)
            g_dstData.Tables.Add(dtKanendoSikyuInfo)

        Catch ex As Exception
            '例外をスローする
            Throw ex
        Finally
            'ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]initMakeTable：終了", Nothing)
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    'ワークデータ挿入処理（申請時用）
    '-------------------------------------------------------------------------------------------
    Private Sub workDataInsert()
        ' Saves the screen data to the work tables only. It reports success with MSG_003 and
        ' reports failure with MSG_024 before rethrowing.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataInsert：開始", Nothing)

            Using myDbAccess As New clsDBCommon
                Try
                    ' getDispData runs before the connection opens. Everything inserted below is
                    ' read from g_dstData after that call.
                    getDispData()
                    myDbAccess.Open(g_strSchoolFile)
                    myDbAccess.BeginTransaction()

                    '処理状況管理テーブルの最終申請のデータを取得する
                    Dim tbl As DataTable = New DataTable
                    ' This guards against concurrent saves. A newest stored serial above the one
                    ' the screen loaded means another application was saved in the meantime. For
                    ' example, screen serial 4 and stored serial 5 shows the warning, and Exit Try
                    ' leaves without a commit. A screen serial of 0 skips the check.
                    myDbAccess.Fill(createSQL_JksStateMaxGet(), tbl)
                    Dim JksState_SerialNumber As Integer = CInt(tbl.Rows(0)("SERIAL_NUMBER"))
                    If g_iSchoolSerialNo > 0 AndAlso JksState_SerialNumber > g_iSchoolSerialNo Then
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Try
                    End If

                    'ワークデータを削除する
                    workDataDelete(myDbAccess)

                    '最新の申請データ（未チェックのワークデータ)を取得する
                    Dim tblWorkMax As DataTable = New DataTable
                    ' The new work state record takes the largest work serial plus one. For
                    ' example, SRL_MAX 7 gives 8, and every work application row below is linked
                    ' to that number.
                    myDbAccess.Fill(CreateSQL_SelectWorkStateManage_GetMaxSerialNo(), tblWorkMax)
                    Dim work_SerialNumber As Integer = CInt(tblWorkMax.Rows(0)("SRL_MAX") + 1)
                    myDbAccess.Execute(createSQL_InsertWorkStateMng(work_SerialNumber))

                    '確定実績レコードシーケンスの最大値を取得
                    Dim tblkakuKakutei As DataTable = New DataTable
                    ' The sequence counter starts at the stored maximum and is raised once per
                    ' person. The application count is the stored maximum plus one and is shared
                    ' by all rows from this save.
                    myDbAccess.Fill(CreateSQL_GetWorkKakuteiRecordMax(), tblkakuKakutei)
                    Dim kakuteiRecordSeq As Integer = CInt(tblkakuKakutei.Rows(0)("SEQ_MAX"))
                    Dim workAPPLY_TIMES As Integer = CInt(tblkakuKakutei.Rows(0)("APPLY_TIMES_MAX") + 1)

                    Dim work_SerialNumber_shinsei As Integer
                    Dim certID As String
                    For Each dRow As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        certID = CStr(dRow("CERTIFICATION_ID"))
                        ' Incrementing before the insert gives the first person SEQ_MAX+1 and
                        ' keeps the numbers consecutive. For example, SEQ_MAX 10 with three people
                        ' gives 11, 12 and 13.
                        kakuteiRecordSeq += 1

                        'ワーク交付情報の最新の修正№を取得
                        Dim tblkakuRecordMaxSeq As DataTable = New DataTable
                        ' Each person's work application serial is that person's own maximum plus
                        ' one, so the count runs separately for each certification ID.
                        myDbAccess.Fill(CreateSQL_GetWorkShinseiInfoMax(certID), tblkakuRecordMaxSeq)
                        '修正№に1たし算
                        work_SerialNumber_shinsei = CInt(tblkakuRecordMaxSeq.Rows(0)("SERIAL_MAX") + 1)

                        'ワーク申請情報の追加
                        myDbAccess.Execute(CreateSQL_InsertWorkShinseiInfo(certID, work_SerialNumber_shinsei, work_SerialNumber))

                        'ワーク確定実績レコードの追加
                        myDbAccess.Execute(CreateSQL_InsertWorkKakuteiRecord(kakuteiRecordSeq, certID, work_SerialNumber_shinsei, workAPPLY_TIMES))

                        '個人交付情報を登録する
                        Dim drs() As DataRow
                        ' The personal grant row is written only when the person has one in
                        ' memory. The application and sequence records are written for every base
                        ' row.
                        drs = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & certID & "'")
                        If drs.Length > 0 Then
                            myDbAccess.Execute(createSQL_InsertWorkKojinKoufuInfo(drs(0), work_SerialNumber_shinsei))
                        End If
                    Next

                    ' Both header rows are stamped with the same application count as the sequence
                    ' records, because their APPLY_TIMES column in memory is only 0.
                    myDbAccess.Execute(createSQL_InsertWorkKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), workAPPLY_TIMES))

                    myDbAccess.Execute(createSQL_InsertWorkKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), workAPPLY_TIMES))

                    ' The commit comes after every insert, so the work tables never hold only part
                    ' of one save.
                    myDbAccess.Commit()

                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Catch ex As Exception
                    ' Every failure, even inside Exit Try's caller path, rolls back and then
                    ' reaches the outer handler, which shows the MSG_024 warning and rethrows.
                    myDbAccess.Rollback()
                    Throw ex
                Finally
                    myDbAccess.Close()
                End Try
            End Using

        Catch ex As Exception
            ' The existing note links this message to exclusive control of the operations
            ' database. The message is shown for any exception in this method, not just lock
            ' errors.
            funcShowMsgWarning(GetMessage(FRM_ID, "MSG_024", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)    '運用管理ＤＢ排他制御
            Throw ex
        Finally
            'ログ出力
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]workDataInsert：終了", Nothing)
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    '交付情報の作成
    '-------------------------------------------------------------------------------------------
    Private Sub createKoufuInfo()
        ' Amounts are added in Long, so large totals do not overflow as they would in Integer.
        Const L_NUMERIC As Long = 0
        Dim lngApplySum As Long = L_NUMERIC
        Dim lngApplyKingaku As Long = L_NUMERIC

        Try
            ' NewRow only takes on the table's columns. The row stays outside the table until
            ' Rows.Add below.
            Dim drKoufu As DataRow = g_dstData.Tables("T_KOUFUINFO").NewRow

            With drKoufu
                .Item("TDFK_ID") = _strTDFKCode
                .Item("SCHOOL_SYU") = _strSchoolShu
                .Item("SCHOOL_ID") = _strSchoolCode
                .Item("COURSE") = _strSchoolCource
                .Item("TARGET_YEAR") = _intShoriNendo
                ' APPLY_TIMES and DELETE_FLG start at 0. The savers pass the real application
                ' count to their insert SQL separately.
                .Item("APPLY_TIMES") = 0
                .Item("DELETE_FLG") = 0
                .Item("STATUS") = "0"

                '交付申請日(表面)
                .Item("APPLY_DAY") = Format(CDate(dtpApplyDay.Text), "yyyy/MM/dd")
                '対象期間
                .Item("KIKAN_START") = CDate(funcStartDay(_intShoriNendo).ToString())
                ' The target period comes from funcStartDay and funcEndDay for the processing
                ' year, converted through strings into Date values.
                .Item("KIKAN_END") = CDate(funcEndDay(_intShoriNendo).ToString())

                '対象者数（審査結果通知書記載人数）
                .Item("TARGET_STUDENT_CNT") = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count

                ' Only DECIDE_SUM values that pass CheckSetValue and parse as Long are added.
                ' Others are skipped without an error. For example, values 1000, 2500 and "abc"
                ' give a total of 3500.
                For Each dcRow As DataRow In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                    If CheckSetValue(dcRow.Item("DECIDE_SUM")) Then
                        If Long.TryParse(dcRow("DECIDE_SUM").ToString(), lngApplySum) Then
                            lngApplyKingaku += lngApplySum
                        End If
                    End If

                Next

                .Item("APPLY_KINGAKU") = lngApplyKingaku
            End With

            '交付情報のレコードの追加
            g_dstData.Tables("T_KOUFUINFO").Rows.Add(drKoufu)
            ' AcceptChanges applies to the whole DataSet, so all rows in every table are marked
            ' Unchanged, not just the new one.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    '年度支給情報の作成
    '-------------------------------------------------------------------------------------------
    Private Sub createkanendoSikyuInfo()
        Try
            ' Only the key columns are set here. The amount and remark that csvFileOut reads are
            ' filled in elsewhere.
            Dim drKanendoSikyu As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").NewRow

            With drKanendoSikyu
                .Item("TDFK_ID") = _strTDFKCode
                .Item("SCHOOL_SYU") = _strSchoolShu
                .Item("SCHOOL_ID") = _strSchoolCode
                .Item("COURSE") = _strSchoolCource
                .Item("TARGET_YEAR") = _intShoriNendo
                .Item("APPLY_TIMES") = 0
                .Item("DELETE_FLG") = 0
            End With

            '年度支給情報のレコードの追加
            g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add(drKanendoSikyu)
            ' As in createKoufuInfo, this commits the row state of every table in g_dstData.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    '画面設定データクリア
    '-------------------------------------------------------------------------------------------
    Private Sub clearDispData()
        ' Resets the input controls and empties g_dstData so the next search starts with no rows.
        Try
            'チェッカーブロー文書NoのＢクリア
            txtCBunSyoNo.Text = String.Empty

            '交付申請日
            Dim sysDate As DateTime = DateTime.Today
            ' The application date goes back to today, the default for a new application.
            dtpApplyDay.Value = sysDate

            '表示クリア
            dgvRegister.Rows.Clear()
            dgvRegister.ScrollBars = ScrollBars.None

            '2013/02/20 ADD データセットのデータをクリア
            g_dstData.Clear()
            ' Clear removes rows but keeps the tables and schemas built by initMakeTable.
            ' AcceptChanges then leaves no pending row state.
            g_dstData.AcceptChanges()

            '対象者数
            txtStudentNum.Text = String.Empty

            '交付計 - 交付申請額
            txtApplyAmount.Text = String.Empty

            '交付計 - 年度支給額
            txtKanendoSum.Text = String.Empty

            '交付計 - 交付申請額
            txtApplySum.Text = String.Empty

            '交付計 - 備考
            txtBikou.Text = String.Empty

        Catch ex As Exception
            '例外をスローする
            Throw ex
        Finally

        End Try
    End Sub

    '-------------------------------------------------------------------------------------------
    'データ挿入処理（基本台帳へデータ挿入）
    '-------------------------------------------------------------------------------------------
    Private Function dataInsert(ByRef p_strMsg As String) As Integer
        ' The result is a status code. It is 0 after a successful commit and 2 when the user
        ' cancels. It is 3 when an application is already in progress, 5 when other applications
        ' conflict (with p_strMsg and g_alCertification set), and 6 when the screen's serial is
        ' out of date. Every non-zero return rolls back first.
        Dim intMode As Integer = 1
        ' flgNew stays True only when no earlier grant record exists. Otherwise the current
        ' records are replaced at their present numbers.
        Dim flgNew As Boolean = True

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]dataInsert：開始", Nothing)

            Using myDbAccess As New clsDBCommon
                Try
                    Dim dt As New DataTable
                    Dim koufuAPPLY_TIMES As Integer
                    ' Cleared up front so IDs from an earlier call never survive into this result.
                    g_alCertification.Clear()

                    '運用管理DBオープン（トランザクション開始）
                    myDbAccess.Open(g_strSchoolFile)
                    myDbAccess.BeginTransaction()

                    '改訂Noを取得する
                    Dim dt2 As New DataTable
                    myDbAccess.Fill(createSQL_ModifyMaxGet(), dt2)
                    ' The revision number is the stored maximum plus one. csvFileOut later writes
                    ' it into the CSV header.
                    g_iModifyNo = CInt(dt2.Rows(0)("MDFY_MAX") + 1)

                    '交付情報の履歴№（最新の履歴）取得
                    Dim dt3 As New DataTable
                    myDbAccess.Fill(createSQL_KoufuInfoMaxApplyTimesGet(), dt3)
                    ' This is the latest application count. It is raised only for a new
                    ' application and kept as is when replacing.
                    koufuAPPLY_TIMES = CInt(dt3.Rows(0)("TIMES_MAX"))


                    '================================================================================
                    '  【処理状態判断】

                    '申請中データ取得
                    dt.Clear()
                    ' This uses the same query as ChkHenkouKoufu. A positive serial means an
                    ' application is in progress, so nothing is written and 3 is returned.
                    myDbAccess.Fill(createSQL_JksStateGetHenkouKoufu(), dt)
                    Dim JksState_SerialNumberShinsei As Integer = CInt(dt.Rows(0)("SERIAL_NUMBER"))
                    If JksState_SerialNumberShinsei > 0 Then
                        ' 申請中データがある場合は更新できない為ロールバックして処理を終了
                        myDbAccess.Rollback()
                        intMode = 3
                        Return intMode
                    End If


                    '自国への申請中のデータ取得（他国には交付されていない）
                    dt.Clear()
                    ' Any returned row blocks the save. Its certification IDs go to
                    ' g_alCertification and its message goes to p_strMsg for the caller.
                    myDbAccess.Fill(createSQL_JksStateCheckOtherApply(), dt)
                    If dt.Rows.Count > 0 Then
                        ' 申請中データがある場合は更新できない為ロールバックして処理を終了
                        p_strMsg = getOtherApplyMessage(dt, True)
                        g_alCertification = getCertificationIdList(dt)
                        myDbAccess.Rollback()
                        intMode = 5
                        Return intMode
                    End If


                    '自国への申請中のデータ取得（対象年度が異なっているデータ）
                    dt.Clear()
                    ' This second check works the same way, for in-progress data with a different
                    ' target year.
                    myDbAccess.Fill(createSQL_JksStateCheckTargetYear(), dt)
                    If dt.Rows.Count > 0 Then
                        ' 申請中データがある場合は更新できない為ロールバックして処理を終了
                        p_strMsg = getOtherApplyMessage(dt, True)

                        g_alCertification = getCertificationIdList(dt)
                        myDbAccess.Rollback()
                        intMode = 5
                        Return intMode
                    End If
                    '================================================================================


                    '================================================================================
                    '  処理状況・履歴管理情報取得
                    '================================================================================
                    'SC交付情報を取得する
                    dt.Clear()
                    ' Reads the latest grant record's serial and status. When there is none,
                    ' serial 0 and an empty status mark a first application.
                    myDbAccess.Fill(createSQL_JksStateGetKoufu(), dt)

                    Dim JksState_SerialNumber_koufu As Integer
                    Dim JksState_Status_koufu As String
                    If dt.Rows.Count > 0 Then
                        '履歴№とステータス取得
                        JksState_SerialNumber_koufu = CInt(dt.Rows(0)("SERIAL_NUMBER"))
                        JksState_Status_koufu = CStr(dt.Rows(0)("STATUS"))
                    Else
                        '初回交付申請
                        JksState_SerialNumber_koufu = 0
                        JksState_Status_koufu = ""
                    End If

                    '最新時が更新申請の場合、交付申請は出来ない。
                    If JksState_Status_koufu = "3" Then
                        '最新データと比較（更新申請中の場合は通常更新が出来ない）
                        dt.Clear()
                        ' This check runs only when the latest grant status is "3". It rejects the
                        ' save with 6 when a newer serial exists than the one the screen was
                        ' opened with.
                        myDbAccess.Fill(createSQL_JksStateMaxGet(), dt)
                        Dim JksState_SerialNumber As Integer = CInt(dt.Rows(0)("SERIAL_NUMBER"))
                        If g_iSchoolSerialNo > 0 AndAlso JksState_SerialNumber > g_iSchoolSerialNo Then
                            ' 最新のデータをと学校画面で選択したデータのシリアルナンバーが異なる場合ロールバックして本画面を終了させる。
                            myDbAccess.Rollback()
                            intMode = 6
                            Return intMode
                        End If
                    End If
                    '================================================================================

                    If JksState_SerialNumber_koufu > 0 Then
                        ' Status "1" and any other status each ask for confirmation with a
                        ' different message. Cancel is the default button, and cancelling rolls
                        ' back and returns 2.
                        If JksState_Status_koufu = "1" Then
                            'ケース01：最新が交付決定通知書の場合、履歴№をアップする
                            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                                myDbAccess.Rollback()
                                intMode = 2
                                Return intMode
                            End If
                            flgNew = False
                        Else
                            ''ケース02：最新が変更申請、修正申請、資格喪失届の場合、履歴№をアップする
                            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                                myDbAccess.Rollback()
                                intMode = 2
                                Return intMode
                            End If
                            flgNew = False
                        End If
                    End If

                    ' A new application takes the next school serial and raises the application
                    ' count by one. Replacing deletes the state and header rows at the current
                    ' count so they can be inserted again.
                    If flgNew = True Then
                        '新規申請時
                        dt.Clear()
                        myDbAccess.Fill(createSQL_JksStateMaxGet(), dt)
                        g_iSchoolSerialNo = CInt(dt.Rows(0)("SERIAL_NUMBER") + 1)
                        '交付情報の履歴№をアップにする
                        koufuAPPLY_TIMES += 1
                    Else
                        'KOUFU_STATEデータの削除
                        myDbAccess.Execute(createSQL_DeleteSt())

                        '（KOUFU_INFO・KANENDO_SIKYU_INFO）を削除する
                        myDbAccess.Execute(createSQL_DeleteKoufuInfo(koufuAPPLY_TIMES))
                        myDbAccess.Execute(createSQL_DeleteKanendoSikyuInfo(koufuAPPLY_TIMES))
                    End If

                    '交付状況管理テーブルに全件（4レコード）を追加
                    myDbAccess.Execute(createSQL_InsertSt())

                    Dim work_SerialNumerMaxShinsei As Integer
                    Dim drsS() As DataRow
                    Dim KojinKoufu() As DataRow
                    Dim drsKB() As DataRow
                    ' For each person, this writes the application, personal grant, grant total
                    ' and sequence records.
                    For Each dRow As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                        Dim certID As String = CStr(dRow("CERTIFICATION_ID"))

                        Dim dtShinseiMax As New DataTable
                        myDbAccess.Fill(createSQL_ShinseiInfoMaxGet(certID), dtShinseiMax)
                        ' A new application uses the person's maximum serial plus one. Replacing
                        ' reuses the maximum and first deletes the four kinds of records stored
                        ' under it, so the inserts below do not duplicate them.
                        work_SerialNumerMaxShinsei = CInt(dtShinseiMax.Rows(0)("SERIAL_NUMBER"))
                        If flgNew = True Then
                            '申請シリアルナンバーに1たし算
                            work_SerialNumerMaxShinsei += 1
                        Else
                            ''ケース02：変更申請、修正申請、資格喪失届
                            'Kakutei_RECORDの削除
                            myDbAccess.Execute(createSQL_DeleteShinseiInfo(certID, work_SerialNumerMaxShinsei))
                            myDbAccess.Execute(createSQL_DeleteKojinKoufuInfo(certID, work_SerialNumerMaxShinsei))

                            '個数単価以外の場合は個人交付金額合計情報の削除
                            myDbAccess.Execute(createSQL_DeleteKojinKoufuGokeiInfo(certID, work_SerialNumerMaxShinsei))
                            myDbAccess.Execute(createSQL_DeleteKakuteiRecord(certID, work_SerialNumerMaxShinsei))
                        End If


                        ' When memory holds no application row for this person,
                        ' createShinseiInfoTable builds one from the latest stored application.
                        If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                            drsS = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & certID & "'")
                            If drsS.Length = 0 Then
                                'データがない場合、直近の申請データから
                                drsS = createShinseiInfoTable(certID, work_SerialNumerMaxShinsei)
                            End If
                        Else
                            'データがない場合、直近の申請データから
                            drsS = createShinseiInfoTable(certID, work_SerialNumerMaxShinsei)
                        End If

                        '申請情報
                        myDbAccess.Execute(createSQL_InsertShinseiInfo(drsS(0), work_SerialNumerMaxShinsei))

                        '交付申請の場合、個人交付金額情報（KOJIN_KOUFU_INFO）を登録する
                        KojinKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & certID & "'")
                        ' There is no fallback here. Each person must have a personal grant row
                        ' and a grant total row in memory, otherwise indexing (0) throws and the
                        ' whole save rolls back.
                        myDbAccess.Execute(createSQL_InsertKojinKoufuInfo(KojinKoufu(0), work_SerialNumerMaxShinsei))

                        '個数単価以外の場合は個人交付金額合計情報も登録する
                        drsKB = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & certID & "'")
                        myDbAccess.Execute(createSQL_InsertKojinKoufuGokeiInfo(drsKB(0), work_SerialNumerMaxShinsei))

                        ' 2013/03/25 交付申請はWK_KAKUTEI_RECORDの最大履歴№に１を加算して新履歴№を設定する
                        Dim dt5 As New DataTable
                        ' The sequence maximum is queried again for each person inside the
                        ' transaction, so each insert sees the one before it. For example, SEQ_MAX
                        ' 20 gives 21, then 22.
                        myDbAccess.Fill(createSQL_KakuteiRecordMaxSeqGet(), dt5)
                        Dim work_MaxSEQ As Integer = CInt(dt5.Rows(0)("SEQ_MAX") + 1)

                        myDbAccess.Execute(createSQL_InsertKakuteiRecord(work_MaxSEQ, certID, work_SerialNumerMaxShinsei, koufuAPPLY_TIMES))
                    Next

                    '交付情報・年度支給情報
                    Dim sqlDtShinseiInfoInsert As String = createSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), koufuAPPLY_TIMES)
                    ' Both header rows are written with the same application count used for the
                    ' sequence records above.
                    myDbAccess.Execute(createSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), koufuAPPLY_TIMES))
                    myDbAccess.Execute(createSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), koufuAPPLY_TIMES))
                    '更新後のデータを取得する
                    g_iDispMode = enDispMode.eDecide
                    g_arReportsParam(4) = g_iSchoolSerialNo

                    'データセットクリア
                    g_dstData.Clear()
                    ' The reload uses the open connection inside the transaction, so csvFileOut
                    ' sees the rows just written before they are committed.
                    g_dstData.AcceptChanges()

                    'データ再取得
                    dataSearch(myDbAccess, g_dstData, g_iDispMode)

                    'csv作成処理
                    csvFileOut(enDispMode.eDecide)

                    'ワークデータ削除
                    workDataDelete(myDbAccess)

                    ' The commit comes after the CSV is written and the work tables are cleared,
                    ' so any earlier failure leaves both the database and the file unchanged.
                    myDbAccess.Commit()
                    ' This message is shown only after the CSV and the commit have succeeded.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return 0

                Catch ex As Exception
                    ' Rollback comes first, then the CSV is deleted using the path that csvFileOut
                    ' stored, which may not exist yet if the failure came earlier.
                    myDbAccess.Rollback()
                    '例外削除（作成したCSVは削除する）
                    clsCsvCommon.DeleteFile(g_strCsvFullFileName)
                    '例外をスローする
                    Throw ex
                Finally
                    myDbAccess.Close()
                End Try
            End Using

        Catch ex As Exception
            '例外をスローする
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]dataInsert：終了", Nothing)
        End Try

    End Function

    '-------------------------------------------------------------------------------------------
    '交付申請時の画面データチェック
    '-------------------------------------------------------------------------------------------
    Private Function chkDispData() As Boolean
        ' The only check is that the document number box is filled. When it is empty, this shows
        ' MSG_018 and returns False.
        Dim flg As Boolean = True

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]chkDispData：開始", Nothing)

            'チェッカーブロー文書Noが未記入の場合
            If Not (CheckSetValue(txtCBunSyoNo.Text)) Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_018", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                flg = False
                Return flg
            End If

            Return flg
        Catch ex As Exception
            Throw ex

        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]chkDispData：終了", Nothing)
        End Try
    End Function

    '-------------------------------------------------------------------------------------------
    'クリック処理（変更交付ボタン）
    '-------------------------------------------------------------------------------------------
    Private Function ChkHenkouKoufu() As Boolean
        ' Opens a read-only connection without a transaction. It returns True when no application
        ' is in progress, meaning the serial is 0 or less, and False otherwise, using the same
        ' query as dataInsert's first guard.
        Using myDbAccess As New clsDBCommon
            Try
                myDbAccess.Open(g_strSchoolFile)

                Dim tbl As DataTable = New DataTable
                myDbAccess.Fill(createSQL_JksStateGetHenkouKoufu(), tbl)

                ' The value is kept as Object and compared with > through late binding, so a
                ' DBNull value raises an exception that is rethrown to the caller.
                Dim JksState_SerialNumber As Object = tbl.Rows(0)("SERIAL_NUMBER")
                If JksState_SerialNumber > 0 Then
                    Return False
                Else
                    Return True
                End If


            Catch ex As Exception
                Throw ex
            Finally
                myDbAccess.Close()
            End Try
        End Using
    End Function
End Class
