' Searches a per-school SQLite database for ledger records in the processing year and shows them
' in a grid that can be exported to CSV. Filters are a certification ID prefix, a status code, and
' name and kana substrings. Load builds an empty four-table DataSet whose schemas come from the
' database, with extra ROW_ID and STATUS columns. Search clears that DataSet, fills it through
' DataSearch using SQL built from the current filter controls, then setDataGridView joins base,
' detail and state rows by CERTIFICATION_ID in memory. Search and Clear depend on g_dstData and
' the limit master row, which Load sets up first.
Imports System.Text
Imports KSS3.clsDefine
Imports KSS3.clsCalcCommon

Public Class frmPRSS060001

#Region "定数定義"
    Private Const FRM_ID As String = "frmPRSS060001"
    Private Const FRM_NAME As String = "支給者台帳検索"
    ''' <summary>
    ''' Code master category for course; ConvCodeMaster turns a base row's COURSE code into display
    ''' text with it.
    ''' </summary>
    Private Const C_CATEGORY_KATEI As String = "課程"
    ''' <summary>
    ''' Code master category for status; it fills cmbStatus and turns CERTIFICATE_STATUS codes into
    ''' display text.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Created by InitMakeTable during Load and reused afterwards. Each search clears and refills
    ''' it, so it stays Nothing if Load fails before InitMakeTable runs.
    ''' </summary>
    Dim g_dstData As DataSet
    ''' <summary>
    ''' Rows returned by funcGetGendoMasterData for the current school settings. Only element 0 is
    ''' read: MONTH_GENDO at Load and YEAR_GENDO_UNITS for each grid row.
    ''' </summary>
    Dim g_drGendoMaster() As DataRow
    ''' <summary>
    ''' Evaluated when the form instance is constructed, so _strConfDbFolder, _strTDFKCode,
    ''' _strSchoolShu and _strSchoolCode must already be set by then. The file name is the three
    ''' codes concatenated with ".db", for example "A", "B" and "C" give "ABC.db".
    ''' </summary>
    Dim g_strSchoolFile = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode))
    ''' <summary>
    ''' Set at Load to the MONTH_GENDO value of the first limit master row, converted to text.
    ''' </summary>
    Dim g_strGendogaku As String = Nothing
#End Region

    ''' <summary>
    ''' Form_Loadイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPRSS060001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]frmPRSS060001_Load：開始")

            '初期処理
            subInit()

            'システム初期処理
            sysInitialize(Me)

            ' Frozen on a DataGridView column also fixes every column to its left, so columns 0 to
            ' 2 stay visible while scrolling sideways. It is set after sysInitialize so that call
            ' cannot undo it.
            dgvList.Columns(2).Frozen = True

            '限度マスタ情報を取得
            g_drGendoMaster = funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' An empty result array makes this index throw; the Catch reports it and InitMakeTable
            ' is then skipped, leaving g_dstData as Nothing.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString

            '検索条件情報用のデータセットを初期化する
            InitMakeTable()

        Catch ex As Exception
            '例外処理
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]frmPRSS060001_Load：終了")
        End Try

    End Sub

    ''' <summary>
    ''' btnClose_Click イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnClose_Click：開始")

            'メッセージ出力
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_008")) = System.Windows.Forms.DialogResult.OK Then
                'メニュー画面に戻る
                Close()
            End If

        Catch ex As Exception
            '例外処理
            subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnClose_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' btnSearch_Click　イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnSearch_Click：開始")

            ' The progress display appears before the confirmation prompt, and the Finally block
            ' hides it on every path, including when the user cancels.
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージ出力
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_002")) = System.Windows.Forms.DialogResult.OK Then

                'データグリッドビュー初期化
                dgvList.Rows.Clear()

                'データセットを初期化する
                g_dstData.Clear()
                ' Clear empties all four tables while keeping their schemas. AcceptChanges then
                ' commits, so no pending row states carry over into the next Fill.
                g_dstData.AcceptChanges()

                'データを検索してデータテーブルに格納する
                DataSearch(g_dstData)

                ' Only the base table decides whether anything was found; the other tables are
                ' read only through base rows, so they cannot produce grid rows on their own.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                    setDataGridView()
                Else
                    ' The grid was already cleared above, so a search with no hits leaves it empty
                    ' and only shows MSG_003.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003"))
                End If

            End If

        Catch ex As Exception
            '例外処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnSearch_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' btnClear_Click イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnClear_Click：開始")

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージ出力
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001")) = System.Windows.Forms.DialogResult.OK Then

                'データセットを初期化する
                g_dstData.Clear()
                ' The Clear button resets the same shared DataSet that Search fills, so the grid
                ' and the stored data stay consistent.
                g_dstData.AcceptChanges()

                '一覧をクリアする
                dgvList.Rows.Clear()

                '条件を初期化する。
                txtCertificationId.Text = ""
                txtName.Text = ""
                txtNameKana.Text = ""
                ' Index 0 is the first entry left after subInit removed codes "0" and "70", so the
                ' status filter returns to that entry.
                cmbStatus.SelectedIndex = 0
            End If

        Catch ex As Exception
            '例外処理
            subException(Me, ex)
        Finally
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnClear_Click：終了")
        End Try

    End Sub

    ''' <summary>
    ''' btnCsvOut_Click イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvOut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCsvOut.Click

        ' Receives the base name produced by funcMakeCSVFileName.
        Dim strFileName As String = Nothing    'ファイル名
        Dim strOutputName As String = Nothing  'CSV出力名
        Dim strPath As String = Nothing        'CSV出力パス

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnCsvOut_Click：開始")

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'CSV作成
            If dgvList.Rows.Count > 0 Then
                ' Export only runs when the grid holds rows; otherwise MSG_007 is shown and no
                ' file is written.
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004")) = System.Windows.Forms.DialogResult.OK Then
                    '帳票ファイル名と出力名を作成
                    funcMakeCSVFileName(strFileName)
                    ' Adds a fixed suffix to the base name, so a name "X" gives
                    ' "X_search-ShikyusyaDaichou.csv".
                    strOutputName = strFileName + "_search-ShikyusyaDaichou.csv"
                    ' Files go into the "00_学校情報" subfolder of the configured CSV output folder,
                    ' so the full path is that folder, then the subfolder, then strOutputName.
                    strPath = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")
                    strPath = System.IO.Path.Combine(strPath, strOutputName)

                    ' Exports the grid's displayed cells rather than g_dstData. Rows that
                    ' setDataGridView skipped, and the formatting it applied, are reflected
                    ' exactly as shown.
                    OutputCsvFromDataGridView(strPath, dgvList, True, False)

                    'メッセージ出力
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005"))
                End If
            Else
                'メッセージ出力
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_007"))
            End If

        Catch ex As Exception
            'メッセージ出力
            funcShowMsgInformation(GetMessage(FRM_ID, "MSG_006"))

            '例外処理
            subException(Me, ex)
        Finally
            ' Runs after both success and failure. On failure the Catch has already shown MSG_006
            ' before subException.
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]btnCsvOut_Click：終了")
        End Try

    End Sub

#Region "サブルーチン"

    ''' <summary>
    ''' 各種初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]subInit：開始")

            '最大化ウィンドウにする
            Me.WindowState = FormWindowState.Maximized

            'データグリッドの初期化処理
            dgvInitialize(dgvList, 1)

            'タイトル表示（処理対象年度,学校名称）
            lblTargetYear.Text = "処理対象年度：" & _strShoriNendo
            lblSchool.Text = "学校名称：" & _strSchoolName

            'コンボボックス設定
            MakeComboCodeMaster(cmbStatus, C_CATEGORY_STATUS, True)
            ' The display text and the Tag ArrayList of codes are removed in pairs to keep them
            ' index-aligned. The SQL builders read the code as Tag(SelectedIndex), so removing
            ' from only one list would filter by the wrong status.
            cmbStatus.Items.Remove(ConvCodeMaster(C_CATEGORY_STATUS, "0"))
            CType(cmbStatus.Tag, ArrayList).Remove("0")
            '「 70:支給停止（有資格）」はチェック対象外とする
            cmbStatus.Items.Remove(ConvCodeMaster(C_CATEGORY_STATUS, "70"))
            ' Same paired removal for code "70", so that status cannot be chosen as a filter.
            CType(cmbStatus.Tag, ArrayList).Remove("70")

            ' Selects the first remaining entry. If its Tag value is an empty string, the SQL
            ' builders add no status condition.
            cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            '例外処理
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]subInit：終了")
        End Try

    End Sub

    ''' <summary>
    ''' テーブル作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]InitMakeTable：開始")

            'テーブルクラスを生成
            g_dstData = New DataSet

            'テーブルクラス生成(T_JKSDAITYO_BASE)
            Dim tblJksdaityoBase = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' The Base SELECT returns ROWID aliased as ROW_ID and a constant '0' as STATUS, so
            ' these columns give those aliases a place in the table.
            tblJksdaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))   'dmy(ROW_ID)
            tblJksdaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))   'dmy(STATUS)

            'テーブルクラス生成(T_JKSDAITYO_DETAIL)
            Dim tblJksdaityoDetail = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            ' Each child query also returns the base table's ROWID as ROW_ID, so every table gets
            ' this extra column.
            tblJksdaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))   'dmy(ROW_ID)


            'テーブルクラス生成(T_JKSDAITYO_TEISHI)
            Dim tblJksdaityoTeishi = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            tblJksdaityoTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))   'dmy(ROW_ID)

            'テーブルクラス生成(T_JKSDAITYO_STATE)
            Dim tblJksdaityoState = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            tblJksdaityoState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))   'dmy(ROW_ID)

            'データセットに追加
            g_dstData.Tables.Add(tblJksdaityoBase)
            ' Tables are added under their database names, which DataSearch, btnSearch_Click and
            ' setDataGridView use as lookup keys.
            g_dstData.Tables.Add(tblJksdaityoDetail)
            g_dstData.Tables.Add(tblJksdaityoTeishi)
            g_dstData.Tables.Add(tblJksdaityoState)

        Catch ex As Exception
            '例外処理
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]InitMakeTable：終了")
        End Try

    End Sub

    ''' <summary>
    ''' データ検索
    ''' </summary>
    ''' <param name="dstData"></param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef dstData As DataSet)

        ' One connection serves all four fills. Close runs in Finally even if a fill throws, and
        ' Using disposes the object afterwards. Exceptions are rethrown to btnSearch_Click, which
        ' reports them.
        Using dbCommon As New clsDBCommon
            Try
                ' Each fill uses the same filter controls, so all four tables describe the same
                ' set of certification IDs. The state and stop tables are not limited to the
                ' processing year the way the base table is.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]DataSearch：開始")

                'SQLiteデータベースを開く
                dbCommon.Open(g_strSchoolFile)

                '---------------------------------------------------------
                'データ検索（支給台帳_BASE）
                dbCommon.Fill(CreateSQL_SelectJksDaityo_Base(), dstData.Tables("T_JKSDAITYO_BASE"))

                '---------------------------------------------------------
                'データ検索（支給台帳_DETAIL）
                dbCommon.Fill(CreateSQL_SelectJksDaityo_Detail(), dstData.Tables("T_JKSDAITYO_DETAIL"))

                '---------------------------------------------------------
                'データ検索（支給台帳_支給停止期間）
                dbCommon.Fill(CreateSQL_SelectJksDaityo_Teishi(), dstData.Tables("T_JKSDAITYO_TEISHI"))

                '---------------------------------------------------------
                'データ検索（支給台帳_状態情報）
                dbCommon.Fill(CreateSQL_SelectJksDaityo_State(), dstData.Tables("T_JKSDAITYO_STATE"))

            Catch ex As Exception
                '例外処理
                Throw ex
            Finally
                'SQLiteデータベースを閉じる
                dbCommon.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]DataSearch：終了")
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' 画面初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        Dim rowShikyuState As DataRow()
        Dim rowShikyuStateHeader As DataRow()
        Dim dtCertificationBase As DataTable
        Dim drTeisi As DataTable
        Dim dtShikyuState As DataTable
        Dim strColTannisei As String = Nothing
        Dim dateNendo As DateTime
        Dim intZankikan As Integer
        Dim sumSupportFees As Integer
        Dim strCertificationId As String = ""
        Dim strCreditFlag As String = ""
        Dim strTannisei As String = ""
        Dim strFeeArray() As String
        Dim strZankikan As String = ""

        intZankikan = 0
        ' ReDim with upper bound 11 gives 12 slots, indexes 0 to 11, one per monthly amount
        ' column.
        ReDim strFeeArray(11)
        sumSupportFees = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]setDataGridView：開始")

            '画面初期設定
            dgvList.Rows.Clear()
            ' Scrollbars are hidden while rows are added and restored to both directions after the
            ' loop completes.
            dgvList.ScrollBars = ScrollBars.None

            dtCertificationBase = g_dstData.Tables("T_JKSDAITYO_BASE")
            drTeisi = g_dstData.Tables("T_JKSDAITYO_TEISHI")
            dtShikyuState = g_dstData.Tables("T_JKSDAITYO_STATE")
            ' Builds April 1 of the processing year, so a year value Y becomes the date Y-04-01.
            ' It is passed to funcGetZankikan as the reference date.
            dateNendo = CDate(_intShoriNendo.ToString & "-04-01")

            For i = 0 To dtCertificationBase.Rows.Count - 1
                ' Reset for each person, so a row without a detail record shows a total of 0
                ' rather than the previous person's total.
                sumSupportFees = 0
                strCertificationId = dtCertificationBase.Rows(i)("CERTIFICATION_ID").ToString
                'データに残期間を設定
                strZankikan = funcGetZankikan(strCertificationId, dateNendo, dtCertificationBase, drTeisi, dtShikyuState)
                ' The remaining period comes back as text and is converted with CInt, so a
                ' non-numeric result throws and ends the whole grid build.
                intZankikan = CInt(strZankikan)
                ' Base rows with a remaining period below 1 are left out of the grid even though
                ' the search returned them.
                If intZankikan >= 1 Then
                    ' Finds this person's detail rows in the in-memory table. The Detail query
                    ' already limits TARGET_YEAR to the processing year.
                    rowShikyuState = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    ' Picks the state row for the processing year from the State table, which
                    ' holds all years. The Base query inner-joins the state row for that year
                    ' under the same filters, so every base row reaching here has at least one
                    ' match at index 0.
                    rowShikyuStateHeader = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & strCertificationId & "'" & " AND TARGET_YEAR = '" & _intShoriNendo & "'")
                    strCreditFlag = dtCertificationBase.Rows(i)("CREDIT_FLAG").ToString
                    ' Gives "単位制" when CREDIT_FLAG is "1", otherwise an empty cell.
                    strColTannisei = geColumnTannisei(strCreditFlag)
                    ' Only the first matching detail row is read; any further rows for the same ID
                    ' are ignored.
                    If rowShikyuState.Length > 0 Then
                        For j = 1 To 12
                            ' Copies monthly columns into the zero-based array, for example j = 4
                            ' reads TOTAL_AMOUNT_4 into strFeeArray(3).
                            strFeeArray(j - 1) = rowShikyuState(0)("TOTAL_AMOUNT_" & j).ToString
                        Next
                        ' The yearly total is taken from ALL_TOTAL as stored, not from summing the
                        ' twelve monthly values.
                        sumSupportFees = CInt(rowShikyuState(0)("ALL_TOTAL"))
                    Else
                        For j = 1 To 12
                            ' Without a detail row every month is passed as an empty string, and
                            ' the total stays 0.
                            strFeeArray(j - 1) = ""
                        Next
                    End If
                    ' Cells are added by position, so this argument order must match dgvList's
                    ' column order. The monthly cells pair each JUKYU_STATE_n flag with the
                    ' matching month amount, n = 1 giving strFeeArray(0). The credit-system cells
                    ' go through CheckTannisei, so they are blank unless CREDIT_FLAG is "1".
                    dgvList.Rows.Add( _
                        strCertificationId, _
                        ConvCodeMaster(C_CATEGORY_STATUS, dtCertificationBase.Rows(i)("CERTIFICATE_STATUS").ToString), _
                        dtCertificationBase.Rows(i)("NAME").ToString, _
                        dtCertificationBase.Rows(i)("NAME_KANA").ToString, _
                        cnvDateTime(dtCertificationBase.Rows(i)("BIRTHDAY").ToString), _
                        dtCertificationBase.Rows(i)("ADDRESS").ToString, _
                        ConvCodeMaster(C_CATEGORY_KATEI, dtCertificationBase.Rows(i)("COURSE").ToString), _
                        strColTannisei, _
                        cnvDateYearMonth(dtCertificationBase.Rows(i)("START_DT").ToString), _
                        convArbchar(dtCertificationBase.Rows(i)("FEES").ToString), _
                        convArbchar(dtCertificationBase.Rows(i)("REDUCE_AMOUNT").ToString), _
                        convArbchar(CheckTannisei(strCreditFlag, dtCertificationBase.Rows(i), "CREDIT_UNIT_FEES").ToString), _
                        convArbchar(CheckTannisei(strCreditFlag, dtCertificationBase.Rows(i), "CREDIT_REDUCE_FEES").ToString), _
                        convArbchar(dtCertificationBase.Rows(i)("ZANKIKAN").ToString) & "月", _
                        convArbchar(CheckTannisei(strCreditFlag, g_drGendoMaster(0), "YEAR_GENDO_UNITS").ToString), _
                        convArbchar(CheckTannisei(strCreditFlag, dtCertificationBase.Rows(i), "ALL_UNITS").ToString), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_1"), strFeeArray(0))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_2"), strFeeArray(1))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_3"), strFeeArray(2))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_4"), strFeeArray(3))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_5"), strFeeArray(4))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_6"), strFeeArray(5))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_7"), strFeeArray(6))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_8"), strFeeArray(7))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_9"), strFeeArray(8))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_10"), strFeeArray(9))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_11"), strFeeArray(10))), _
                         convArbchar(ConvNullToZeroByJukyuStatus(rowShikyuStateHeader(0)("JUKYU_STATE_12"), strFeeArray(11))), _
                         convArbchar(sumSupportFees), _
                         dtCertificationBase.Rows(i)("BIKOU").ToString)
                End If
            Next

            ' Scrollbars come back only after all rows have been added.
            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            '例外処理
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]setDataGridView：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 授業料（単位あたり）単位制チェック
    ''' </summary>
    ''' <param name="strCreditFlg">単位制設定</param>
    ''' <param name="drRow">DataRow</param>
    ''' <param name="strColumnName">カラム名</param>
    ''' <returns>授業料（単位あたり）</returns>
    ''' <remarks></remarks>
    Private Function CheckTannisei(strCreditFlg As String, drRow As DataRow, strColumnName As String) As String

        ' Stays empty unless the flag is "1".
        Dim strRValue As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CheckTannisei：開始")

            '単位制の場合、金額を表示する
            If strCreditFlg = "1" Then
                ' Reads the named column only for credit-system rows. For example, flag "0"
                ' returns "" without reading the column, so the column need not exist in that
                ' case.
                strRValue = drRow(strColumnName).ToString()
            End If

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CheckTannisei：終了")

        End Try

        Return strRValue

    End Function

    ''' <summary>
    ''' データグリッドの単位制の列データをセット
    ''' </summary>
    ''' <param name="strCreditFlg"></param>
    ''' <returns>セットデータ</returns>
    ''' <remarks></remarks>
    Private Function geColumnTannisei(strCreditFlg As String) As String

        ' Empty unless CheckSetValue accepts the flag and it equals "1".
        Dim strRValue As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]geColumnTannisei：開始")

            '単位制がNULLではない場合
            If CheckSetValue(strCreditFlg) Then
                '単位制に設定されている場合
                If strCreditFlg = "1" Then
                    '単位制を設定
                    strRValue = "単位制"
                End If
            End If

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]geColumnTannisei：終了")

        End Try

        Return strRValue

    End Function


    ''' <summary>
    ''' 支給台帳情報取得SQL作成(Base)
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base() As String

        Dim strSQL As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Base：開始")

            'SQL文の生成
            Dim sb As New StringBuilder
            ' Selects every base column plus the ROW_ID and STATUS aliases that InitMakeTable
            ' added to the DataTable.
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_JKSDAITYO_BASE.* ")
            sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("     ,'0' AS STATUS ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            ' The inner join on STATE means a base row appears only if it has a state row for the
            ' processing year. Two state rows for the same ID and year would list that person
            ' twice.
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_JKSDAITYO_STATE ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sb.AppendLine("WHERE ")
            ' The year is inserted as text, so TARGET_YEAR is compared against a quoted value.
            sb.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & _intShoriNendo & "' ")

            '指定された検索条件は追加する
            If Not String.IsNullOrEmpty(Me.txtCertificationId.Text) Then
                ' The certification ID is a prefix match with only a trailing wildcard, while name
                ' and kana below match anywhere in the value.
                sb.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
            End If

            ' The code is read from the Tag list at the selected index. An empty string there adds
            ' no status condition.
            If Not String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) Then
                sb.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
            End If

            If Not String.IsNullOrEmpty(Me.txtName.Text) Then
                ' The name filter has wildcards on both sides, so any substring matches; the text
                ' passes through clsDBCommon.RpKg first.
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
            End If

            If Not String.IsNullOrEmpty(Me.txtNameKana.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
            End If

            ' Ordering by ID gives the grid and the CSV a stable order.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Base：終了")

        End Try

        Return strSQL

    End Function
    ''' <summary>
    ''' 支給台帳検索用SQL作成(Detail)
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Detail() As String

        Dim strSQL As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Detail：開始")

            'SQL文の生成
            Dim sb As New StringBuilder
            ' Returns the detail columns, with ROW_ID taken from the base row's ROWID rather than
            ' from the detail table.
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_JKSDAITYO_STATE ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            ' The join is written as LEFT JOIN, but the WHERE condition on
            ' T_JKSDAITYO_DETAIL.TARGET_YEAR drops base rows with no detail row for the year.
            ' setDataGridView shows blank months for those people.
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("     T_JKSDAITYO_DETAIL ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & _intShoriNendo & "' ")
            ' Limits detail rows to the processing year, which is why setDataGridView can use the
            ' first match without checking the year.
            sb.AppendLine("AND  T_JKSDAITYO_DETAIL.TARGET_YEAR ='" & _intShoriNendo & "' ")

            '指定された検索条件は追加する
            If Not String.IsNullOrEmpty(Me.txtCertificationId.Text) Then
                ' The filters repeat the Base query, so the detail rows belong to the same people
                ' as the base rows.
                sb.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
            End If

            If Not String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) Then
                sb.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
            End If

            If Not String.IsNullOrEmpty(Me.txtName.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
            End If

            If Not String.IsNullOrEmpty(Me.txtNameKana.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
            End If

            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Detail：終了")

        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' 支給台帳検索用SQL作成(Teishi)
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Teishi() As String

        Dim strSQL As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Teishi：開始")

            'SQL文の生成
            Dim sb As New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_JKSDAITYO_STATE ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            ' Stop rows are matched on both ID and year against a state row, so each year that has
            ' a state row brings back its stop rows.
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_JKSDAITYO_TEISHI ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            sb.AppendLine("     AND T_JKSDAITYO_STATE.TARGET_YEAR = T_JKSDAITYO_TEISHI.TARGET_YEAR ")
            sb.AppendLine("WHERE ")
            ' A constant true condition lets every optional filter below start with AND, whether
            ' or not any came before it.
            sb.AppendLine("     1=1 ")

            '指定された検索条件は追加する
            If Not String.IsNullOrEmpty(Me.txtCertificationId.Text) Then
                sb.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
            End If

            ' Same status filter as the other queries, so the stop-period data covers the same
            ' people.
            If Not String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) Then
                sb.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
            End If

            If Not String.IsNullOrEmpty(Me.txtName.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
            End If

            If Not String.IsNullOrEmpty(Me.txtNameKana.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
            End If

            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_Teishi：終了")

        End Try

        Return strSQL

    End Function


    ''' <summary>
    ''' 支給台帳検索用SQL作成(State)
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State() As String

        Dim strSQL As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_State：開始")

            'SQL文の生成
            Dim sb As New StringBuilder
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_JKSDAITYO_STATE.* ")
            ' ROW_ID is again the base row's ROWID, shared by all of that person's state rows.
            sb.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_JKSDAITYO_STATE ")
            sb.AppendLine("ON ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sb.AppendLine("WHERE ")
            ' There is no year condition here, so state rows for every year come back.
            ' setDataGridView picks the processing year with its own Select.
            sb.AppendLine("     1=1 ")

            '指定された検索条件は追加する
            If Not String.IsNullOrEmpty(Me.txtCertificationId.Text) Then
                sb.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
            End If

            ' Keeps the state rows aligned with the base rows, which the unchecked index 0 in
            ' setDataGridView depends on.
            If Not String.IsNullOrEmpty(Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex)) Then
                sb.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(Me.cmbStatus.SelectedIndex) & "')")
            End If

            If Not String.IsNullOrEmpty(Me.txtName.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
            End If

            If Not String.IsNullOrEmpty(Me.txtNameKana.Text) Then
                sb.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
            End If

            ' Sorted by ID like the other three queries; setDataGridView does not depend on the
            ' order because it selects by ID.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            strSQL = sb.ToString()

        Catch ex As Exception
            Throw ex

        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRSS060001][支給者台帳検索]CreateSQL_SelectJksDaityo_State：終了")

        End Try

        Return strSQL

    End Function

#End Region

End Class
