Option Explicit On

''' <summary>
''' 受給者情報変更申請(単位制)。表示で単位制の受給者を一覧にし、行の「編集」で詳細画面（frmSCMD020002）、
''' 「単位」で単位情報の画面（frmSCMD020003、限度額見直しの行だけ）を開いて変更届を入力する。
''' 確定（DB更新と県へ渡すCSVの出力）は期間制の画面（frmSCMD010001）と共通の処理で行う。
''' </summary>
Public Class frmSCMD020001

#Region "定数定義"
    Private Const FRM_ID As String = "frmSCMD020001"                            'フォームＩＤ
    Private Const FRM_NAME As String = "受給者情報変更申請(単位制)"              'フォーム名

    Private Const C_CATEGORY_COURSE As String = "課程"                          '課程
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"                 '申請区分
    Private Const C_CATEGORY_STATUS As String = "ステータス"                    'ステータス

    ''' <summary>
    ''' 単位制フラグ（単位制）
    ''' </summary>
    Private Const C_CREDIT_FLAG As String = "1"
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Working data with the tables T_SHINSEIINFO and T_JKSDAITYO_BASE. The same DataSet object
    ''' goes to the detail and unit screens and to DecideData. setDataGridView rereads it after each
    ''' of those screens closes.
    ''' </summary>
    Private g_dstData As DataSet                                            'データセット
    ''' <summary>
    ''' Replaced by a fresh Copy() each time g_dstData is reloaded. It therefore holds the values
    ''' from the last load, not the user's later edits, and is passed alongside g_dstData to the
    ''' child screens and DecideData.
    ''' </summary>
    Private g_dstCopy As DataSet                                            'データセット（表示時の値）
    ''' <summary>
    ''' Becomes eDisp only when a search returns rows. It is also passed to both child screens.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault                  '表示モード
    ''' <summary>
    ''' Read once when the form object is created, before Load runs. Every search and decide uses
    ''' this same path.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()       '学校DBファイル

    Private Enum enDispMode
        eDefault = 0
        eDisp = 1
    End Enum
#End Region

#Region "イベント"

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    Private Sub frmSCMD020001_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The order matters here. DispList calls g_dstData.Clear(), which needs the DataSet that
        ' MakeDataSet creates below, so Load must finish before any search.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD020001_Load：開始", Nothing)

            '初期処理
            subInit()

            '表示モードの設定
            g_intDispMode = enDispMode.eDefault
            ' The decide button stays hidden until a search finds rows.
            setDisplayMode(g_intDispMode)

            '一覧の初期設定
            clsCommon.dgvInitialize(dgvList, 1)
            clsCommon.sysInitialize(Me)

            'データセットの作成
            g_dstData = frmSCMD010001.MakeDataSet(g_strSchoolFile, C_CREDIT_FLAG)
            ' A copy exists from the start, so g_dstCopy is never Nothing when a child screen
            ' opens.
            g_dstCopy = g_dstData.Copy()

        Catch ex As Exception
            ' The error is reported, and the form still opens in whatever state it reached.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD020001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示ボタン押下
    ''' </summary>
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：開始", Nothing)
            ' The progress display starts before the question. Finally hides it again whether the
            ' user chooses OK or Cancel.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「表示しますか？」
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                DispList()
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 確定ボタン押下
    ''' </summary>
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click
        ' The checks run in order: confirmation, then at least one change entered, then no blocked
        ' rows. Only after all three does DecideData write anything.
        Dim intCount As Integer = 0
        Dim strErrId As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「確定しますか？」
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
                ' Exit Sub inside Try still runs Finally, so the progress display is hidden.
                Exit Sub
            End If

            '変更届が入力されていない場合
            If frmSCMD010001.CountDecideRows(g_dstData) = 0 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            '詳細画面・単位情報の画面で確認を求めた行（ステータス 2, 4）は確定しない
            strErrId = frmSCMD010001.GetDecideErrorId(g_dstData)
            ' An empty result means no row is blocked. Otherwise the returned ID is inserted into
            ' MSG_005 so the user can find the row.
            If strErrId <> "" Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", strErrId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            'DB更新・CSV出力
            intCount = frmSCMD010001.DecideData(g_strSchoolFile, g_dstData, g_dstCopy, C_CREDIT_FLAG, dtpApplyDay.Value.Date)

            ' intCount is the number DecideData returned. It was given dtpApplyDay.Value.Date, so
            ' only the day, not the time, is passed as the apply date.
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", CStr(intCount), "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            '確定後の一覧を表示
            DispList()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Cancel is the default button, so pressing Enter keeps the form open.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

        '「画面を閉じますか？」
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' 一覧の「編集」「単位」押下：詳細画面・単位情報の画面を開く
    ''' </summary>
    Private Sub dgvList_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellContentClick
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dgvList_CellContentClick：開始", Nothing)

            ' 一覧の行は T_SHINSEIINFO の行と同じ順なので、行番号をそのまま各画面に渡す
            If (e.ColumnIndex = 0 OrElse e.ColumnIndex = 1) AndAlso e.RowIndex >= 0 Then
                ' setDataGridView adds exactly one grid row per T_SHINSEIINFO row, in table order.
                ' That is what keeps e.RowIndex valid as a table index. The e.RowIndex >= 0 check
                ' excludes clicks on the header row.
                Dim drShinsei As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(e.RowIndex)

                '消滅申請中の受給者は変更できない（詳細画面の前後移動でも飛ばされる）
                If drShinsei("SHINSEI_APPLY_KUBUN").ToString = clsDefine.clsApplyKubun.SHIKAKU_SYOUMETSU Then
                    ' The blocked receiver's certification ID is inserted into MSG_008.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", drShinsei("CERTIFICATION_ID").ToString, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' Column 0 holds the text 編集 and column 1 holds 単位, matching the order used in
                ' setDataGridView's Rows.Add.
                If e.ColumnIndex = 0 Then
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                    ' The dialog gets the shared DataSet, the row index, the current mode and the
                    ' copy from the last load. ShowDialog blocks until it closes.
                    Dim frmEdit As New frmSCMD020002(g_dstData, e.RowIndex, g_intDispMode, g_dstCopy)
                    frmEdit.ShowDialog()
                    frmEdit.Dispose()
                    ' The grid is rebuilt after the dialog closes, so edited values and status
                    ' colours appear.
                    setDataGridView()
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                Else
                    '単位情報は限度額見直しの行だけ（単位情報の画面も限度額見直しの行の間を移動する）
                    If drShinsei("APPLY_KUBUN").ToString <> clsDefine.clsApplyKubun.JUGYORYO_HENKOU Then
                        ' Any other APPLY_KUBUN stops here with MSG_009, and the unit screen does
                        ' not open.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
                    Dim frmUnit As New frmSCMD020003(g_dstData, e.RowIndex, g_intDispMode, g_dstCopy)
                    frmUnit.ShowDialog()
                    frmUnit.Dispose()
                    setDataGridView()
                    clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
                End If
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' The cursor is reset on every exit path.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]dgvList_CellContentClick：終了", Nothing)
        End Try
    End Sub

#End Region

#Region "画面処理"

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    Private Sub subInit()
        ' Errors are rethrown rather than reported, so Load's handler shows them.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '最大化
            WindowState = FormWindowState.Maximized

            '処理対象年度と学校名称
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            ' These labels come from values held in clsDefine.
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            '申請日
            dtpApplyDay.Value = Today

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 一覧の検索・表示
    ''' </summary>
    Private Sub DispList()
        ' Both the grid and the DataSet are emptied first. DataSet.Clear keeps the tables but
        ' removes their rows, so nothing from an earlier search or decide remains.
        dgvList.Rows.Clear()
        g_dstData.Clear()

        ' The search refills the same DataSet object, filtered by the credit flag.
        frmSCMD010001.DataSearch(g_strSchoolFile, g_dstData, C_CREDIT_FLAG)
        ' 詳細画面は変更前の値をこのコピーから読む
        g_dstCopy = g_dstData.Copy()

        ' With no rows, MSG_002 is shown and the mode returns to eDefault, which hides the decide
        ' button again.
        If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
            clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            g_intDispMode = enDispMode.eDefault
        Else
            g_intDispMode = enDispMode.eDisp
        End If

        ' The grid is filled before the mode is applied, so the frozen column setting is applied
        ' to the grid after it has been filled.
        setDataGridView()
        setDisplayMode(g_intDispMode)
    End Sub

    ''' <summary>
    ''' 表示のコントロール
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)
        ' Modes other than the two enum values leave the button as it is.
        Select Case p_intDispMode
            Case enDispMode.eDefault
                btnDecide.Hide()
            Case enDispMode.eDisp
                btnDecide.Show()
        End Select
        ' 編集・単位ボタン・登録番号・申請区分を横スクロールで固定
        dgvList.Columns(3).Frozen = True
    End Sub

    ''' <summary>
    ''' データグリッド表示
    ''' </summary>
    Private Sub setDataGridView()
        ' Holds the T_JKSDAITYO_BASE row that matches the current application row.
        Dim drBase As DataRow
        Dim intRow As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            dgvList.Rows.Clear()
            ' Scroll bars are turned off while rows are added and restored after the loop. If an
            ' error is thrown mid-loop, they stay off.
            dgvList.ScrollBars = ScrollBars.None

            For Each drShinsei As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                ' Quotes are doubled for the Select filter, so an ID written A'1 becomes the
                ' filter CERTIFICATION_ID = 'A''1'. Taking (0) requires at least one base row per
                ' certification ID. If none matches, an exception is thrown and passed up through
                ' Throw ex.
                drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & drShinsei("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")(0)

                ' Column order: 0 edit, 1 unit, 2 ID, 3 application type, 4 certificate status, 5
                ' name, 6 kana, 7 course, 8 start month, 9 unit fee, 10 reduced fee, 11 remaining
                ' period, 12 note. Column 3 is the one frozen in setDisplayMode.
                dgvList.Rows.Add("編集" _
                    , "単位" _
                    , drBase("CERTIFICATION_ID").ToString _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, drShinsei("APPLY_KUBUN").ToString) _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drBase("CERTIFICATE_STATUS").ToString) _
                    , drBase("NAME").ToString _
                    , drBase("NAME_KANA").ToString _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drBase("COURSE").ToString) _
                    , clsCommon.cnvDateYearMonth(drShinsei("START_YM").ToString) _
                    , clsCommon.convArbchar(drBase("CREDIT_UNIT_FEES").ToString) _
                    , clsCommon.convArbchar(drBase("CREDIT_REDUCE_FEES").ToString) _
                    , drBase("ZANKIKAN").ToString _
                    , drShinsei("BIKOU").ToString)

                ' 詳細画面・単位情報の画面が設定したステータス（1:正常 2:変更届なし・要修正 4:要確認）で行の色を変える
                If Not IsDBNull(drBase("STATUS")) Then
                    ' Colour comes from STATUS on the base row, not on the application row. A null
                    ' STATUS leaves the default colour.
                    clsCommon.dgvChangeRowsColor(dgvList, intRow, CInt(drBase("STATUS")))
                End If
                ' intRow counts rows as they are added, so it always equals the index of the row
                ' just added.
                intRow += 1
            Next

            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            ' The error is passed to the calling handler, which reports it.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
