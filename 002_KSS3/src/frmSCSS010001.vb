' Implements a search screen over the per-school SQLite database for the processing year. On load,
' subInit builds the status combo, InitMakeTable creates g_dstData from the schemas of four
' tables, and the first g_drGendoMaster row is cached. Search runs four SELECTs with the same
' criteria into g_dstData, then setDataGridView joins the tables in memory by CERTIFICATION_ID and
' adds one grid row per ID whose funcGetZankikan result is at least 1. The CSV button writes the
' grid as displayed, and the clear button empties the grid, the DataSet rows and the inputs.
Imports System.Text
Imports System.Data.SQLite
Imports System.IO

Public Class frmSCSS010001

#Region "定数"
    ''' <summary>画面</summary>
    Private Const FRM_ID As String = "frmSCSS010001"
    ''' <summary>画面タイトル</summary>
    Private Const FRM_NAME As String = "受給者台帳検索"

    ''' <summary>カテゴリー名（課程）</summary>
    Private Const C_CATEGORY_KATEI As String = "課程"
    ''' <summary>カテゴリー名（ステータス）</summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"
#End Region

#Region "変数"
    ''' <summary>
    ''' Created once by InitMakeTable and reused by every search. Its tables are emptied, never
    ''' rebuilt, so the schema and extra ROW_ID/STATUS columns persist.
    ''' </summary>
    Private g_dstData As DataSet
    ''' <summary>
    ''' Only element 0 is read: for g_strGendogaku on load and for the YEAR_GENDO_UNITS column of
    ''' every grid row.
    ''' </summary>
    Private g_drGendoMaster() As DataRow '' g_drGendoMaster(ユーザ限度額)
    ''' <summary>
    ''' Declared without As, so it is typed Object. It is set when the form is constructed, so it
    ''' uses the clsDefine values present then. The path is
    ''' &lt;_strConfDbFolder&gt;\&lt;_strTDFKCode&gt;&lt;_strSchoolShu&gt;&lt;_strSchoolCode&gt;.db,
    ''' and schema reads and searches all use this one file.
    ''' </summary>
    Private g_strSchoolFile = System.IO.Path.Combine(clsDefine._strConfDbFolder, _
                                String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''' <summary>
    ''' Filled on load from the MONTH_GENDO column of the first g_drGendoMaster row.
    ''' </summary>
    Private g_strGendogaku As String = Nothing
#End Region

    ''' <summary>ロード処理</summary>
    Private Sub frmSCSS010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any exception from the steps below goes to clsCommon.subException. A failure before
        ' InitMakeTable leaves g_dstData as Nothing.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]frmSCSS010001_Load：開始")

            ' Must run before clsCommon.sysInitialize so the combo and grid are already
            ' configured.
            subInit()

            clsCommon.sysInitialize(Me)

            ' In a DataGridView, freezing a column also freezes every column to its left. Columns
            ' 0 to 2 (ID, status, name, in the order setDataGridView adds values) stay fixed while
            ' the user scrolls horizontally.
            dgvList.Columns(2).Frozen = True

            ' 限度額マスタ取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Reading element 0 throws if funcGetGendoMasterData returns no rows. The catch below
            ' reports it, and InitMakeTable is then skipped.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString

            '初期テーブル作成
            Call InitMakeTable()

        Catch ex As Exception
            ' Errors are shown and logged here instead of rethrown, so the form still opens.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]frmSCSS010001_Load：終了")
        End Try
    End Sub

#Region "■ボタンイベント"

    ''' <summary>閉じるボタン押下処理</summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnClose_Click：開始")

            ' 終了メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008"), _
                                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' The form closes only when the user confirms with OK. Cancel, the default button,
                ' leaves it open.
                Me.Close()
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnClose_Click：終了")
        End Try
    End Sub

    ''' <summary>検索ボタン押下処理</summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnSearch_Click：開始")

            ' Always paired with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) in Finally, including when the user cancels or
            ' an error occurs.
            clsCommon.subProgress(Me)

            ' The progress indicator is already shown while this confirmation waits. Cancel still
            ' passes through Finally, which hides it.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002"), _
                                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ''一覧クリア
                dgvList.Rows.Clear()

                ' DataSet.Clear removes rows from all four tables but keeps their columns, so
                ' DataSearch can fill the same tables again.
                g_dstData.Clear()
                ' Run after Clear so the emptied DataSet is left with no pending changes.
                g_dstData.AcceptChanges()

                ' The four SQL builders read txtCertificationId, txtName, txtNameKana and
                ' cmbStatus at this moment, so every table is filtered by the same inputs.
                Call DataSearch(g_dstData)

                ' Only the base table decides the "no results" message. The grid can still end up
                ' empty when every found ID has a funcGetZankikan result below 1.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                    ' The grid is built entirely from g_dstData in memory. No further database
                    ' access happens here.
                    Call setDataGridView()
                Else
                    ''0件メッセージ
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003"), _
                                                        MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                End If
            End If
        Catch ex As Exception
            ' Any failure in the search or grid build ends up here, after which the progress
            ' indicator is hidden in Finally.
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnSearch_Click：終了")
        End Try
    End Sub

    ''' <summary>クリアボタン押下処理</summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Same pattern as the search button: the progress indicator is shown before the
        ' confirmation and hidden in Finally, whatever the answer.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnClear_Click：開始")

            clsCommon.subProgress(Me)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"), _
                                        MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' Clears the cached result rows so the next search starts from empty tables, and
                ' the grid is emptied to match.
                g_dstData.Clear()
                g_dstData.AcceptChanges()
                '一覧クリア
                dgvList.Rows.Clear()
                '入力クリア
                txtCertificationId.Text = ""
                txtName.Text = ""
                txtNameKana.Text = ""
                ' Index 0 is the first combo entry that remains after subInit removed codes 0 and
                ' 70. When its Tag code is empty, the SQL builders add no status condition.
                cmbStatus.SelectedIndex = 0
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnClear_Click：終了")
        End Try
    End Sub

    ''' <summary>CSV出力ボタン押下処理</summary>
    Private Sub btnCsvOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click
        ' Receives the result of clsCsvCommon.funcMakeCSVFileName and forms the start of the CSV
        ' file name.
        Dim strSchoolName As String = Nothing
        Dim strFileName As String = Nothing
        Dim strPathName As String = Nothing

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnCsvOut_Click：開始")

            clsCommon.subProgress(Me)

            ' The CSV is taken from the grid itself, so an empty grid shows MSG_007 instead of
            ' writing a file.
            If dgvList.Rows.Count > 0 Then
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004"), _
                                            MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    ' If strSchoolName is still Nothing after this call, the + concatenation below
                    ' produces only the fixed suffix as the file name.
                    clsCsvCommon.funcMakeCSVFileName(strSchoolName)
                    strFileName = strSchoolName + "_search-JyukyusyaDaichou.csv"

                    ' Target path:
                    ' <_strConfCsvOutFolder>\00_学校情報\<strSchoolName>_search-JyukyusyaDaichou.csv.
                    ' Each export uses the same name for the same school.
                    strPathName = Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")
                    strPathName = Path.Combine(strPathName, strFileName)

                    ' Writes the rows and formatted cell texts exactly as shown in dgvList. The
                    ' third argument is passed as True.
                    clsCsvCommon.OutputCsvFromDataGridView(strPathName, Me.dgvList, True)

                    '' CSV出力完了
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005"), _
                                                        MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                End If
            Else
                '' 一覧にデータがない場合

                '' 出力データがない場合
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007"), _
                                                    MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)


            End If
        Catch ex As Exception
            ' This handler shows its own MSG_006 error dialog before the shared exception
            ' handling, unlike the other buttons.
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_006"), _
                                        MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            '' エラー内容
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]btnCsvOut_Click：終了")
        End Try
    End Sub

#End Region

#Region "内部関数"

    ''' <summary>初期値設定</summary>
    Private Sub subInit()
        ' MakeComboCodeMaster takes an Object, so the combo is passed through this variable and
        ' cast back afterwards.
        Dim objResult As Object

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]subInit：開始")

            ' ウィンドウ表示
            Me.WindowState = FormWindowState.Maximized

            '一覧初期設定
            Call clsCommon.dgvInitialize(Me.dgvList)

            ' 処理対象年度
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo

            ' 学校名
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '----ステータス設定
            objResult = cmbStatus
            '------DBコンボボックス作成---------------------
            clsCommon.MakeComboCodeMaster(objResult, C_CATEGORY_STATUS, True)
            ' The combo is cast back from objResult and assigned to cmbStatus, so the Tag set up
            ' by MakeComboCodeMaster can be read below.
            cmbStatus = CType(objResult, System.Windows.Forms.ComboBox)

            ''申請中('0')と却下('70')は削除する
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "0"))
            ' cmbStatus.Tag holds an ArrayList of codes in the same order as the display items.
            ' Each code is removed together with its item so that Tag(SelectedIndex), used in
            ' every SQL builder, still matches the selected text.
            CType(cmbStatus.Tag, ArrayList).Remove("0")
            ' Item text is found through ConvCodeMaster, so the display text for code 70 must
            ' match the combo item exactly for the removal to work.
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "70"))
            CType(cmbStatus.Tag, ArrayList).Remove("70")

            ' Set after the removals, because the entries that follow a removed one move to a
            ' lower index.
            cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            ' Rethrown so frmSCSS010001_Load reports it and skips the rest of initialisation.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]subInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 初期テーブル作成
    ''' </summary>
    Private Sub InitMakeTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]InitMakeTable：開始")

            ' A new DataSet is built once per form. Searches only clear and refill it.
            g_dstData = New DataSet

            ' The table layout comes from the school database itself. Later lookups by the names
            ' "T_JKSDAITYO_BASE" and so on rely on the returned tables carrying those names.
            Dim dt1 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' ROW_ID and STATUS match the aliases "ROWID AS ROW_ID" and "'0' AS STATUS" in
            ' CreateSQL_SelectJksDaityo_Base. Without them, Fill would have no matching column for
            ' these results.
            dt1.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            dt1.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            Dim dt2 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            ' Each of the other three queries also returns the base row's ROWID as ROW_ID, so each
            ' table needs this column as well.
            dt2.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dt4 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dt4.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dt5 As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dt5.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Adding to the DataSet is what lets DataSearch and setDataGridView reach these tables
            ' by name through g_dstData.
            g_dstData.Tables.Add(dt1)
            g_dstData.Tables.Add(dt2)
            g_dstData.Tables.Add(dt4)
            g_dstData.Tables.Add(dt5)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]InitMakeTable：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データ取得関数
    ''' </summary>
    ''' <param name="p_dstData">取得データセット</param>
    Private Sub DataSearch(ByRef p_dstData As DataSet)
        ' The local variable reuses the class name. Calls below that look like clsDBCommon.Member
        ' go to this connection instance.
        Using clsDBCommon As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]DataSearch：開始")

                ' One connection is opened for all four fills and closed in Finally. The Using
                ' block then disposes the instance.
                clsDBCommon.Open(g_strSchoolFile)

                ''-----------------------------------------------------
                ''   T_JKSDAITYO_BASE
                ''-----------------------------------------------------
                clsDBCommon.Fill(CreateSQL_SelectJksDaityo_Base, p_dstData.Tables("T_JKSDAITYO_BASE"))
                ''-----------------------------------------------------
                ''   T_JKSDAITYO_DETAIL
                ''-----------------------------------------------------
                clsDBCommon.Fill(CreateSQL_SelectJksDaityo_Detail, p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                ''-----------------------------------------------------
                ''   T_JKSDAITYO_TEISHI
                ''-----------------------------------------------------
                clsDBCommon.Fill(CreateSQL_SelectJksDaityo_Teishi, p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                ''-----------------------------------------------------
                ''   T_JKSDAITYO_STATE
                ''-----------------------------------------------------
                clsDBCommon.Fill(CreateSQL_SelectJksDaityo_State, p_dstData.Tables("T_JKSDAITYO_STATE"))

            Catch ex As Exception
                Throw ex
            Finally
                ' Runs even when a Fill fails, so the database file is not left open. The
                ' exception is then rethrown to btnSearch_Click.
                clsDBCommon.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]DataSearch：終了")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' グリッドビューに表示する情報をセットメソッド
    ''' </summary>
    Private Sub setDataGridView()

        ' Per-row working values. They are overwritten for each ID that passes the funcGetZankikan
        ' check.
        Dim strCertificationId As String = ""
        Dim strCreditFlg As String = ""
        Dim strColumnTannisei As String = ""
        Dim drmyRowDetail() As DataRow
        Dim drmyRowState() As DataRow
        Dim dtTeisi As DataTable
        Dim dtState As DataTable
        Dim dtTargetDat As DataTable
        Dim dtTargetYear As Date
        Dim intZankikan As Integer = 0
        Dim strZankikan As String = ""
        ' Indexes 0 to 11 hold the TOTAL_AMOUNT_1 to TOTAL_AMOUNT_12 texts of the current ID's
        ' first detail row.
        Dim strJyukyuState(11) As String
        Dim intTotalGaku As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]setDataGridView：開始")

            '一覧クリア
            Me.dgvList.Rows.Clear()

            ' 表示にかかる時間を短縮
            Me.dgvList.ScrollBars = ScrollBars.None

            '受給者DT
            dtTargetDat = g_dstData.Tables("T_JKSDAITYO_BASE")
            '停止DT
            dtTeisi = g_dstData.Tables("T_JKSDAITYO_TEISHI")
            ''状態DT
            dtState = g_dstData.Tables("T_JKSDAITYO_STATE")
            ' Builds 1 April of the processing year from the text "<_intShoriNendo>-04-01" and
            ' passes it to funcGetZankikan as the reference date.
            dtTargetYear = CDate(clsDefine._intShoriNendo.ToString & "-04-01")

            For intRowCnt As Integer = 0 To dtTargetDat.Rows.Count - 1
                ' Reset for every ID so an ID without detail rows shows 0, not the previous ID's
                ' total.
                intTotalGaku = 0
                '認定ＩＤ取得
                strCertificationId = dtTargetDat.Rows(intRowCnt)("CERTIFICATION_ID").ToString
                ''認定ID毎に1年間の残期を求めて残期間が１以上であれば表示行を作成
                strZankikan = clsCalcCommon.funcGetZankikan(strCertificationId, dtTargetYear, _
                                                          dtTargetDat, dtTeisi, dtState)
                ' CInt throws on a non-numeric result from funcGetZankikan. That aborts the whole
                ' grid build, not just this row.
                intZankikan = CInt(strZankikan)
                ' The computed value only decides whether the row is shown. The period column
                ' shows the stored ZANKIKAN value.
                If intZankikan >= 1 Then

                    ' The detail table already holds only processing-year rows, because its query
                    ' filters DETAIL.TARGET_YEAR. Only element 0 is used.
                    drmyRowDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & _
                                                                                      strCertificationId & "'")
                    ' The state table holds rows for all years, so the year is filtered here.
                    ' Element 0 is read unconditionally for the twelve monthly cells below.
                    drmyRowState = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & _
                                      strCertificationId & "' AND TARGET_YEAR = '" & _
                                      clsDefine._intShoriNendo & "'")

                    strCreditFlg = dtTargetDat.Rows(intRowCnt)("CREDIT_FLAG").ToString
                    ' Returns "単位制" only when CREDIT_FLAG, after convNullToZero, is "1". Otherwise
                    ' it returns an empty string.
                    strColumnTannisei = getColumnTannisei(strCreditFlg)

                    If drmyRowDetail.Length > 0 Then
                        '明細データがある場合
                        For intCnt As Integer = 1 To 12
                            ' Maps month n to TOTAL_AMOUNT_n. For example, intCnt 4 reads
                            ' TOTAL_AMOUNT_4 into strJyukyuState(3).
                            strJyukyuState(intCnt - 1) = drmyRowDetail(0)("TOTAL_AMOUNT_" & CStr(intCnt)).ToString
                        Next
                        ' CInt is applied to ALL_TOTAL directly, without a null conversion, unlike
                        ' the monthly amounts, which go through ToString.
                        intTotalGaku = CInt(drmyRowDetail(0)("ALL_TOTAL"))
                    Else
                        '明細データがない場合
                        For intCnt As Integer = 1 To 12
                            ' Empty strings are passed to ConvNullToZeroByJukyuStatus as the
                            ' amounts when the ID has no detail row.
                            strJyukyuState(intCnt - 1) = ""
                        Next
                    End If

                    '1行分を作成
                    Me.dgvList.Rows.Add( _
                        strCertificationId, _
                        clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, dtTargetDat.Rows(intRowCnt)("CERTIFICATE_STATUS").ToString), _
                        dtTargetDat.Rows(intRowCnt)("NAME").ToString, _
                        dtTargetDat.Rows(intRowCnt)("NAME_KANA").ToString, _
                        clsCommon.cnvDateTime(dtTargetDat.Rows(intRowCnt)("BIRTHDAY").ToString), _
                        dtTargetDat.Rows(intRowCnt)("ADDRESS").ToString, _
                        clsCommon.ConvCodeMaster(C_CATEGORY_KATEI, dtTargetDat.Rows(intRowCnt)("COURSE").ToString), _
                        strColumnTannisei, _
                        clsCommon.cnvDateYearMonth(dtTargetDat.Rows(intRowCnt)("START_DT").ToString), _
                        clsCommon.convArbchar(dtTargetDat.Rows(intRowCnt)("FEES").ToString), _
                        clsCommon.convArbchar(dtTargetDat.Rows(intRowCnt)("REDUCE_AMOUNT").ToString), _
                        clsCommon.convArbchar(CheckTannisei(strCreditFlg, dtTargetDat.Rows(intRowCnt), "CREDIT_UNIT_FEES").ToString), _
                        clsCommon.convArbchar(CheckTannisei(strCreditFlg, dtTargetDat.Rows(intRowCnt), "CREDIT_REDUCE_FEES").ToString), _
                        clsCommon.convArbchar(dtTargetDat.Rows(intRowCnt)("ZANKIKAN").ToString) & "月", _
                        clsCommon.convArbchar(CheckTannisei(strCreditFlg, g_drGendoMaster(0), "YEAR_GENDO_UNITS").ToString), _
                        clsCommon.convArbchar(CheckTannisei(strCreditFlg, dtTargetDat.Rows(intRowCnt), "ALL_UNITS").ToString), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_1"), strJyukyuState(0))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_2"), strJyukyuState(1))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_3"), strJyukyuState(2))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_4"), strJyukyuState(3))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_5"), strJyukyuState(4))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_6"), strJyukyuState(5))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_7"), strJyukyuState(6))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_8"), strJyukyuState(7))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_9"), strJyukyuState(8))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_10"), strJyukyuState(9))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_11"), strJyukyuState(10))), _
                        clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(drmyRowState(0)("JUKYU_STATE_12"), strJyukyuState(11))), _
                        clsCommon.convArbchar(CStr(intTotalGaku)), _
                        dtTargetDat.Rows(intRowCnt)("BIKOU").ToString _
                        )
                End If

            Next

            '' 表示にかかる時間を短縮
            Me.dgvList.ScrollBars = ScrollBars.Both

            ' Only the local reference is dropped. The table remains in g_dstData for the next
            ' search to clear.
            dtTargetDat = Nothing

        Catch ex As Exception
            ' Rethrown so btnSearch_Click reports the error. Its Finally then hides the progress
            ' indicator.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]setDataGridView：終了")
        End Try

    End Sub

    ''' <summary>受給対象者DTの単位あたりの額か判断するメソッド</summary>
    ''' <param name="p_strCreditFlg">単位制フラグ</param>
    Private Function CheckTannisei(ByVal p_strCreditFlg As String, _
                                 ByVal p_drRow As DataRow, _
                                 ByVal p_strColumnName As String) As String

        ' Default result. With a CREDIT_FLAG other than exactly "1", including empty, the caller's
        ' cell stays blank.
        CheckTannisei = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CheckTannisei：開始")

            ' Compares the raw flag without convNullToZero, unlike getColumnTannisei. For example,
            ' flag "1" returns the column text, and "0" or "" returns "".
            If p_strCreditFlg = "1" Then
                ' p_drRow can be a base row or the first g_drGendoMaster row, so the column must
                ' exist in whichever row is passed.
                CheckTannisei = p_drRow(p_strColumnName).ToString
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CheckTannisei：終了")
        End Try

    End Function

    ''' <summary>列名を返す関数</summary>
    Private Function getColumnTannisei(ByVal p_strCreditFlg As String) As String

        getColumnTannisei = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]getColumnTannisei：開始")

            ' For flag "1" this returns "単位制". For "0", empty or null input it returns "".
            If clsCommon.convNullToZero(p_strCreditFlg).ToString = "1" Then
                getColumnTannisei = "単位制"
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]getColumnTannisei：終了")
        End Try

    End Function


#Region "SQL文"
    ''' <summary>Ｔ＿受給者台帳＿ベース検索文生成</summary>
    Private Function CreateSQL_SelectJksDaityo_Base() As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Base：開始")

            Dim strSQL As New StringBuilder

            ' Selects base rows that have a state row for the processing year, ordered by
            ' CERTIFICATION_ID, which is also the order of rows in the grid.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' A constant '0' fills the STATUS column that InitMakeTable adds to the base table.
            strSQL.AppendLine("     ,'0' AS STATUS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' The inner join on state limits results to IDs with a state row for _intShoriNendo.
            ' An ID with several such rows appears once per row.
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            ''------検索条件
            ''------認定番号
            If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                ' The certification ID is a prefix match (text followed by %), while the name and
                ' kana below are substring matches (% on both sides). The same four criteria are
                ' repeated in every builder and must stay identical so the tables describe the
                ' same IDs.
                strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
            End If
            ''------認定状態
            If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
            End If
            ''------氏名
            If Not String.IsNullOrEmpty(txtName.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
            End If
            ''------氏名(ふりがな)
            If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
            End If

            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            '' SQL文戻り
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Base：終了")
        End Try
    End Function

    ''' <summary>Ｔ＿受給者台帳＿明細検索文生成</summary>
    Private Function CreateSQL_SelectJksDaityo_Detail() As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Detail：開始")

            Dim strSQL As New StringBuilder

            ' Returns one row per base/state/detail match and adds the base row's ROWID as ROW_ID.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            ' The WHERE clause on T_JKSDAITYO_DETAIL.TARGET_YEAR rejects the NULLs produced for
            ' IDs without a detail row, so only IDs with a detail row for the year are returned.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            strSQL.AppendLine("AND  T_JKSDAITYO_DETAIL.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            ''------検索条件
            ''------認定番号
            If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
            End If
            ''------認定状態
            If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
            End If
            ''------氏名
            If Not String.IsNullOrEmpty(txtName.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
            End If
            ''------氏名(ふりがな)
            If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
            End If

            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            '' SQL文戻り
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Detail：終了")
        End Try
    End Function

    ''' <summary>Ｔ＿受給者台帳＿停止検索文生成</summary>
    Private Function CreateSQL_SelectJksDaityo_Teishi() As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Teishi：開始")

            Dim strSQL As New StringBuilder

            ' Stop rows are joined to state rows of the same TARGET_YEAR. There is no
            ' processing-year filter, so every year's stop rows for the matching IDs are loaded
            ' for funcGetZankikan.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_TEISHI ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            strSQL.AppendLine("     AND T_JKSDAITYO_STATE.TARGET_YEAR = T_JKSDAITYO_TEISHI.TARGET_YEAR ")
            strSQL.AppendLine("WHERE ")
            ' "1=1" lets each optional criterion below be appended with a leading AND.
            strSQL.AppendLine("     1=1 ")
            ''------検索条件
            ''------認定番号
            If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
            End If
            ''------認定状態
            If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
            End If
            ''------氏名
            If Not String.IsNullOrEmpty(txtName.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
            End If
            ''------氏名(ふりがな)
            If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
            End If

            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            '' SQL文戻り
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_Teishi：終了")
        End Try
    End Function

    ''' <summary>Ｔ＿受給者台帳＿状態検索文生成</summary>
    Private Function CreateSQL_SelectJksDaityo_State() As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_State：開始")

            Dim strSQL As New StringBuilder

            ' Loads every year's state rows for the matching IDs. setDataGridView reads the
            ' processing-year row, and funcGetZankikan receives all of them.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE.* ")
            strSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("     T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' Without a year condition, an ID with state rows in several years returns one row per
            ' year. The in-memory Select picks out the year that is needed.
            strSQL.AppendLine("     1=1 ")
            ''------検索条件
            ''------認定番号
            If Not String.IsNullOrEmpty(txtCertificationId.Text) Then
                strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
            End If
            ''------認定状態
            If Not String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) Then
                strSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
            End If
            ''------氏名
            If Not String.IsNullOrEmpty(txtName.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
            End If
            ''------氏名(ふりがな)
            If Not String.IsNullOrEmpty(txtNameKana.Text) Then
                strSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
            End If

            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            '' SQL文戻り
            Return strSQL.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS010001][受給者台帳検索]CreateSQL_SelectJksDaityo_State：終了")
        End Try
    End Function

#End Region

#End Region

End Class
