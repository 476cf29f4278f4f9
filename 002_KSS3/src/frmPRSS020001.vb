' Searches the school's local database for the processing year and shows a nine-row summary grid
' of monthly head counts and amounts: planned (予定) basic and 1.5/2.0/2.5-times additions, actual
' (実績) amounts, a recipient count and reductions. On load, InitMakeTable builds an empty DataSet
' whose tables copy the database schemas. The search handler clears that DataSet, DataSearch
' refills it through the CreateSQL_* builders, and setDataGridView totals it per CERTIFICATION_ID
' with the getData* helpers. The getData* helpers and CheckNinkaTeishi all read g_dstData
' directly, so they assume a search has just filled it. CellPainting removes borders so that label
' cells look merged, and the CSV button writes the grid to a timestamped file.
#Region "インポート"

Imports GrapeCity.ActiveReports
Imports System.Text
Imports System.IO

#End Region

Public Class frmPRSS020001

#Region "変数"

    '定数
    Private Const FRM_ID As String = "frmPRSS020001"
    ''' <summary>
    ''' Every trace log entry is prefixed as [FRM_ID][FRM_NAME]. FRM_ID is also the key passed to
    ''' clsMsgCommon.GetMessage for every MSG_xxx text on this form.
    ''' </summary>
    Private Const FRM_NAME As String = "支給対象者検索"

    'ステータス(カウント/合計金額)
    Private Const C_COUNT As String = "1"
    Private Const C_SUM As String = "2"

    '各状態(基本額・加算)
    Private Const C_BASE As String = "1"
    Private Const C_KASAN_15 As String = "2"
    Private Const C_KASAN_20 As String = "3"
    Private Const C_KASAN_25 As String = "4"

    '減免
    Private Const C_GENMEN As String = "5"

    ''' <summary>
    ''' Created once by InitMakeTable with eight named tables. Each search or clear empties its rows
    ''' but keeps the tables and columns, so the same instance is refilled every time. The
    ''' aggregation helpers select from it by CERTIFICATION_ID.
    ''' </summary>
    Private g_dstData As DataSet                        'データセット
    ''' <summary>
    ''' Rows returned by clsCommon.funcGetGendoMasterData for the current school type and course.
    ''' Only the first row is read, on load.
    ''' </summary>
    Private g_drGendoMaster As DataRow()                '限度額マスタ
    ''' <summary>
    ''' Full path of the school database file, built from three configured codes. For example,
    ''' prefecture code "01", school type "2" and school code "345" give "&lt;conf db
    ''' folder&gt;\012345.db". Every query in this form and every schema lookup opens this file.
    ''' </summary>
    Private g_strSchoolFile As Object = Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))   '学校ファイル
    ''' <summary>
    ''' Filled on load from the MONTH_GENDO column of the first master row.
    ''' </summary>
    Private g_strGendogaku As String = Nothing          '限度額

#End Region

#Region "フォームロード"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub frmPRSS020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The order matters. The screen is initialised first, then the master is read, and
        ' InitMakeTable runs last, so g_dstData exists only if every earlier step succeeded. The
        ' search and clear handlers assume it was created here.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]frmPRSS020001_Load：開始", FRM_ID, FRM_NAME), Nothing)
            '画面初期化処理
            subInit()
            'メッセージ処理管理にタイトルを設定する
            Call clsCommon.sysInitialize(Me)
            '列の固定
            dgvList.Columns(1).Frozen = True
            '限度額マスタ取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' If the master returns no rows, indexing row 0 throws. The Catch below reports the
            ' error, and InitMakeTable is then never reached.
            g_strGendogaku = g_drGendoMaster(0).Item("MONTH_GENDO").ToString()
            'データセットにデータテーブルを生成
            InitMakeTable()

        Catch ex As Exception
            'メッセージ処理
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]frmPRSS020001_Load：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

    End Sub

#End Region

#Region "ボタンイベント"

    ''' <summary>
    ''' 閉じるボタンイベント
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：開始", FRM_ID, FRM_NAME), Nothing)
            ' Button2 (Cancel) is the default button, so pressing Enter on the prompt does not
            ' close the form. Only an explicit OK closes it.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Me.Close()
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 検索ボタンイベント
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnSearch_Click：開始", FRM_ID, FRM_NAME), Nothing)
            ' Paired with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) in Finally, which runs even on Cancel or an
            ' exception.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' On Cancel, nothing is cleared. The grid and the DataSet keep the previous search
            ' result.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '検索処理
                dgvList.Rows.Clear()
                ' The grid is emptied before the data is reloaded, so an exception during the
                ' search leaves an empty grid rather than stale totals.
                g_dstData.Clear()
                ' Clear drops the rows from all eight tables but keeps their columns.
                ' AcceptChanges commits that empty state before DataSearch fills the tables again.
                g_dstData.AcceptChanges()

                ' g_dstData is passed ByRef, but DataSearch only fills its existing tables and
                ' does not replace the object.
                Call DataSearch(g_dstData)

                ' The grid is built only when at least one T_JKSDAITYO_BASE row matched the year.
                ' The other tables are not consulted for this decision.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                    '一覧表示処理
                    setDataGridView()
                Else
                    ' With no base rows, the grid stays empty and only the information message
                    ' MSG_003 is shown.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnSearch_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' クリアボタンイベント
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClear_Click：開始", FRM_ID, FRM_NAME), Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' The DataSet and the grid are cleared together, so a later CSV export finds zero
                ' rows and shows MSG_007.
                g_dstData.Clear()
                g_dstData.AcceptChanges()
                dgvList.Rows.Clear()
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClear_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' csv出力ボタンイベント
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnCsvOut_Click(sender As System.Object, e As System.EventArgs) Handles btnCsvOut.Click

        Dim strDateTime As String = Nothing
        Dim strFileName As String = Nothing
        Dim strFilePath As String = Nothing

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnCsvOut_Click：開始", FRM_ID, FRM_NAME), Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            ' After a successful search the grid always holds nine rows, so this check
            ' distinguishes "searched with results" from "never searched, cleared, or no hits".
            If dgvList.Rows.Count > 0 Then '一覧にデータがある
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    'CSVファイル名作成
                    Call clsCsvCommon.funcMakeCSVFileName(strDateTime)

                    'ファイル名設定
                    strFileName = strDateTime & "_search-ShikyuTaisyo.csv"

                    'ファイルパス設定
                    strFilePath = Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")
                    ' The result is <configured CSV
                    ' folder>\00_学校情報\<strDateTime>_search-ShikyuTaisyo.csv. A new name is formed
                    ' on each export from the value returned above.
                    strFilePath = Path.Combine(strFilePath, strFileName)

                    ' The grid itself is exported, not g_dstData. The CSV therefore holds exactly
                    ' the nine summary rows and the labels shown on screen.
                    Call clsCsvCommon.OutputCsvFromDataGridView(strFilePath, dgvList, True, False)

                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If
        Catch exSql As Exception
            ' Any exception in the export path, including a failed write, first shows the MSG_006
            ' notice and then passes the exception to the common exception handler.
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            Call clsCommon.subException(Me, exSql)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnCsvOut_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

#End Region

#Region "イベント"

    ''' <summary>
    ''' 罫線非表示処理
    ''' </summary>
    ''' <param name="sender">イベントを発生させたオブジェクト</param>
    ''' <param name="e">イベントデータを格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub dgvList_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvList.CellPainting
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]dgvList_CellPainting：開始", FRM_ID, FRM_NAME), Nothing)
            ' Grid rows are pairs (0–1, 2–3, 4–5, 6–7) followed by the 減免額 row 8. For even rows 0,
            ' 2, 4 and 6, the bottom border is hidden in column 0 (the category label) and in
            ' column 27 (the recipient count). Each label then appears to span its 予定 and 実績 rows.
            ' The header row (-1) is excluded.
            If e.RowIndex > -1 And e.RowIndex < 7 And e.RowIndex Mod 2 < 1 And (e.ColumnIndex < 1 Or (e.ColumnIndex > 26 And e.ColumnIndex < 28)) Then
                e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
            End If
            ' Column 27 holds a value only in row 0, so rows 1 to 7 also lose their bottom border.
            ' Together with the rule above, rows 0 to 7 of that column render as one block.
            If e.ColumnIndex > 26 And e.ColumnIndex < 28 And e.RowIndex > 0 And e.RowIndex < 8 Then
                e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None
            End If
            ' The 減免額 row has no 予定/実績 split, so hiding the right border of column 0 makes its
            ' label appear to span the blank column 1.
            If e.RowIndex = 8 And e.ColumnIndex < 1 Then
                e.AdvancedBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.None
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]dgvList_CellPainting：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub
#End Region

#Region "メソッド"

    ''' <summary>
    ''' 起動設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：開始", FRM_ID, FRM_NAME), Nothing)
            ' The form always opens maximised. setDataGridView relies on this because it turns the
            ' scroll bars off while rows are being added.
            Me.WindowState = FormWindowState.Maximized

            Call clsCommon.dgvInitialize(dgvList, 1)

            ' Both labels are set from the configured values once at start-up and are not
            ' refreshed by a search.
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName
        Catch ex As Exception
            ' Errors go back to the Load handler, whose Catch reports them through
            ' clsCommon.subException.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データセットにデータテーブルを生成する処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]InitMakeTable：開始", FRM_ID, FRM_NAME), Nothing)

            ' A fresh DataSet is created on each call. The tables below are added under their
            ' database names, which is how every other method in this form finds them.
            g_dstData = New DataSet

            ' Each table takes its columns from the real table in the school database file, so
            ' Fill can map the selected columns by name.
            Dim tblBase As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' ROW_ID and STATUS exist only in memory. They receive the "ROWID AS ROW_ID" and "'0'
            ' AS STATUS" aliases that the base query selects.
            tblBase.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            tblBase.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

            Dim tblKojin As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            tblKojin.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblDetail As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            ' The detail, state, stop and addition queries also select "T_JKSDAITYO_BASE.ROWID AS
            ' ROW_ID", so each of these tables needs this added column too.
            tblDetail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblState As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            tblState.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblTeishi As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            tblTeishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblKasan As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            tblKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblJisseki As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JISSEIKIINFO")
            tblJisseki.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim tblKoufu As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            tblKoufu.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' The tables are added under their schema names. DataSearch and the getData* helpers
            ' look them up with exactly these strings, for example "T_JKSDAITYO_DETAIL".
            g_dstData.Tables.Add(tblBase)
            g_dstData.Tables.Add(tblKojin)
            g_dstData.Tables.Add(tblDetail)
            g_dstData.Tables.Add(tblState)
            g_dstData.Tables.Add(tblTeishi)
            g_dstData.Tables.Add(tblKasan)
            g_dstData.Tables.Add(tblJisseki)
            g_dstData.Tables.Add(tblKoufu)

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]InitMakeTable：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 検索処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet)

        ' The Using block disposes the connection object even when a Fill throws. The Finally
        ' below also closes it explicitly first.
        Using DB As New clsDBCommon
            Try

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]DataSearch：開始", FRM_ID, FRM_NAME), Nothing)

                ' Every query in this search runs against the single school database file from
                ' g_strSchoolFile.
                DB.Open(g_strSchoolFile)

                ' The fill order matters only for the last step. T_JISSEIKIINFO must be loaded
                ' before the check below decides which query fills T_KOJINKOUFUINFO.
                DB.Fill(CreateSQL_SelectJksDaityo_Base(), p_dstData.Tables("T_JKSDAITYO_BASE"))
                DB.Fill(CreateSQL_SelectJksDaityo_Detail(), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                DB.Fill(CreateSQL_SelectJksDaityo_State(), p_dstData.Tables("T_JKSDAITYO_STATE"))
                DB.Fill(CreateSQL_SelectJksDaityo_Teishi(), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                DB.Fill(CreateSQL_SelectJksDaityo_Kasan(), p_dstData.Tables("T_JKSDAITYO_KASAN"))
                DB.Fill(CreateSQL_SelectJissekiInfo(), p_dstData.Tables("T_JISSEIKIINFO"))
                ' The check reads g_dstData, which is the same DataSet that btnSearch_Click passes
                ' in as p_dstData. When the school has undeleted actual-result records for the
                ' year, the actual-result query is used. Otherwise the query for the latest
                ' non-deleted application in T_KOUFUINFO is used.
                If g_dstData.Tables("T_JISSEIKIINFO").Rows.Count > 0 Then
                    DB.Fill(CreateSQL_SelectKojinKoufuInfo_Jisseki(), p_dstData.Tables("T_KOJINKOUFUINFO"))
                Else
                    DB.Fill(CreateSQL_SelectKojinKoufuInfo_Koufu(), p_dstData.Tables("T_KOJINKOUFUINFO"))
                End If
            Catch ex As Exception
                ' The exception goes to btnSearch_Click, which shows it. The tables filled before
                ' the failure keep their rows until the next search or clear.
                Throw ex
            Finally
                DB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]DataSearch：終了", FRM_ID, FRM_NAME), Nothing)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' 一覧表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' Each array below has indexes 0 to 11, one per month column suffix 1 to 12 (index =
        ' suffix - 1). The helpers add into them per certification ID.
        Dim rows As DataRow()
        Dim strCertificationId As String = ""   '証明書対象者ID

        Dim intYoteiCountBase(11) As Integer
        Dim intYoteiSumBase(11) As Integer
        Dim intYoteiCountKasan15(11) As Integer
        Dim intYoteiSumKasan15(11) As Integer
        Dim intYoteiCountKasan20(11) As Integer
        Dim intYoteiSumKasan20(11) As Integer
        Dim intJissekiCountBase(11) As Integer
        Dim intJissekiSumBase(11) As Integer
        Dim intJissekiCountKasan15(11) As Integer
        Dim intJissekiSumKasan15(11) As Integer
        Dim intJissekiCountKasan20(11) As Integer
        Dim intJissekiSumKasan20(11) As Integer
        Dim intYoteiCountKasan25(11) As Integer
        Dim intYoteiSumKasan25(11) As Integer
        Dim intJissekiCountKasan25(11) As Integer
        Dim intJissekiSumKasan25(11) As Integer
        Dim intYoteiCountGenmengaku(11) As Integer
        Dim intYoteiSumGenmengaku(11) As Integer

        ' Year totals. The loop near the end fills the 予定 totals and the 実績 counts from the
        ' monthly arrays. The 実績 amount totals are instead summed per person from DECIDE_*_SUM
        ' columns.
        Dim intYoteiCountBaseSum As Integer = 0
        Dim intYoteiSumBaseSum As Integer = 0
        Dim intYoteiCountKasan15Sum As Integer = 0
        Dim intYoteiSumKasan15Sum As Integer = 0
        Dim intYoteiCountKasan20Sum As Integer = 0
        Dim intYoteiSumKasan20Sum As Integer = 0
        Dim intJissekiCountBaseSum As Integer = 0
        Dim intJissekiSumBaseSum As Integer = 0
        Dim intJissekiCountKasan15Sum As Integer = 0
        Dim intJissekiSumKasan15Sum As Integer = 0
        Dim intJissekiCountKasan20Sum As Integer = 0
        Dim intJissekiSumKasan20Sum As Integer = 0
        Dim intYoteiCountKasan25Sum As Integer = 0
        Dim intYoteiSumKasan25Sum As Integer = 0
        Dim intJissekiCountKasan25Sum As Integer = 0
        Dim intJissekiSumKasan25Sum As Integer = 0
        Dim intYoteiCountGenmengakuSum As Integer = 0
        Dim intYoteiSumGenmengakuSum As Integer = 0

        ' This counts the certification IDs that have at least one month in a recipient state. It
        ' is shown once, in column 27 of the first row.
        Dim intJukyusyaSum As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setDataGridView：開始", FRM_ID, FRM_NAME), Nothing)

            '初期化
            dgvList.Rows.Clear()

            'スクロールバーを消す
            dgvList.ScrollBars = ScrollBars.None

            '予定額データ処理
            For i As Integer = 0 To g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows.Count - 1
                ' The DETAIL query filters on the processing year and inner-joins STATE, so every
                ' ID read here also has a STATE row that CheckNinkaTeishi can use.
                strCertificationId = g_dstData.Tables("T_JKSDAITYO_DETAIL").Rows(i).Item("CERTIFICATION_ID").ToString
                '基本額・加算情報の取得
                getDataYoteiAndGenmen(strCertificationId, intYoteiCountBase, intYoteiSumBase, intYoteiCountKasan15, intYoteiSumKasan15, intYoteiCountKasan20, intYoteiSumKasan20, intYoteiCountKasan25, intYoteiSumKasan25, intYoteiCountGenmengaku, intYoteiSumGenmengaku)
            Next

            '実績額データ処理
            For i As Integer = 0 To g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count - 1
                ' Each T_KOJINKOUFUINFO row contributes once. If two rows share an ID, both passes
                ' read the first matching row, so that row's values are added twice.
                strCertificationId = g_dstData.Tables("T_KOJINKOUFUINFO").Rows(i).Item("CERTIFICATION_ID").ToString
                '基本額・加算情報の取得
                getDataJisseki(strCertificationId, intJissekiCountBase, intJissekiSumBase, intJissekiCountKasan15, intJissekiSumKasan15, intJissekiCountKasan20, intJissekiSumKasan20, intJissekiCountKasan25, intJissekiSumKasan25)

                ' This re-selects the same person's row to read the year totals. rows(0) is the
                ' first row with this ID, in table order.
                rows = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" & strCertificationId & "' ")
                ' The 実績 amount totals come from the stored DECIDE_*_SUM columns, not from the
                ' monthly arrays. The total column can therefore differ from the sum of the twelve
                ' monthly 実績 amounts shown.
                intJissekiSumBaseSum += clsCommon.convNullToZero(rows(0)("DECIDE_BASE_SUM"))
                intJissekiSumKasan15Sum += clsCommon.convNullToZero(rows(0)("DECIDE_ADDA_SUM"))
                intJissekiSumKasan20Sum += clsCommon.convNullToZero(rows(0)("DECIDE_ADDB_SUM"))
                intJissekiSumKasan25Sum += clsCommon.convNullToZero(rows(0)("DECIDE_ADDC_SUM"))
            Next

            '状態データ処理
            For i As Integer = 0 To g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Count - 1

                ' There is one call per STATE row. An ID is counted once per row, and each call
                ' examines only the first STATE row with that ID.
                strCertificationId = g_dstData.Tables("T_JKSDAITYO_STATE").Rows(i).Item("CERTIFICATION_ID").ToString

                getDataJukyukensya(strCertificationId, intJukyusyaSum)

            Next

            '合計部分の作成
            For i As Integer = 1 To 12

                ' Only the arrays listed here are added up. The monthly 実績 amount arrays are left
                ' out, because their totals were already taken from DECIDE_*_SUM above.
                intYoteiCountBaseSum += intYoteiCountBase(i - 1)
                intYoteiSumBaseSum += intYoteiSumBase(i - 1)
                intYoteiCountKasan15Sum += intYoteiCountKasan15(i - 1)
                intYoteiSumKasan15Sum += intYoteiSumKasan15(i - 1)
                intYoteiCountKasan20Sum += intYoteiCountKasan20(i - 1)
                intYoteiSumKasan20Sum += intYoteiSumKasan20(i - 1)
                intYoteiCountKasan25Sum += intYoteiCountKasan25(i - 1)
                intYoteiSumKasan25Sum += intYoteiSumKasan25(i - 1)
                intJissekiCountBaseSum += intJissekiCountBase(i - 1)
                intJissekiCountKasan15Sum += intJissekiCountKasan15(i - 1)
                intJissekiCountKasan20Sum += intJissekiCountKasan20(i - 1)
                intJissekiCountKasan25Sum += intJissekiCountKasan25(i - 1)
                intYoteiCountGenmengakuSum += intYoteiCountGenmengaku(i - 1)
                intYoteiSumGenmengakuSum += intYoteiSumGenmengaku(i - 1)
            Next

            ' Column layout: 0 is the category label, 1 is 予定/実績, 2 to 25 are count/amount pairs
            ' for months 1 to 12, 26 is the count total, 27 is the recipient count (first row
            ' only) and 28 is the amount total. CellPainting relies on this column order and on
            ' the nine-row order.
            dgvList.Rows.Add("基準額", "予定", intYoteiCountBase(0), intYoteiSumBase(0), intYoteiCountBase(1), intYoteiSumBase(1), intYoteiCountBase(2), intYoteiSumBase(2), intYoteiCountBase(3), intYoteiSumBase(3), intYoteiCountBase(4), intYoteiSumBase(4), intYoteiCountBase(5), intYoteiSumBase(5), intYoteiCountBase(6), intYoteiSumBase(6), intYoteiCountBase(7), intYoteiSumBase(7), intYoteiCountBase(8), intYoteiSumBase(8), intYoteiCountBase(9), intYoteiSumBase(9), intYoteiCountBase(10), intYoteiSumBase(10), intYoteiCountBase(11), intYoteiSumBase(11), intYoteiCountBaseSum, intJukyusyaSum, intYoteiSumBaseSum)
            ' Each 実績 row leaves column 0 blank so that the label painted above seems to span both
            ' rows.
            dgvList.Rows.Add("", "実績", intJissekiCountBase(0), intJissekiSumBase(0), intJissekiCountBase(1), intJissekiSumBase(1), intJissekiCountBase(2), intJissekiSumBase(2), intJissekiCountBase(3), intJissekiSumBase(3), intJissekiCountBase(4), intJissekiSumBase(4), intJissekiCountBase(5), intJissekiSumBase(5), intJissekiCountBase(6), intJissekiSumBase(6), intJissekiCountBase(7), intJissekiSumBase(7), intJissekiCountBase(8), intJissekiSumBase(8), intJissekiCountBase(9), intJissekiSumBase(9), intJissekiCountBase(10), intJissekiSumBase(10), intJissekiCountBase(11), intJissekiSumBase(11), intJissekiCountBaseSum, "", intJissekiSumBaseSum)
            dgvList.Rows.Add("1.5倍加算", "予定", intYoteiCountKasan15(0), intYoteiSumKasan15(0), intYoteiCountKasan15(1), intYoteiSumKasan15(1), intYoteiCountKasan15(2), intYoteiSumKasan15(2), intYoteiCountKasan15(3), intYoteiSumKasan15(3), intYoteiCountKasan15(4), intYoteiSumKasan15(4), intYoteiCountKasan15(5), intYoteiSumKasan15(5), intYoteiCountKasan15(6), intYoteiSumKasan15(6), intYoteiCountKasan15(7), intYoteiSumKasan15(7), intYoteiCountKasan15(8), intYoteiSumKasan15(8), intYoteiCountKasan15(9), intYoteiSumKasan15(9), intYoteiCountKasan15(10), intYoteiSumKasan15(10), intYoteiCountKasan15(11), intYoteiSumKasan15(11), intYoteiCountKasan15Sum, "", intYoteiSumKasan15Sum)
            dgvList.Rows.Add("", "実績", intJissekiCountKasan15(0), intJissekiSumKasan15(0), intJissekiCountKasan15(1), intJissekiSumKasan15(1), intJissekiCountKasan15(2), intJissekiSumKasan15(2), intJissekiCountKasan15(3), intJissekiSumKasan15(3), intJissekiCountKasan15(4), intJissekiSumKasan15(4), intJissekiCountKasan15(5), intJissekiSumKasan15(5), intJissekiCountKasan15(6), intJissekiSumKasan15(6), intJissekiCountKasan15(7), intJissekiSumKasan15(7), intJissekiCountKasan15(8), intJissekiSumKasan15(8), intJissekiCountKasan15(9), intJissekiSumKasan15(9), intJissekiCountKasan15(10), intJissekiSumKasan15(10), intJissekiCountKasan15(11), intJissekiSumKasan15(11), intJissekiCountKasan15Sum, "", intJissekiSumKasan15Sum)
            dgvList.Rows.Add("2.0倍加算", "予定", intYoteiCountKasan20(0), intYoteiSumKasan20(0), intYoteiCountKasan20(1), intYoteiSumKasan20(1), intYoteiCountKasan20(2), intYoteiSumKasan20(2), intYoteiCountKasan20(3), intYoteiSumKasan20(3), intYoteiCountKasan20(4), intYoteiSumKasan20(4), intYoteiCountKasan20(5), intYoteiSumKasan20(5), intYoteiCountKasan20(6), intYoteiSumKasan20(6), intYoteiCountKasan20(7), intYoteiSumKasan20(7), intYoteiCountKasan20(8), intYoteiSumKasan20(8), intYoteiCountKasan20(9), intYoteiSumKasan20(9), intYoteiCountKasan20(10), intYoteiSumKasan20(10), intYoteiCountKasan20(11), intYoteiSumKasan20(11), intYoteiCountKasan20Sum, "", intYoteiSumKasan20Sum)
            dgvList.Rows.Add("", "実績", intJissekiCountKasan20(0), intJissekiSumKasan20(0), intJissekiCountKasan20(1), intJissekiSumKasan20(1), intJissekiCountKasan20(2), intJissekiSumKasan20(2), intJissekiCountKasan20(3), intJissekiSumKasan20(3), intJissekiCountKasan20(4), intJissekiSumKasan20(4), intJissekiCountKasan20(5), intJissekiSumKasan20(5), intJissekiCountKasan20(6), intJissekiSumKasan20(6), intJissekiCountKasan20(7), intJissekiSumKasan20(7), intJissekiCountKasan20(8), intJissekiSumKasan20(8), intJissekiCountKasan20(9), intJissekiSumKasan20(9), intJissekiCountKasan20(10), intJissekiSumKasan20(10), intJissekiCountKasan20(11), intJissekiSumKasan20(11), intJissekiCountKasan20Sum, "", intJissekiSumKasan20Sum)
            dgvList.Rows.Add("2.5倍加算", "予定", intYoteiCountKasan25(0), intYoteiSumKasan25(0), intYoteiCountKasan25(1), intYoteiSumKasan25(1), intYoteiCountKasan25(2), intYoteiSumKasan25(2), intYoteiCountKasan25(3), intYoteiSumKasan25(3), intYoteiCountKasan25(4), intYoteiSumKasan25(4), intYoteiCountKasan25(5), intYoteiSumKasan25(5), intYoteiCountKasan25(6), intYoteiSumKasan25(6), intYoteiCountKasan25(7), intYoteiSumKasan25(7), intYoteiCountKasan25(8), intYoteiSumKasan25(8), intYoteiCountKasan25(9), intYoteiSumKasan25(9), intYoteiCountKasan25(10), intYoteiSumKasan25(10), intYoteiCountKasan25(11), intYoteiSumKasan25(11), intYoteiCountKasan25Sum, "", intYoteiSumKasan25Sum)
            dgvList.Rows.Add("", "実績", intJissekiCountKasan25(0), intJissekiSumKasan25(0), intJissekiCountKasan25(1), intJissekiSumKasan25(1), intJissekiCountKasan25(2), intJissekiSumKasan25(2), intJissekiCountKasan25(3), intJissekiSumKasan25(3), intJissekiCountKasan25(4), intJissekiSumKasan25(4), intJissekiCountKasan25(5), intJissekiSumKasan25(5), intJissekiCountKasan25(6), intJissekiSumKasan25(6), intJissekiCountKasan25(7), intJissekiSumKasan25(7), intJissekiCountKasan25(8), intJissekiSumKasan25(8), intJissekiCountKasan25(9), intJissekiSumKasan25(9), intJissekiCountKasan25(10), intJissekiSumKasan25(10), intJissekiCountKasan25(11), intJissekiSumKasan25(11), intJissekiCountKasan25Sum, "", intJissekiSumKasan25Sum)
            ' The reduction row has only planned data. Column 1 is left blank, and CellPainting
            ' hides the border between column 0 and column 1.
            dgvList.Rows.Add("減免額", "", intYoteiCountGenmengaku(0), intYoteiSumGenmengaku(0), intYoteiCountGenmengaku(1), intYoteiSumGenmengaku(1), intYoteiCountGenmengaku(2), intYoteiSumGenmengaku(2), intYoteiCountGenmengaku(3), intYoteiSumGenmengaku(3), intYoteiCountGenmengaku(4), intYoteiSumGenmengaku(4), intYoteiCountGenmengaku(5), intYoteiSumGenmengaku(5), intYoteiCountGenmengaku(6), intYoteiSumGenmengaku(6), intYoteiCountGenmengaku(7), intYoteiSumGenmengaku(7), intYoteiCountGenmengaku(8), intYoteiSumGenmengaku(8), intYoteiCountGenmengaku(9), intYoteiSumGenmengaku(9), intYoteiCountGenmengaku(10), intYoteiSumGenmengaku(10), intYoteiCountGenmengaku(11), intYoteiSumGenmengaku(11), intYoteiCountGenmengakuSum, "", intYoteiSumGenmengakuSum)

            'スクロールバーを表示
            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            ' Errors from the helpers are reported here, and the grid keeps whatever rows were
            ' added before the failure.
            Call clsCommon.subException(Me, ex)

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setDataGridView：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 基本額・加算情報の取得する処理
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書対象者ID</param>
    ''' <remarks></remarks>
    Private Sub getDataYoteiAndGenmen(ByVal p_strCertificationId As String, _
                                          ByRef p_intCountBaseYotei() As Integer, _
                                          ByRef p_intSumBaseYotei() As Integer, _
                                          ByRef p_intCountKasan15Yotei() As Integer, _
                                          ByRef p_intSumKasan15Yotei() As Integer, _
                                          ByRef p_intCountKasan20Yotei() As Integer, _
                                          ByRef p_intSumKasan20Yotei() As Integer, _
                                          ByRef p_intCountKasan25Yotei() As Integer, _
                                          ByRef p_intSumKasan25Yotei() As Integer, _
                                          ByRef p_intCountGenmengaku() As Integer, _
                                          ByRef p_intSumGenmengaku() As Integer)

        'データ（詳細）
        Dim rowTarget As DataRow()

        '加算データ
        Dim rowKasan As DataRow()

        Dim i As Integer

        Dim strKasan As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataYoteiAndGenmen：開始", FRM_ID, FRM_NAME), Nothing)

            ' The first DETAIL and KASAN rows for this ID are used. rowKasan(0) is read only when
            ' an ADD_AMOUNT month has a value, so a KASAN row is needed only for such IDs.
            rowTarget = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            rowKasan = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' The loop runs over months 1 to 12, building column names such as "PAY_AMOUNT_3" and
            ' adding into array index 2.
            For i = 1 To 12


                '停止フラグがcheck
                If CheckNinkaTeishi(p_strCertificationId, i) = False Then
                    ' A month that fails the state/stop check is skipped for the basic amount, the
                    ' additions and the reduction alike. For example, JUKYU_STATE_4 = "2" with
                    ' TEISHI_FLG_4 = 1 adds nothing for month 4.
                    Continue For
                End If

                '基本額の有無をcheck
                If clsCommon.CheckSetValue(rowTarget(0).Item("PAY_AMOUNT_" & i)) Then
                    ' The count and the amount rise together. A set PAY_AMOUNT_5 of 9900 adds 1 to
                    ' index 4 of the count array and 9900 to index 4 of the sum array.
                    p_intCountBaseYotei(i - 1) += 1
                    p_intSumBaseYotei(i - 1) += rowTarget(0).Item("PAY_AMOUNT_" & i)
                End If

                '加算の有無をcheck
                If clsCommon.CheckSetValue(rowTarget(0).Item("ADD_AMOUNT_" & i)) Then

                    ' The addition class decides which bucket receives the amount: "3" goes to
                    ' 1.5x, "4" to 2.0x and "5" to 2.5x. For example, ADD_AMOUNT_5 = 5000 with
                    ' KASAN_KBN_5 = "4" adds 1 and 5000 to index 4 of the 2.0x arrays.
                    strKasan = rowKasan(0).Item("KASAN_KBN_" & i).ToString()

                    ' Any other class value, including an empty one, falls through every branch,
                    ' so that month's addition is counted nowhere.
                    If strKasan = "3" Then
                        p_intCountKasan15Yotei(i - 1) += 1
                        p_intSumKasan15Yotei(i - 1) += rowTarget(0).Item("ADD_AMOUNT_" & i)
                    ElseIf strKasan = "4" Then
                        p_intCountKasan20Yotei(i - 1) += 1
                        p_intSumKasan20Yotei(i - 1) += rowTarget(0).Item("ADD_AMOUNT_" & i)
                    ElseIf strKasan = "5" Then
                        p_intCountKasan25Yotei(i - 1) += 1
                        p_intSumKasan25Yotei(i - 1) += rowTarget(0).Item("ADD_AMOUNT_" & i)
                    End If

                End If
                '減免額の有無をcheck
                If clsCommon.CheckSetValue(rowTarget(0).Item("REDUCE_AMOUNT_" & i)) AndAlso rowTarget(0).Item("REDUCE_AMOUNT_" & i) >= 1 Then
                    p_intCountGenmengaku(i - 1) += 1
                    p_intSumGenmengaku(i - 1) += rowTarget(0).Item("REDUCE_AMOUNT_" & i)
                End If

            Next i

        Catch ex As Exception
            ' This rethrows to setDataGridView, whose Catch shows the error and leaves the grid
            ' partly filled.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataYoteiAndGenmen：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 基本額・加算情報の取得する処理(請求・実績)
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書対象者ID</param>
    ''' <remarks></remarks>
    Private Sub getDataJisseki(ByVal p_strCertificationId As String, _
                                          ByRef p_intCountBaseJisseki() As Integer, _
                                          ByRef p_intSumBaseJisseki() As Integer, _
                                          ByRef p_intCountKasan15Jisseki() As Integer, _
                                          ByRef p_intSumKasan15Jisseki() As Integer, _
                                          ByRef p_intCountKasan20Jisseki() As Integer, _
                                          ByRef p_intSumKasan20Jisseki() As Integer, _
                                          ByRef p_intCountKasan25Jisseki() As Integer, _
                                          ByRef p_intSumKasan25Jisseki() As Integer)

        '公費データ（実績）
        Dim rowJisseki As DataRow()

        Dim i As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataJisseki：開始", FRM_ID, FRM_NAME), Nothing)

            ' getDataJisseki reads from the same table that the caller's loop walks, so a match is
            ' normally found. The Length check below still guards the case where none is.
            rowJisseki = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' With no row for this ID, the arrays are left unchanged.
            If rowJisseki.Length > 0 Then


                ' Each of the four column families is checked independently: BASE_n, ADDA_n
                ' (1.5x), ADDB_n (2.0x) and ADDC_n (2.5x). Unlike the 予定 side, there is no state
                ' or stop check here.
                For i = 1 To 12

                    '基本額の有無をcheck
                    If clsCommon.CheckSetValue(rowJisseki(0).Item("BASE_" & i)) Then
                        ' The count rises whenever clsCommon.CheckSetValue accepts the value. The
                        ' amount is passed through clsCommon.convNullToZero before it is added.
                        p_intCountBaseJisseki(i - 1) += 1
                        p_intSumBaseJisseki(i - 1) += clsCommon.convNullToZero(rowJisseki(0).Item("BASE_" & i))
                    End If
                    If clsCommon.CheckSetValue(rowJisseki(0).Item("ADDA_" & i)) Then
                        p_intCountKasan15Jisseki(i - 1) += 1
                        p_intSumKasan15Jisseki(i - 1) += clsCommon.convNullToZero(rowJisseki(0).Item("ADDA_" & i))
                    End If
                    If clsCommon.CheckSetValue(rowJisseki(0).Item("ADDB_" & i)) Then
                        p_intCountKasan20Jisseki(i - 1) += 1
                        p_intSumKasan20Jisseki(i - 1) += clsCommon.convNullToZero(rowJisseki(0).Item("ADDB_" & i))
                    End If
                    If clsCommon.CheckSetValue(rowJisseki(0).Item("ADDC_" & i)) Then
                        p_intCountKasan25Jisseki(i - 1) += 1
                        p_intSumKasan25Jisseki(i - 1) += clsCommon.convNullToZero(rowJisseki(0).Item("ADDC_" & i))
                    End If
                Next i
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataJisseki：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 状態データの取得処理
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書対象者ID</param>
    ''' <remarks></remarks>
    Private Sub getDataJukyukensya(ByVal p_strCertificationId As String, ByRef p_intCountJukyusya As Integer)

        Dim strJukyuState As String = ""

        '受給対象者判定フラグ
        Dim blnJukyusyaFG As Boolean = False

        '状態データ（詳細）
        Dim rowState As DataRow()

        Dim i As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataJukyukensya：開始", FRM_ID, FRM_NAME), Nothing)

            ' Only the first STATE row with this ID is examined.
            rowState = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' An ID without a STATE row is never counted.
            If rowState.Length > 0 Then

                For i = 1 To 12

                    ' JUKYU_STATE_1 to JUKYU_STATE_12 are read in month order as text and compared
                    ' with literal codes.
                    strJukyuState = rowState(0).Item("JUKYU_STATE_" & i).ToString
                    Select Case strJukyuState
                        ' Any of the codes "2", "11", "21" or "22" in any month makes the ID a
                        ' recipient.
                        Case "2", "11", "21", "22"
                            '受給対象者判定
                            blnJukyusyaFG = True
                            ' The search stops at the first match. States "0", "0", "11" for
                            ' months 1 to 3 set the flag at month 3, and the ID still adds only 1
                            ' however many later months also match.
                            Exit For
                    End Select

                    ' The state text is reset before the next month is read.
                    strJukyuState = ""

                Next i

                ' The caller's counter is incremented at most once per call.
                If blnJukyusyaFG = True Then
                    p_intCountJukyusya += 1
                End If

            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]getDataJukyukensya：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 認可停止・時効停止判定
    ''' </summary>
    ''' <param name="p_strCertificationId">証明書対象者ID</param>
    ''' <param name="p_MhNo">審査・抽出対象月次</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckNinkaTeishi(ByVal p_strCertificationId As String, _
                                           ByVal p_MhNo As Integer) As Boolean

        Dim blnReturn As Boolean = False
        Dim rows As DataRow()

        Dim rowsTeishi As DataRow()
        Dim strJukyuState As String = ""
        Dim intTeishiFlg As Integer = 0


        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CheckNinkaTeishi：開始", FRM_ID, FRM_NAME), Nothing)


            ' rows(0) assumes the ID has a STATE row. The DETAIL query's inner join with STATE for
            ' the same year gives every ID that reaches this method such a row.
            rows = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' The month number selects the column, so a p_MhNo of 7 reads JUKYU_STATE_7.
            strJukyuState = rows(0).Item("JUKYU_STATE_" & p_MhNo.ToString).ToString

            '停止 T_JKSDAITYO_TEISHI
            rowsTeishi = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' When the ID has no stop row for the year, intTeishiFlg stays 0 and only the state
            ' decides the result.
            If rowsTeishi.Length > 0 Then

                ' The stop flag is read through clsCommon.convNullToZero before it is compared
                ' with 1.
                intTeishiFlg = clsCommon.convNullToZero(rowsTeishi(0).Item("TEISHI_FLG_" & p_MhNo.ToString))

            End If

            ' This returns True only when the state is exactly "2" and the stop flag is not 1.
            ' Other recipient codes, such as "11" or "21", still return False here, so those
            ' months contribute no planned amounts.
            If strJukyuState = "2" AndAlso intTeishiFlg <> 1 Then
                blnReturn = True
            End If


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CheckNinkaTeishi：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return blnReturn
    End Function

    ''' <summary>
    ''' SQL作成処理：試算調書 Select 基本 簡易
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Base：開始", FRM_ID, FRM_NAME), Nothing)

            ' The base query returns one row per BASE/STATE pair for the processing year, ordered
            ' by certification ID. Its row count decides whether the grid is shown at all.
            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JKSDAITYO_BASE.* ")
                ' ROWID is aliased to ROW_ID, and STATUS is set to the constant '0', to fill the
                ' two columns that InitMakeTable added.
                .AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("     ,'0' AS STATUS ")
                .AppendLine("FROM ")
                .AppendLine("     T_JKSDAITYO_BASE ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_STATE ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                .AppendLine("WHERE ")
                ' The year is compared as a quoted string built from clsDefine._intShoriNendo, and
                ' the same pattern is used in every query in this form.
                .AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Base：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' SQL作成処理：個人公費情報 Select 公費
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo_Koufu() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectKojinKoufuInfo_Koufu：開始", FRM_ID, FRM_NAME), Nothing)

            ' The application number to use comes from a subquery. It is the highest APPLY_TIMES
            ' among the non-deleted T_KOUFUINFO rows for this prefecture, school type, school,
            ' course and year.
            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_KOJINKOUFUINFO.* ")
                .AppendLine("FROM ")
                .AppendLine("     T_KOJINKOUFUINFO ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_KAKUTEIRECORD ")
                .AppendLine("ON ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
                .AppendLine("AND ")
                .AppendLine("     T_KOJINKOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR ")
                .AppendLine("AND ")
                ' A personal row matches a fixed record when its APPLY_TIMES equals the record's
                ' SERIAL_NUMBER, and the fixed record must in turn match a T_KOUFUINFO row on
                ' school, course, year and APPLY_TIMES.
                .AppendLine("     T_KOJINKOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.SERIAL_NUMBER ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_KOUFUINFO ")
                .AppendLine("ON ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.COURSE = T_KOUFUINFO.COURSE ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES ")
                .AppendLine("WHERE ")
                .AppendLine("     T_KOJINKOUFUINFO.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                ' If no matching T_KOUFUINFO row exists, MAX yields NULL, the comparison fails for
                ' every row and the personal table stays empty.
                .AppendLine("AND  T_KAKUTEIRECORD.APPLY_TIMES = (")
                .AppendLine("         SELECT ")
                .AppendLine("                 MAX(APPLY_TIMES) AS MAX_APPLY_TIMES ")
                .AppendLine("         FROM ")
                .AppendLine("                 T_KOUFUINFO ")
                .AppendLine("         WHERE ")
                .AppendLine("                 T_KOUFUINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
                .AppendLine("         AND     T_KOUFUINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
                .AppendLine("         AND     T_KOUFUINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
                .AppendLine("         AND     T_KOUFUINFO.COURSE = '" & clsDefine._strSchoolCource & "' ")
                .AppendLine("         AND     T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
                .AppendLine("         AND     T_KOUFUINFO.DELETE_FLG = 0 )")

                .AppendLine("ORDER BY ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")
            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectKojinKoufuInfo_Koufu：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' SQL作成処理：個人公費情報 Select 実績
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo_Jisseki() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectKojinKoufuInfo_Jisseki：開始", FRM_ID, FRM_NAME), Nothing)

            ' This is used when actual-result records exist. It joins the fixed records to
            ' non-deleted T_JISSEIKIINFO rows for the same school, course and year, and keeps only
            ' the fixed records whose APPLY_TIMES is 0.
            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_KOJINKOUFUINFO.* ")
                .AppendLine("FROM ")
                .AppendLine("     T_KOJINKOUFUINFO ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_KAKUTEIRECORD ")
                .AppendLine("ON ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
                .AppendLine("AND ")
                .AppendLine("     T_KOJINKOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR ")
                .AppendLine("AND ")
                .AppendLine("     T_KOJINKOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.SERIAL_NUMBER ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JISSEIKIINFO ")
                .AppendLine("ON ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.COURSE = T_JISSEIKIINFO.COURSE ")
                .AppendLine("AND ")
                .AppendLine("     T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR ")
                .AppendLine("AND ")
                .AppendLine("     T_JISSEIKIINFO.DELETE_FLG = 0 ")
                .AppendLine("WHERE ")
                .AppendLine("     T_KOJINKOUFUINFO.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("AND ")
                ' Unlike the other personal query, this uses the literal application number 0
                ' instead of a computed maximum.
                .AppendLine("     T_KAKUTEIRECORD.APPLY_TIMES = 0 ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")
            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectKojinKoufuInfo_Jisseki：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the query for the per-person monthly planned amounts. It starts from BASE, requires a
    ''' STATE row for the processing year and attaches the DETAIL row, whose columns become the
    ''' result.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Detail() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Detail：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JKSDAITYO_DETAIL.* ")
                .AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("FROM ")
                .AppendLine("     T_JKSDAITYO_BASE ")

                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_STATE ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

                ' Because the WHERE clause also tests T_JKSDAITYO_DETAIL.TARGET_YEAR, a base row
                ' with no detail row for the year yields no row, even though this is a LEFT JOIN.
                .AppendLine("LEFT JOIN ")
                .AppendLine("     T_JKSDAITYO_DETAIL ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

                .AppendLine("WHERE ")
                .AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("AND  T_JKSDAITYO_DETAIL.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Detail：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the query for the monthly state codes. There is one row per BASE/STATE match for the
    ''' processing year, carrying the base ROWID as ROW_ID.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_State() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_State：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JKSDAITYO_STATE.* ")
                .AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("FROM ")
                .AppendLine("     T_JKSDAITYO_BASE ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_STATE ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                .AppendLine("WHERE ")
                .AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_State：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the query for the monthly stop flags. The inner join keeps only people who have a
    ''' stop row for the year, so CheckNinkaTeishi must handle an empty match.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Teishi() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Teishi：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JKSDAITYO_TEISHI.* ")
                .AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("FROM ")
                .AppendLine("     T_JKSDAITYO_BASE ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_STATE ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_TEISHI ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
                .AppendLine("WHERE ")
                .AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("AND  T_JKSDAITYO_TEISHI.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Teishi：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the query for the monthly addition classes. The inner join drops people who have no
    ''' KASAN row for the year.
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Kasan() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Kasan：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JKSDAITYO_KASAN.* ")
                .AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                .AppendLine("FROM ")
                .AppendLine("     T_JKSDAITYO_BASE ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_STATE ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
                .AppendLine("INNER JOIN ")
                .AppendLine("     T_JKSDAITYO_KASAN ")
                .AppendLine("ON ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
                .AppendLine("WHERE ")
                .AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("AND  T_JKSDAITYO_KASAN.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
                .AppendLine("ORDER BY ")
                .AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJksDaityo_Kasan：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the query for the school-level actual-result records. Whether it returns any row
    ''' decides which personal-info query DataSearch runs next.
    ''' </summary>
    Private Function CreateSQL_SelectJissekiInfo() As String

        Dim strReturn As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJissekiInfo：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New System.Text.StringBuilder
            With sb
                .AppendLine("SELECT ")
                .AppendLine("     T_JISSEIKIINFO.* ")
                .AppendLine("FROM ")
                .AppendLine("     T_JISSEIKIINFO ")
                .AppendLine("WHERE ")
                .AppendLine("     T_JISSEIKIINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
                .AppendLine("AND  T_JISSEIKIINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
                .AppendLine("AND  T_JISSEIKIINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
                .AppendLine("AND  T_JISSEIKIINFO.COURSE = '" & clsDefine._strSchoolCource & "' ")
                .AppendLine("AND  T_JISSEIKIINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
                ' Rows with a non-zero DELETE_FLG are excluded. If only deleted records exist, the
                ' search falls back to the latest application from T_KOUFUINFO.
                .AppendLine("AND  T_JISSEIKIINFO.DELETE_FLG = 0 ")
            End With

            strReturn = sb.ToString

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectJissekiInfo：終了", FRM_ID, FRM_NAME), Nothing)
        End Try

        Return strReturn
    End Function

#End Region


End Class
