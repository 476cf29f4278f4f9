''' <summary>申請・審査状況確認</summary>
Public Class frmSCSS030001

    ''' <summary>フォームコード</summary>
    Private Const FRM_ID As String = "frmSCSS030001"
    ''' <summary>フォーム名称</summary>
    Private Const FRM_NAME As String = "申請・審査状況確認"

    ''' <summary>コンボ　カテゴリ「処理区分」</summary>
    Private Const C_CATEGORY_SYORI_KBN As String = "変更届"
    ''' <summary>コンボ　カテゴリ「ステータス」</summary>
    Private Const C_CATEGORY_STATUS As String = "申請ステータス"

    ''' <summary>DataSet</summary>
    Private g_dstData As DataSet

    ''' <summary>データ処理DBファイル名</summary>
    Private g_strSchoolFile = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

#Region "イベント"

    ''' <summary>フォームロード時処理</summary>
    Private Sub frmSCSS030001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loading runs in a fixed order: subInit fills the combos, then clsCommon.sysInitialize
        ' runs, then InitMakeTable creates g_dstData. If subInit throws, the Catch skips
        ' InitMakeTable and g_dstData stays Nothing. Any failure is passed to
        ' clsCommon.subException, and the Finally still writes the end trace.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]frmSCSS030001_Load：開始", FRM_ID, FRM_NAME), Nothing)

            ' subInit has to run before any search. CreateSQL_SelectStateManage reads each combo's
            ' Tag list at SelectedIndex, and for cmbNendo that list is set up during this call
            ' through MakeComboNendo.
            subInit()
            clsCommon.sysInitialize(Me)

            ' This builds the DataSet that btnSearch_Click and btnClear_Click clear and refill, so
            ' it must exist before those buttons are used.
            InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]frmSCSS030001_Load：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>閉じるボタンクリック時処理</summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' The form closes only when the user answers OK. Button2 is the default answer, which
            ' is Cancel for OKCancel, so pressing Enter keeps the form open.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：開始", FRM_ID, FRM_NAME), Nothing)

            '■■■終了確認メッセージを表示する■■■
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                '■■■フォームを閉じる■■■
                Me.Close()
            End If
        Catch ex As Exception
            '▼▼▼例外エラー処理▼▼▼
            clsCommon.subException(Me, ex)
            '▲▲▲例外エラー処理▲▲▲
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClose_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>検索ボタンクリック時処理</summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnSearch_Click：開始", FRM_ID, FRM_NAME), Nothing)

            ' The progress indicator is shown before the confirmation dialog. The matching ST_HIDE
            ' in Finally runs even if the user cancels here.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '■■■検索確認メッセージを表示する■■■
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '■■■データグリクリア■■■
                dgvList.Rows.Clear()

                '■■■クリア■■■
                g_dstData.Clear()
                ' After Clear and AcceptChanges the table has no rows and no pending row states.
                ' Without this, Fill in DataSearch would add the new hits to the rows left from
                ' the previous search.
                g_dstData.AcceptChanges()
                '■■■データ検索■■■
                DataSearch(g_dstData)

                ' The count comes from the table that DataSearch just filled. When it is zero,
                ' MSG_003 is shown and the grid stays empty because it was cleared above.
                If g_dstData.Tables("T_STATE_MANAGE").Rows.Count > 0 Then
                    '■■■データグリに表示する■■■
                    setDataGridView()
                Else
                    '■■■該当するデータがない場合■■■
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If

        Catch ex As Exception
            '▼▼▼例外エラー処理▼▼▼
            clsCommon.subException(Me, ex)
            '▲▲▲例外エラー処理▲▲▲
        Finally
            ' This pairs with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) at the start, so the progress state is reset on
            ' cancel and on exceptions too.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnSearch_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>クリアボタンクリック時処理</summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClear_Click：開始", FRM_ID, FRM_NAME), Nothing)

            ' The progress indicator is shown before the clear is confirmed; the Finally hides it
            ' again.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '■■■クリア確認メッセージを表示する■■■
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '■■■クリア■■■
                g_dstData.Clear()
                ' The DataSet is emptied here as well, so the grid, the data and the filters all
                ' return to their starting state together.
                g_dstData.AcceptChanges()
                dgvList.Rows.Clear()

                ' Index 0 of cmbNendo is the blank entry added by MakeComboNendo. Its Tag value ""
                ' makes CreateSQL_SelectStateManage leave out the year condition.
                cmbNendo.SelectedIndex = 0
                cmbSyoriKbn.SelectedIndex = 0
                cmbStatus.SelectedIndex = 0

            End If

        Catch ex As Exception
            '▼▼▼例外エラー処理▼▼▼
            clsCommon.subException(Me, ex)
            '▲▲▲例外エラー処理▲▲▲
        Finally
            ' This pairs with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) above and runs whether or not the clear was
            ' confirmed.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnClear_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>CSV出力ボタンクリック時処理</summary>
    Private Sub btnCsvOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvOut.Click
        ' These are declared outside the Try so the whole handler shares them.
        ' strCsvYYYYFolderName is passed to clsCsvCommon.funcMakeCSVFileName and then used as the
        ' prefix of the file name.
        Dim strCsvYYYYFolderName As String = Nothing
        Dim strCsvFile As String = Nothing
        Dim strCsvPath As String = Nothing

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnCsvOut_Click：開始", FRM_ID, FRM_NAME), Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The check uses the grid, not g_dstData, so only what is on screen can be exported.
            ' After a clear, or a search with no hits, MSG_007 is shown instead.
            If dgvList.Rows.Count > 0 Then
                '■■■データが存在したなら■■■

                '■■■CSV出力確認メッセージを表示する■■■
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                    '■■■CSVファイル名を設定する■■■
                    clsCsvCommon.funcMakeCSVFileName(strCsvYYYYFolderName)
                    ' For example, if the prefix is P, the file becomes
                    ' P_search-ShinseiShinsaJokyo.csv inside the 00_学校情報 subfolder of
                    ' clsDefine._strConfCsvOutFolder.
                    strCsvFile = strCsvYYYYFolderName & "_search-ShinseiShinsaJokyo.csv"

                    '■■■CSVファイル出力先フォルダー名を設定する■■■
                    strCsvPath = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報")
                    strCsvPath = System.IO.Path.Combine(strCsvPath, strCsvFile)

                    '■■■CSVファイル出力■■■
                    clsCsvCommon.OutputCsvFromDataGridView(strCsvPath, dgvList, True, False)

                    '■■■CSV出力完了メッセージを表示する■■■
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                End If
            Else
                '■■■データがない場合■■■
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            '▼▼▼例外エラー処理▼▼▼
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Hand, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            ' The export-specific error MSG_006 is shown first, and then the exception goes to the
            ' common handler.
            clsCommon.subException(Me, ex)
            '▲▲▲例外エラー処理▲▲▲
        Finally
            ' This pairs with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) above and runs after export, cancel or failure.
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]btnCsvOut_Click：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

#End Region

#Region "メソッド"

    ''' <summary>フォーム初期化</summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：開始", FRM_ID, FRM_NAME), Nothing)

            ' The window opens maximized on every load.
            Me.WindowState = FormWindowState.Maximized

            '■■■Datagridview設定■■■
            clsCommon.dgvInitialize(dgvList, 1)

            '■■■学校情報設定■■■
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '■■■コンボボックス設定■■■
            clsCommon.MakeComboCodeMaster(cmbSyoriKbn, C_CATEGORY_SYORI_KBN, True)
            ' Both combos are filled from the code master, one per category constant. The same
            ' categories are used again in setDataGridView to turn stored codes into display
            ' names.
            clsCommon.MakeComboCodeMaster(cmbStatus, C_CATEGORY_STATUS, True)

            MakeComboNendo(cmbNendo)

            ' Status code "2" is removed from both the visible Items and the parallel Tag
            ' ArrayList. The two lists must stay aligned index by index, because the SQL builder
            ' reads Tag(SelectedIndex). For example, if entry 2 is code "2", removing it from both
            ' lists moves the next entry to index 2 in each.
            cmbStatus.Items.Remove(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, "2"))
            CType(cmbStatus.Tag, System.Collections.ArrayList).Remove("2")

            ' Setting SelectedIndex to 0 needs at least one item in each combo. cmbNendo always
            ' has one, the blank entry.
            cmbNendo.SelectedIndex = 0
            cmbSyoriKbn.SelectedIndex = 0
            cmbStatus.SelectedIndex = 0

        Catch ex As Exception
            ' The exception is rethrown so the Load handler's Catch reports it.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]subInit：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>データ保持用のテーブルを作成する</summary>
    Private Sub InitMakeTable()
        Dim dtTmpData As DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]InitMakeTable：開始", FRM_ID, FRM_NAME), Nothing)

            ' A new DataSet is created on each call. It is the one shared by search, clear and
            ' display.
            g_dstData = New DataSet

            '■■申請状況管理テーブル■■
            dtTmpData = clsCommon.funcGetDBTableSchema(Me.g_strSchoolFile, "T_STATE_MANAGE")
            ' The rest of the form looks this table up by the name T_STATE_MANAGE, so the schema
            ' table returned must carry that name.
            g_dstData.Tables.Add(dtTmpData)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]InitMakeTable：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>データを検索する</summary>
    ''' <param name="p_dstData">検索データ返却</param>
    Private Sub DataSearch(ByRef p_dstData As DataSet)
        ' The Using block disposes clsDB after the Finally has closed it. g_strSchoolFile is built
        ' from the conf DB folder plus the TDFK code, school type and school code, so values 13, A
        ' and 001 give 13A001.db in that folder.
        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]DataSearch：開始", FRM_ID, FRM_NAME), Nothing)

                ' Fill reads the combo selections at this moment, because
                ' CreateSQL_SelectStateManage is evaluated as the argument.
                clsDB.Open(g_strSchoolFile)

                '■■申請相談状況管理情報取得■■
                clsDB.Fill(CreateSQL_SelectStateManage, p_dstData.Tables("T_STATE_MANAGE"))

            Catch ex As Exception
                Throw ex
            Finally
                clsDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]DataSearch：終了", FRM_ID, FRM_NAME), Nothing)
            End Try
        End Using
    End Sub

    ''' <summary>コントロールに内容を表示する</summary>
    Private Sub setDataGridView()
        Dim intCnt As Integer
        Dim dtTmp As DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setDataGridView：開始", FRM_ID, FRM_NAME), Nothing)

            dgvList.Rows.Clear()
            ' Scroll bars are turned off while the rows are added and set back to Both after the
            ' loop.
            dgvList.ScrollBars = ScrollBars.None

            '■■申請状況テーブル■■
            dtTmp = g_dstData.Tables("T_STATE_MANAGE")

            ' An empty table leaves the loop body unrun. Each row adds nine values, and their
            ' order must match the grid's columns.
            For intCnt = 0 To (dtTmp.Rows.Count - 1)
                dgvList.Rows.Add( _
                    clsWarekiCommon.str2YyWareki(dtTmp.Rows(intCnt)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo), _
                    dtTmp.Rows(intCnt)("CREATE_DATE").ToString, _
                    dtTmp.Rows(intCnt)("UPDATE_DATE").ToString, _
                    dtTmp.Rows(intCnt)("SERIAL_NUMBER").ToString, _
                    clsCommon.ConvCodeMaster(C_CATEGORY_SYORI_KBN, Trim(dtTmp.Rows(intCnt)("SYORI_KBN").ToString)), _
                    clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, Trim(dtTmp.Rows(intCnt)("STATUS").ToString)), _
                    dtTmp.Rows(intCnt)("MODIFY_TIMES").ToString(), _
                    dtTmp.Rows(intCnt)("SHINSEI_CSV_FILE_NAME").ToString(), _
                    dtTmp.Rows(intCnt)("SHINSA_CSV_FILE_NAME").ToString())
            Next

            dgvList.ScrollBars = ScrollBars.Both

            dtTmp = Nothing

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]setDataGridView：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Sub

    ''' <summary>コンボボックスを設定する（年度）</summary>
    ''' <param name="cmbBoxObj">年度コンボボックス</param>
    ''' <returns>年度リスト</returns>
    Private Function MakeComboNendo(ByRef cmbBoxObj As Object) As ArrayList
        ' objList becomes the combo's Tag. It holds raw TARGET_YEAR values in the same order as
        ' the displayed Items.
        Dim objList As New ArrayList
        Dim dtComboList As DataTable
        Dim inti As Integer

        Using clsDB As New clsDBCommon
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]MakeComboNendo：開始", FRM_ID, FRM_NAME), Nothing)

                'コンボボックスに項目を追加
                cmbBoxObj.Items.Add(String.Empty)
                ' The blank item and the "" entry at index 0 keep Items and Tag aligned. Choosing
                ' this item means no year filter.
                objList.Add("")

                dtComboList = New DataTable

                clsDB.Open(g_strSchoolFile)

                ' The query returns each TARGET_YEAR of this school and course once, in ascending
                ' order.
                clsDB.Fill(CreateSQL_SelDistinctNendo_StateManage(), dtComboList)

                If dtComboList.Rows.Count > 0 Then
                    For inti = 0 To dtComboList.Rows.Count - 1
                        ' The combo shows the Japanese-era form of the year, while objList keeps
                        ' the raw TARGET_YEAR text used in the search condition.
                        cmbBoxObj.Items.Add(clsWarekiCommon.str2YyWareki(dtComboList(inti)("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e03GanYaerDo))
                        objList.Add(dtComboList(inti)("TARGET_YEAR").ToString)
                    Next
                End If
                ' Tag is set even when no years were found, leaving a one-entry list holding only
                ' "". subInit does not use the returned list.
                cmbBoxObj.Tag = objList

                dtComboList.Clear()
                dtComboList = Nothing

                ' Finally still runs after this Return, so the database is closed in every case.
                Return objList

            Catch ex As Exception
                Throw ex
            Finally
                clsDB.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]MakeComboNendo：終了", FRM_ID, FRM_NAME), Nothing)
            End Try
        End Using
    End Function

    ''' <summary>SQL(申請状況管理)</summary>
    ''' <remarks>
    ''' ※重複なし年度データを取得する
    ''' </remarks>
    Private Function CreateSQL_SelDistinctNendo_StateManage() As String
        ' Both SQL builders share the same WHERE conditions on prefecture, school type, school and
        ' course. Each embedded value has single quotes doubled, as SQL string literals require.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelDistinctNendo_StateManage：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New Text.StringBuilder

            sb.AppendLine("SELECT DISTINCT")
            sb.AppendLine("     TARGET_YEAR ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_STATE_MANAGE ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("     TDFK_ID ='" & Replace(clsDefine._strTDFKCode, "'", "''") & "' ")
            sb.AppendLine("     AND SCHOOL_SYU ='" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            sb.AppendLine("     AND SCHOOL_ID ='" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            sb.AppendLine("     AND COURSE ='" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     TARGET_YEAR ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelDistinctNendo_StateManage：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Function

    ''' <summary>SQL(申請状況管理)</summary>
    ''' <remarks>
    ''' ※検索条件に一致するデータを取得する
    ''' </remarks>
    Private Function CreateSQL_SelectStateManage() As String
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectStateManage：開始", FRM_ID, FRM_NAME), Nothing)

            Dim sb As New Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("     * ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_STATE_MANAGE ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("     TDFK_ID ='" & Replace(clsDefine._strTDFKCode, "'", "''") & "' ")
            sb.AppendLine("     AND SCHOOL_SYU ='" & Replace(clsDefine._strSchoolShu, "'", "''") & "' ")
            sb.AppendLine("     AND SCHOOL_ID ='" & Replace(clsDefine._strSchoolCode, "'", "''") & "' ")
            sb.AppendLine("     AND COURSE ='" & Replace(clsDefine._strSchoolCource, "'", "''") & "' ")
            ' A condition is added only when the Tag entry at SelectedIndex is not empty. For
            ' example, with cmbNendo.Tag holding "", A and B and index 2 selected, the query gets
            ' TARGET_YEAR = 'B'. Tag is indexed late-bound here.
            If String.IsNullOrEmpty(cmbNendo.Tag(cmbNendo.SelectedIndex)) = False Then
                sb.AppendLine("AND (TARGET_YEAR = '" & Replace(CStr(cmbNendo.Tag(cmbNendo.SelectedIndex)), "'", "''") & "')")
            End If
            If String.IsNullOrEmpty(cmbSyoriKbn.Tag(cmbSyoriKbn.SelectedIndex)) = False Then
                ' Trim on the column lets padded stored values match the code held in the combo's
                ' Tag.
                sb.AppendLine("AND (Trim(SYORI_KBN) = '" & Replace(CStr(cmbSyoriKbn.Tag(cmbSyoriKbn.SelectedIndex)), "'", "''") & "')")
            End If
            If String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                ' Status "2" cannot be chosen here because subInit removed it. Rows with that
                ' status are still returned when the status filter is blank.
                sb.AppendLine("AND (Trim(STATUS) = '" & Replace(CStr(cmbStatus.Tag(cmbStatus.SelectedIndex)), "'", "''") & "')")
            End If

            ' Sorting by SERIAL_NUMBER fixes the row order in both the grid and the CSV.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     SERIAL_NUMBER ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, String.Format("[{0}][{1}]CreateSQL_SelectStateManage：終了", FRM_ID, FRM_NAME), Nothing)
        End Try
    End Function

#End Region

End Class
