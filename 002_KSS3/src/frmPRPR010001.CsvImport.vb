' Imports a results-report CSV into an in-memory DataSet for frmPRPR010001, shows the resulting
' amounts, and copies the operator's edits back into the rows. InitMakeTable must run first,
' because it builds g_dstData and g_dstDecide from database table schemas, and the other data
' methods read those tables by name. CsvInput loads the ledger, reads and checks the CSV, and
' fills the result, in-year payment, application and per-student tables. It then calls setDispData
' and DispParts with mode 1. setDispData and getDispData both read row 0 of the result and in-year
' tables, so those rows must exist; DispParts switches control state for modes 0 to 3, and
' ClearDispData empties both DataSets while keeping their schemas.
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports


Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで必要です。"
#End Region

#Region "定数定義"

    ''' <summary>
    ''' Form identifier passed to clsMsgCommon.GetMessage so that message keys such as MSG_004 are
    ''' looked up for this screen.
    ''' </summary>
    Private Const FRM_ID As String = "frmPRPR010001"

    ''' <summary>
    ''' Category key handed to clsCommon.ConvCodeMaster in setDispData to turn the result row's
    ''' STATUS code into display text.
    ''' </summary>
    Private Const C_CATEGORY_DECIDE_FLAG As String = "確定フラグ"

#End Region

#Region "変数定義"
    ''' <summary>
    ''' Holds the decided-amount tables (T_KOUFUINFO, T_KOJINKOUFUINFO, T_KOJINKOUFUGOKEIINFO,
    ''' T_KANENDO_SIKYU_INFO) created in InitMakeTable; setDispData reads row 0 of its T_KOUFUINFO
    ''' and T_KANENDO_SIKYU_INFO tables to build the decided total.
    ''' </summary>
    Private g_dstDecide As DataSet

    ''' <summary>
    ''' 取込CSVファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private g_strInCsvFileName As String

    ''' <summary>
    ''' 取込CSV内通し番号
    ''' </summary>
    ''' <remarks></remarks>
    Private g_iSchoolSerialNo As Integer

    ''' <summary>
    ''' CSV内の通し番号
    ''' </summary>
    ''' <remarks></remarks>
    Private g_iCsvSchoolSerialNo As Integer

    ''' <summary>
    ''' CSV内の通し番号
    ''' </summary>
    ''' <remarks></remarks>
    Private g_iCsvModifyNo As Integer

#End Region


#Region "CSVファイル入力処理"

    ''' <summary>
    ''' CSVファイル取込処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CsvInput(p_strFileName As String)

        Dim arrCsv As ArrayList
        Dim flagCSVInput = False
        Dim flagCheckSerialNo As Boolean
        Dim flagCheckModifyTimes As Boolean
        ' Maps each student's certification ID to their application serial number for the
        ' duplicate check; Hashtable.Add throws ArgumentException if one certification ID appears
        ' twice, and that exception leaves CsvInput through its Catch.
        Dim htCsvSerial As New Hashtable
        Dim strErrorMessage As String = String.Empty
        ' Shared parse buffer reused for the serial number, revision number, result amount and
        ' in-year amount, so each use must read it right after its own TryParse.
        Dim lngSerialNo As Long = 0

        Dim iErrorRowCount As Integer = 0
        Dim csvData As clsCsvCommon.csvInJissekiHoukoku
        flagCheckSerialNo = False
        flagCheckModifyTimes = False

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CsvInput：開始")

            '新規台帳データを取得する
            Call DataSearch(g_dstData, 1)

            ' テーブル件数チェック
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                ' With no ledger rows there is nothing to match the CSV against, so the form
                ' returns to mode 0 and Exit Try jumps to the Finally that logs the end.
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                g_iDispMode = 0
                Call DispParts(g_iDispMode)
                Exit Try
            End If

            arrCsv = New ArrayList

            ' CSVファイル読込
            flagCSVInput = clsCsvCommon.InputCSV(
                    clsCsvCommon.enmCsvType.Csv_Jisseki, p_strFileName, arrCsv, iErrorRowCount, strErrorMessage)

            ' InputCSV fills arrCsv with one record per CSV line and reports a bad-row count and
            ' an error text, which the Else branch puts into the MSG_005 warning when it returns
            ' False.
            If flagCSVInput = True Then
                ' Records are used by position: 0 carries the serial and revision numbers, target
                ' year and file name, 2 the school identifiers, 3 the result summary, 4 the
                ' in-year payment, and 5 onward one student each; with fewer than five records
                ' this block is skipped, but the display steps below still run.
                If arrCsv.Count >= 5 Then
                    ' CSVファイル上のシリアルNo
                    g_iCsvSchoolSerialNo = 0
                    ' A value that fails Long.TryParse leaves 0; one that parses but exceeds the
                    ' Integer range makes CInt throw OverflowException.
                    If Long.TryParse(arrCsv.Item(0).strSinSeiKai, lngSerialNo) = True Then
                        g_iCsvSchoolSerialNo = CInt(lngSerialNo)
                    End If
                    ' CSVファイル上の改訂番号
                    g_iCsvModifyNo = 0
                    ' The revision number is parsed the same way, e.g. a field of "3" gives
                    ' g_iCsvModifyNo = 3, while an empty field leaves 0.
                    If Long.TryParse(arrCsv.Item(0).strSyuuseiKai, lngSerialNo) = True Then
                        g_iCsvModifyNo = CInt(lngSerialNo)
                    End If

                    ' シリアルNoチェック用データ作成
                    For Each csvData In arrCsv
                        ' Only records with both a certification ID and a serial number are added,
                        ' so the header and summary records drop out here when those fields are
                        ' empty; CInt throws on a non-numeric serial.
                        If clsCommon.CheckSetValue(csvData.strCertificationId) _
                            AndAlso clsCommon.CheckSetValue(csvData.strShinseiSerialNumber) Then
                            htCsvSerial.Add(csvData.strCertificationId, CInt(csvData.strShinseiSerialNumber))
                        End If
                    Next

                    ' シリアルNoの重複チェック(登録済み、及びCSVファイル内)
                    flagCheckSerialNo = clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, htCsvSerial, False, True)
                    ' シリアルNoが既に存在する場合はエラーとする
                    If flagCheckSerialNo = False Then
                        ' A False result from CheckSerialNoForPR stops the import before any table
                        ' is touched and leaves the form in mode 0.
                        g_iDispMode = 0
                        Call DispParts(g_iDispMode)
                        Exit Try
                    End If

                    ' 修正回数の重複チェック
                    flagCheckModifyTimes = clsCsvCommon.CheckModifyTimesForPR(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)
                    ' A False result here means this revision number was already recorded; the
                    ' file is passed to funcRemoveFolderCSV before stopping, so it cannot be
                    ' imported again.
                    If flagCheckModifyTimes = False Then
                        ' 修正回数が一致した場合、再度CSVの取込は行わせない
                        clsCsvCommon.funcRemoveFolderCSV(p_strFileName)
                        g_iDispMode = 0
                        Call DispParts(g_iDispMode)
                        Exit Try
                    End If

                    ' These two fields are set only after both checks pass, so a rejected file
                    ' leaves the previous values in place.
                    g_strInCsvFileName = arrCsv.Item(0).strCSVFileName
                    g_iSchoolSerialNo = g_iCsvSchoolSerialNo

                    ' T_JISSEIKIINFO and T_KANENDO_SIKYU_INFO hold a single row; an empty table
                    ' gets a blank row so that the With blocks and setDispData can address
                    ' Rows(0).
                    If g_dstData.Tables("T_JISSEIKIINFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_JISSEIKIINFO").Rows.Add()

                    End If
                    ' The result summary record supplies status, student count and amount; the
                    ' school keys come from record 2 and the target year from record 0.
                    csvData = arrCsv.Item(3)
                    With g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
                        .Item("TDFK_ID") = arrCsv.Item(2).strSchoolTdkfId
                        .Item("SCHOOL_SYU") = arrCsv.Item(2).strSchoolSyu
                        .Item("SCHOOL_ID") = arrCsv.Item(2).strSchoolId
                        .Item("COURSE") = arrCsv.Item(2).strSchoolCourse
                        .Item("TARGET_YEAR") = arrCsv.Item(0).strTargetYear
                        .Item("STATUS") = csvData.strJissekiStatus
                        .Item("STUDENT_CNT") = csvData.strJissekiStudentCnt
                        ' JISSEIKI_AMOUNT is written only when the text parses as a Long;
                        ' otherwise the column keeps its previous value.
                        If Long.TryParse(csvData.strJissekiAmount, lngSerialNo) = True Then
                            .Item("JISSEIKI_AMOUNT") = lngSerialNo
                        End If
                    End With

                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()
                    End If
                    ' Record 4 fills the in-year payment row the same way; APPLY_KINGAKU is parsed
                    ' like the result amount and is the value setDispData shows in mode 1.
                    csvData = arrCsv.Item(4)
                    With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                        .Item("TDFK_ID") = arrCsv.Item(2).strSchoolTdkfId
                        .Item("SCHOOL_SYU") = arrCsv.Item(2).strSchoolSyu
                        .Item("SCHOOL_ID") = arrCsv.Item(2).strSchoolId
                        .Item("COURSE") = arrCsv.Item(2).strSchoolCourse
                        .Item("TARGET_YEAR") = arrCsv.Item(0).strTargetYear
                        .Item("APPLY_TIMES") = csvData.strKanendoApplyTimes
                        If Long.TryParse(csvData.strKanendoApplyKingaku, lngSerialNo) = True Then
                            .Item("APPLY_KINGAKU") = lngSerialNo
                        End If
                        .Item("BIKOU") = csvData.strKanendoBikou
                    End With

                    Dim shinseiRows() As DataRow
                    Dim kojinkoufuRows() As DataRow
                    Dim shinseiRow As DataRow
                    Dim kojinkoufuRow As DataRow
                    ' Each student record from position 5 onward is matched to existing rows by
                    ' certification ID; only the first match returned by Select is updated.
                    For i As Int32 = 5 To arrCsv.Count - 1
                        csvData = arrCsv.Item(i)

                        shinseiRows = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID='" & csvData.strCertificationId & "'")
                        kojinkoufuRows = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & csvData.strCertificationId & "'")

                        ' A student without an application row gets a new one with STATUS "2"; an
                        ' existing row only has its serial number and start month overwritten and
                        ' keeps its other columns.
                        If shinseiRows.Length = 0 Then
                            shinseiRow = g_dstData.Tables("T_SHINSEIINFO").NewRow
                            With shinseiRow
                                .Item("CERTIFICATION_ID") = csvData.strCertificationId
                                .Item("SERIAL_NUMBER") = csvData.strShinseiSerialNumber
                                .Item("APPLY_DAY") = csvData.strShinseiApplyDay
                                .Item("APPLY_KUBUN") = csvData.strShinseiApplyKubun
                                .Item("START_YM") = csvData.strShinseiStartYm
                                .Item("STATUS") = "2"
                            End With
                            g_dstData.Tables("T_SHINSEIINFO").Rows.Add(shinseiRow)
                        Else
                            shinseiRows(0).Item("SERIAL_NUMBER") = csvData.strShinseiSerialNumber
                            shinseiRows(0).Item("START_YM") = csvData.strShinseiStartYm
                        End If

                        ' A new per-student row also takes the target year from record 0 and uses
                        ' the application serial number as APPLY_TIMES; an existing row keeps
                        ' those values and its key, and only amounts, month values, totals and
                        ' remarks are replaced.
                        If kojinkoufuRows.Length = 0 Then
                            kojinkoufuRow = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow
                            With kojinkoufuRow
                                .Item("CERTIFICATION_ID") = csvData.strCertificationId
                                .Item("TARGET_YEAR") = arrCsv.Item(0).strTargetYear
                                .Item("APPLY_TIMES") = csvData.strShinseiSerialNumber
                                .Item("APPLY_BUNSYO_NO") = csvData.strApplyBunsyoNo
                                .Item("APPLY_KINGAKU") = csvData.strApplyKingaku
                                ' aryMonth holds twelve lists, one per month, each with at least
                                ' four strings in the order base, add A, add B, add C; for j = 1
                                ' the row's BASE_1, ADDA_1, ADDB_1 and ADDC_1 come from
                                ' aryMonth(0) items 0 to 3.
                                For j = 1 To 12
                                    .Item("BASE_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(0)
                                    .Item("ADDA_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(1)
                                    .Item("ADDB_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(2)
                                    .Item("ADDC_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(3)
                                Next
                                .Item("DECIDE_BASE_SUM") = csvData.strDecideBaseSum
                                .Item("DECIDE_ADDA_SUM") = csvData.strDecideAddaSum
                                .Item("DECIDE_ADDB_SUM") = csvData.strDecideAddbSum
                                .Item("DECIDE_ADDC_SUM") = csvData.strDecideAddcSum
                                .Item("DECIDE_SUM") = csvData.strDecideSum
                                .Item("BIKOU") = csvData.strBikou
                            End With

                            g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(kojinkoufuRow)
                        Else
                            With kojinkoufuRows(0)
                                .Item("APPLY_BUNSYO_NO") = csvData.strApplyBunsyoNo
                                .Item("APPLY_KINGAKU") = csvData.strApplyKingaku
                                ' Same month mapping as for a new row; a month list with fewer
                                ' than four items makes Item throw ArgumentOutOfRangeException.
                                For j = 1 To 12
                                    .Item("BASE_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(0)
                                    .Item("ADDA_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(1)
                                    .Item("ADDB_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(2)
                                    .Item("ADDC_" & j.ToString()) = CType(csvData.aryMonth(j - 1), List(Of String)).Item(3)
                                Next
                                .Item("DECIDE_BASE_SUM") = csvData.strDecideBaseSum
                                .Item("DECIDE_ADDA_SUM") = csvData.strDecideAddaSum
                                .Item("DECIDE_ADDB_SUM") = csvData.strDecideAddbSum
                                .Item("DECIDE_ADDC_SUM") = csvData.strDecideAddcSum
                                .Item("DECIDE_SUM") = csvData.strDecideSum
                                .Item("BIKOU") = csvData.strBikou
                            End With
                        End If

                    Next

                End If
                ' AcceptChanges marks every imported and updated row as unchanged, so afterwards
                ' the DataSet reports no pending changes; this also runs when the record count was
                ' below five.
                g_dstData.AcceptChanges()

                ' 確定データ出力CSVを作成
                Call CreateKojinGokeiInfoTable()

                ' Mode 1 makes setDispData take the in-year amount from APPLY_KINGAKU and makes
                ' DispParts enable the editing controls and the decide button.
                g_iDispMode = 1
                Call setDispData(g_iDispMode)

                Call DispParts(g_iDispMode)

                'CSVファイルフォルダ削除
                clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

                ' 取込完了メッセージを表示
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Else
                ' エラーメッセージ：読込対象のデータが1件もありません
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iErrorRowCount.ToString, strErrorMessage), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ' A failed read leaves the tables as DataSearch filled them and returns the form
                ' to mode 0.
                g_iDispMode = 0
                Call DispParts(g_iDispMode)

            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]CsvInput：終了")
        End Try
    End Sub
#End Region

#Region "パーツ制御処理"
    ''' <summary>
    ''' Sets control state for a display mode: 0 initial, 1 imported data, 2 after decision (view
    ''' only), 3 the case noted below. Any other value changes none of the mode-dependent controls
    ''' but still shows the CSV, display and close buttons.
    ''' </summary>
    Private Sub DispParts(Optional ByVal iDispMode As Integer = 0)
        Try
            Select Case iDispMode
                Case 0
                    ''モードが「初期状態」の場合
                    pnlKanendo.Enabled = False
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    txtBunsyoNo.Enabled = False
                    dtpNotifyDay.Enabled = False
                Case 1
                    ''モードが「データ表示状態」の場合
                    pnlKanendo.Enabled = True
                    btnDecide.Show()
                    btnFileOut.Hide()
                    txtBunsyoNo.Enabled = True
                    dtpNotifyDay.Enabled = True
                Case 2
                    ''モードが「確定後」状態(閲覧のみ)の場合
                    pnlKanendo.Enabled = False
                    btnDecide.Hide()
                    btnFileOut.Show()
                    txtBunsyoNo.Enabled = False
                    dtpNotifyDay.Enabled = False
                ' Mode 3 matches mode 2 except that the document number and notification date stay
                ' editable.
                Case 3
                    ''モードが異動対象者おいて、PRCSVの取込が1度も行われていない房状態の場合
                    pnlKanendo.Enabled = False
                    btnDecide.Hide()
                    btnFileOut.Show()
                    txtBunsyoNo.Enabled = True
                    dtpNotifyDay.Enabled = True
            End Select

            ' These three buttons are shown whatever the mode.
            btnCsvIn.Show()
            btnDisp.Show()
            btnClose.Show()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "画面表示制御処理"

    ''' <summary>
    ''' 画面初期データメイク取込処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()

        Dim dtStateManage As DataTable
        Dim dtShinsei As DataTable
        Dim dtJkstBase As DataTable
        Dim dtJkstDetail As DataTable
        Dim dtKojinkoufu As DataTable
        Dim dtKojinGokei As DataTable
        Dim dtJissekiInfo As DataTable
        Dim dtKanendoInfo As DataTable

        Dim dtKoufuInfo As DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]initMakeTable：開始")

            ' データセット作成
            g_dstData = New DataSet

            ' 状況管理テーブル作成
            dtStateManage = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Every table in g_dstData gets an extra decimal ROW_ID column; the returned schema
            ' must not already contain ROW_ID, since Columns.Add throws DuplicateNameException for
            ' an existing name.
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 申請情報テーブル作成
            dtShinsei = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtShinsei.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 次世代台帳基本情報作成
            dtJkstBase = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJkstBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' The ledger base table also gets a decimal STATUS column in addition to ROW_ID.
            dtJkstBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            ' 次世代台帳詳細情報作成
            dtJkstDetail = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJkstDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 個人別交付申請テーブル作成
            dtKojinkoufu = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            dtKojinkoufu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 個人別交付額合計作成
            dtKojinGokei = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            dtKojinGokei.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 就学奨励費実績作成
            dtJissekiInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JISSEIKIINFO")
            dtJissekiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' 年度内支給作成
            dtKanendoInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")
            dtKanendoInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' The later lookups by name, such as Tables("T_JISSEIKIINFO") in CsvInput, rely on the
            ' returned tables carrying these names.
            g_dstData.Tables.Add(dtStateManage)
            g_dstData.Tables.Add(dtShinsei)
            g_dstData.Tables.Add(dtJkstBase)
            g_dstData.Tables.Add(dtJkstDetail)
            g_dstData.Tables.Add(dtKojinkoufu)
            g_dstData.Tables.Add(dtKojinGokei)
            g_dstData.Tables.Add(dtJissekiInfo)
            g_dstData.Tables.Add(dtKanendoInfo)

            ' A DataTable can belong to only one DataSet, so the four decided tables are fetched
            ' again rather than reused from g_dstData; these copies get no ROW_ID column.
            g_dstDecide = New DataSet

            ' 交付申請テーブル作成
            dtKoufuInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")

            ' 個人別交付申請テーブル作成
            dtKojinkoufu = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")

            ' 個人別交付額合計作成
            dtKojinGokei = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")

            ' 年度内支給作成
            dtKanendoInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")

            g_dstDecide.Tables.Add(dtKoufuInfo)
            g_dstDecide.Tables.Add(dtKojinkoufu)
            g_dstDecide.Tables.Add(dtKojinGokei)
            g_dstDecide.Tables.Add(dtKanendoInfo)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]initMakeTable：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 画面データクリア
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearDispData()

        Try
            ' Both amounts are reset so that setDispData does not carry a decided total or result
            ' amount over from a previous load when the new data lacks them.
            g_lKoufuDecideAmount = 0
            g_lJissekiAmount = 0

            ' Clear removes rows but keeps tables and columns, so InitMakeTable need not run
            ' again; both DataSets must already exist.
            g_dstData.Clear()
            g_dstDecide.Clear()
            g_dstData.AcceptChanges()
            g_dstDecide.AcceptChanges()
            txtBunsyoNo.Text = String.Empty
            ' The notification date falls back to today until setDispData restores a saved date in
            ' mode 2 or 3.
            Dim dt As Date = Date.Today
            dtpNotifyDay.Value = dt

            Me.dgvCsvIn.Rows.Clear()

            ' 未登録項目クリア
            txtStudentNum.Text = String.Empty
            txtApplySum.Text = String.Empty
            txtApplyAmount.Text = String.Empty
            txtKanendoSum.Text = String.Empty
            txtDecideSum.Text = String.Empty
            txtShortSum.Text = String.Empty
            txtBikou.Text = String.Empty

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' 画面データ表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDispData(ByVal iDispMode As Integer)

        Dim lngDecideAmount As Long = 0
        Dim lngHasuu As Long = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]setDispData：開始")

            ' Rows(0) is read directly, so both tables must already have a row, as CsvInput
            ' ensures after an import.
            Dim drJissek As DataRow = g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
            Dim drKanendo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            Dim strStatus As String
            Dim lngKoufuDecideKanendoAmount As Long
            Dim lngKoufuDecideKoufuAmount As Long

            strStatus = clsCommon.ConvCodeMaster(C_CATEGORY_DECIDE_FLAG, drJissek.Item("STATUS").ToString())

            ' 実績額記載
            If clsCommon.CheckSetValue(drJissek("JISSEIKI_AMOUNT")) = True Then
                If Long.TryParse(drJissek("JISSEIKI_AMOUNT").ToString(), lngHasuu) = True Then
                    g_lJissekiAmount = lngHasuu
                End If
            End If

            ' 年度内支給額記載
            If iDispMode = 1 Then
                If clsCommon.CheckSetValue(drKanendo("APPLY_KINGAKU")) = True Then
                    If Long.TryParse(drKanendo("APPLY_KINGAKU"), lngHasuu) = True Then
                        lngDecideAmount = lngHasuu
                    End If
                End If
            Else
                If clsCommon.CheckSetValue(drKanendo("DECIDE_KINGAKU")) = True Then
                    If Long.TryParse(drKanendo("DECIDE_KINGAKU"), lngHasuu) = True Then
                        lngDecideAmount = lngHasuu
                    End If
                End If
            End If

            ' Worked example: a result of 500,000 plus an in-year amount of 20,000 gives 520,000;
            ' with decided amounts of 450,000 and 30,000 the decided total is 480,000 and the
            ' shortfall shown is 40,000.
            Dim lngJissekiKingaku As Long = g_lJissekiAmount + lngDecideAmount

            lngKoufuDecideKoufuAmount = 0
            lngKoufuDecideKanendoAmount = 0

            ' The decided total is recomputed only when both decided tables have a row; otherwise
            ' g_lKoufuDecideAmount keeps its current value, which is 0 after ClearDispData.
            If g_dstDecide.Tables("T_KOUFUINFO").Rows.Count > 0 AndAlso
                g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                lngKoufuDecideKoufuAmount = CLng(clsCommon.convNullToZero(g_dstDecide.Tables("T_KOUFUINFO").Rows(0).Item("DECIDE_KINGAKU")))
                lngKoufuDecideKanendoAmount = CLng(clsCommon.convNullToZero(g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("DECIDE_KINGAKU")))
                g_lKoufuDecideAmount = lngKoufuDecideKoufuAmount + lngKoufuDecideKanendoAmount
            End If

            ' CSV内容を表示
            dgvCsvIn.Rows.Add(String.Empty, strStatus, g_lJissekiAmount, lngDecideAmount, lngJissekiKingaku, g_lKoufuDecideAmount, lngJissekiKingaku - g_lKoufuDecideAmount)

            ' In modes 2 and 3 the document number and the notification date stored in SETVALUE9
            ' of the first application row are shown again; a blank SETVALUE9 leaves the picker at
            ' its current date.
            If iDispMode = 2 OrElse iDispMode = 3 Then
                '' 決定後の時表示させる
                If clsCommon.CheckSetValue(drJissek.Item("BUNSYO_NO")) = True Then
                    txtBunsyoNo.Text = drJissek.Item("BUNSYO_NO")
                Else
                    txtBunsyoNo.Text = String.Empty
                End If

                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
                    With g_dstData.Tables("T_SHINSEIINFO").Rows(0)
                        If clsCommon.CheckSetValue(.Item("SETVALUE9").ToString()) = True Then
                            dtpNotifyDay.Value = CDate(.Item("SETVALUE9").ToString())
                        End If
                    End With
                End If
            End If
            '年度内支給額記載
            txtKanendoSum.Text = lngDecideAmount.ToString("\\#,0;\\-#,0")
            '年度内支給内訳(備考)記載
            If clsCommon.CheckSetValue(drKanendo("BIKOU")) = True Then
                ' The remark box is filled only when the remark has a value, so an empty remark
                ' leaves the previous text, which ClearDispData empties.
                txtBikou.Text = drKanendo("BIKOU")
            End If
            '認定対象人数記載
            txtStudentNum.Text = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count.ToString + "人"
            '申請対象額記載
            txtApplyAmount.Text = g_lJissekiAmount.ToString("\\#,0;\\-#,0")
            '申請額計記載
            txtApplySum.Text = (g_lJissekiAmount + lngDecideAmount).ToString("\\#,0;\\-#,0")
            '交付決定額記載
            txtDecideSum.Text = g_lKoufuDecideAmount.ToString("\\#,0;\\-#,0")
            '不足額記載
            txtShortSum.Text = (lngJissekiKingaku - g_lKoufuDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]setDispData：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the document number, notification date, in-year decided amount and remark from the
    ''' controls back into the rows, and stamps the number and date onto every per-student and
    ''' application row. It reads Rows(0) of the result and in-year tables, so the same precondition
    ''' as setDispData applies.
    ''' </summary>
    Private Sub getDispData()

        Dim lngGetData As Long
        Dim strGetText As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]getDispData：開始")

            Dim drJissek As DataRow = g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
            Dim drKanendo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            Dim drKojinkoufu As DataRow
            Dim drShinsei As DataRow

            ''文書番号記載
            drJissek.Item("BUNSYO_NO") = txtBunsyoNo.Text
            ' Every per-student row receives the same decided document number.
            For Each drKojinkoufu In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                drKojinkoufu.Item("DECIDE_BUNSYO_NO") = drJissek.Item("BUNSYO_NO")
            Next

            ''通知日記載
            drJissek.Item("DECIDE_DAY") = Format(CDate(dtpNotifyDay.Text), "yyyy/MM/dd")

            ' The decided amount is cleared first so that a blank or unparseable text box leaves
            ' DBNull rather than an old number.
            drKanendo.Item("DECIDE_KINGAKU") = DBNull.Value
            ''年度内支給額記載
            If clsCommon.CheckSetValue(txtKanendoSum.Text) = True Then
                ' The box holds text produced by the format used in setDispData; the first
                ' character that format gives for zero (its leading symbol) and the commas are
                ' stripped, so "\1,234" becomes "1234" and "\-1,234" becomes "-1234".
                strGetText = Replace(Replace(txtKanendoSum.Text, Mid((0).ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)
                If Long.TryParse(strGetText, lngGetData) = True Then
                    drKanendo.Item("DECIDE_KINGAKU") = lngGetData
                End If
            End If
            '年度内支給内訳(備考)記載
            If clsCommon.CheckSetValue(txtBikou.Text) = True Then
                drKanendo.Item("BIKOU") = txtBikou.Text
            Else
                drKanendo.Item("BIKOU") = DBNull.Value
            End If

            ' Each application row gets the decision day, the notification date as text in
            ' SETVALUE9 and the document number in SETVALUE10; setDispData reads SETVALUE9 back
            ' from the first row.
            For Each drShinsei In g_dstData.Tables("T_SHINSEIINFO").Rows
                drShinsei.Item("DECIDE_DAY") = drJissek.Item("DECIDE_DAY")
                drShinsei.Item("SETVALUE9") = Format(CDate(dtpNotifyDay.Text), "yyyy/MM/dd")
                drShinsei.Item("SETVALUE10") = drJissek.Item("BUNSYO_NO")
            Next
            ' After AcceptChanges these edits become the rows' original values, so the DataSet no
            ' longer reports them as modified.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPR010001][実績確認]getDispData：終了")
        End Try
    End Sub

#End Region
End Class
