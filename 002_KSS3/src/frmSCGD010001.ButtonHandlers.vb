' Runs the screen's button workflow. Load prepares report IDs, report parameters and the table
' set. Each button then asks for confirmation, clears or reloads the shared dataset g_dstData,
' sets g_iDispMode, and calls dispParts so the controls follow that mode. Restore reads saved work
' data through workDataSearch, Sum and Display both load through dataSearch in different modes,
' and Store writes the screen back through getDispData and then workDataInsert. Store, Restore,
' Sum and Display show the progress bar with subProgress and hide it in Finally, so it is hidden
' on every exit path, and each handler passes any exception to clsCommon.subException instead of
' letting it escape.
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <remarks></remarks>
    ''-----------------------------------------------------------------------------
    Private Sub frmSCGD010001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]frmSCGD010001_Load：開始", Nothing)

            '初期処理
            subInit()
            '表示モードを設定（0：新規登録）
            g_iDispMode = enDispMode.eDefault

            ' The mode is fixed to eDefault before the shared initialisation, and dispParts runs
            ' only after initMakeTable has built the tables, so the first control layout is the
            ' default one.
            Call clsCommon.sysInitialize(Me)

            'レポートID追加
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, "01"))
            ' Both report IDs are built the same way from their own constant, the school type
            ' value and the fixed "01" argument; only the constant differs.
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, "01"))
            'パラメータ追加
            g_arReportsParam.Add(clsDefine._strTDFKCode)
            g_arReportsParam.Add(clsDefine._strSchoolShu)
            g_arReportsParam.Add(clsDefine._strSchoolCode)
            g_arReportsParam.Add(clsDefine._strSchoolCource)
            ' A literal 0 follows the four code values, so five entries are appended to the
            ' parameter list in this fixed order.
            g_arReportsParam.Add(0)

            '認定テーブルへのデータセットを行う
            initMakeTable()
            '部品制御
            dispParts(g_iDispMode)
        Catch ex As Exception
            ' If an earlier step throws, initMakeTable and dispParts are skipped and the form is
            ' left in whatever state subException produces.
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]frmSCGD010001_Load：終了", Nothing)
        End Try
    End Sub

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 保存ボタンのクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    ''-----------------------------------------------------------------------------
    Private Sub btnStore_Click(sender As System.Object, e As System.EventArgs) Handles btnStore.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnStore_Click：開始", Nothing)
            'ボタンの活性を制御し、進捗バーを起動
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '保存確認メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                ' Leaving here still runs the Finally block, so subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) re-enables the
                ' buttons and stops the progress bar even when the user cancels.
                Exit Sub
            End If

            '入力判定
            If clsCommon.ContainsVbTabInTextControl(Me, False) OrElse clsCommon.ContainsVbTabInTextControl(Me.pnlKanendo, False) Then
                ' A tab character in a text control, on the form or separately in pnlKanendo,
                ' stops the save with no message from this handler, and Finally still hides the
                ' progress bar.
                Exit Sub
            End If

            ' Saving needs at least one row in T_JKSDAITYO_BASE; getDispData is called before
            ' workDataInsert, and both are skipped when the table is empty.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                'DB設定
                Call getDispData()
                'ワーク登録
                Call workDataInsert()
            Else
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_019", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ' The mode falls back to eDefault, but dispParts is not called on this path, so
                ' the controls keep their current state until another handler refreshes them.
                g_iDispMode = enDispMode.eDefault
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            'ボタンの活性を制御し、進捗バーを停止
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnStore_Click：終了", Nothing)
        End Try
    End Sub

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 復元ボタンのクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    ''-----------------------------------------------------------------------------
    Private Sub btnRestore_Click(sender As System.Object, e As System.EventArgs) Handles btnRestore.Click
        ' Result code from workDataSearch: 0 means the read succeeded, 6 shows MSG_021, and any
        ' other value ends the handler without a message.
        Dim iResult As Integer
        ' Holds the mode and is copied into g_iDispMode only when rows are found.
        Dim iDispMode As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnRestore_Click：開始", Nothing)
            'ボタンの活性を制御し、進捗バーを起動
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancelling exits before anything is cleared, and Finally still hides the progress
            ' bar.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '表示データクリア
            Call clearDispData()
            '学校年度クリア
            g_alCertification.Clear()

            ' The screen and g_alCertification are already cleared here, so a failed or empty read
            ' leaves an empty display.
            iResult = workDataSearch(g_dstData)
            If iResult = 0 Then
                iDispMode = enDispMode.eSearch
                ' For example, result 0 with zero T_KOJINKOUFUINFO rows shows MSG_005 and resets
                ' to eDefault; dispParts runs after both branches.
                If g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                    '表示モード設定
                    g_iDispMode = iDispMode
                    'DB設定
                    Call setDispData(g_iDispMode, True)
                Else
                    '対象データ無し
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    '表示モード設定
                    g_iDispMode = enDispMode.eDefault
                End If
                '部品制御
                dispParts(g_iDispMode)
            Else
                '保存データ取り込み処理の最大名称が学科名称を超えている場合
                If iResult = 6 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                ' Nonzero results leave before dispParts, so the controls keep their state from
                ' before the click even though the data was cleared; Finally still hides the
                ' progress bar.
                Exit Sub
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            'ボタンの活性を制御し、進捗バーを停止
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnRestore_Click：終了", Nothing)
        End Try
    End Sub

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' クリアボタンのクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    ''-----------------------------------------------------------------------------
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        ' Clear shows no progress bar, so its Finally only writes the end log.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnClear_Click：開始", Nothing)
            'クリア確認メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '表示データクリア
            '表示モードを設定（0：新規登録）
            g_iDispMode = enDispMode.eDefault
            ' The mode is set to eDefault before clearing, so the dispParts call below applies the
            ' default control layout.
            Call clearDispData()
            g_alCertification.Clear()

            'パーツ制御
            Call dispParts(Me.g_iDispMode)
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnClear_Click：終了", Nothing)
        End Try
    End Sub

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 集計ボタンのクリック処理
    ''' </summary>
    ''' <remarks>生徒情報の確定表示を行う</remarks>
    ''-----------------------------------------------------------------------------
    Private Sub btnSum_Click(sender As System.Object, e As System.EventArgs) Handles btnSum.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnSum_Click：開始", Nothing)
            'ボタンの活性を制御し、進捗バーを起動
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancelling exits before the display is cleared.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            '表示データクリア
            Call clearDispData()
            '学校年度クリア
            g_alCertification.Clear()

            ' ChkHenkouKoufu is checked after the clear, so when it fails the user sees an empty
            ' screen in default mode with MSG_017, and dataSearch is never reached.
            If ChkHenkouKoufu() = False Then
                '変更申請状態によるメッセージを表示する
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                '表示モード設定
                g_iDispMode = enDispMode.eDefault
                'パーツ制御
                Call dispParts(Me.g_iDispMode)
                Exit Sub
            End If

            ' Sum loads in eSearch mode, while Display uses eDisp and accepts a different pair of
            ' tables.
            Call dataSearch(g_dstData, enDispMode.eSearch)

            ' Both T_JKSDAITYO_BASE and T_JKSDAITYO_STATE must have rows; for example, 3 base rows
            ' with 0 state rows shows MSG_013 and returns to eDefault.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_JKSDAITYO_STATE").Rows.Count > 0 Then
                '表示モード設定
                g_iDispMode = enDispMode.eSearch
                'DB設定
                Call setDispData(Me.g_iDispMode, True)
            Else
                '対象データ無し
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                '表示モード設定
                g_iDispMode = enDispMode.eDefault
            End If
            'パーツ制御
            Call dispParts(Me.g_iDispMode)
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            'ボタンの活性を制御し、進捗バーを停止
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnSum_Click：終了", Nothing)
        End Try
    End Sub

    ''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 表示ボタンのクリック処理
    ''' </summary>
    ''' <remarks></remarks>
    ''-----------------------------------------------------------------------------
    Private Sub btnDisp_Click(sender As System.Object, e As System.EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnDisp_Click：開始", Nothing)
            'ボタンの活性を制御し、進捗バーを起動
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' As with the other confirmations, Cancel leaves the current display untouched.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '表示データクリア
            Call clearDispData()
            '学校年度クリア
            g_alCertification.Clear()

            '集計処理
            Call dataSearch(g_dstData, enDispMode.eDisp)
            ' Display needs rows in T_JKSDAITYO_BASE and T_KOJINKOUFUINFO instead of the state
            ' table that Sum checks; if either is empty, MSG_007 is shown and the mode returns to
            ' eDefault.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                '表示モード設定
                g_iDispMode = enDispMode.eDisp
                'DB設定
                Call setDispData(g_iDispMode, True)
            Else
                '対象データ無し
                clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                '表示モード設定
                g_iDispMode = enDispMode.eDefault
            End If

            'パーツ制御
            Call dispParts(Me.g_iDispMode)
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            'ボタンの活性を制御し、進捗バーを停止
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]btnDisp_Click：終了", Nothing)
        End Try
    End Sub
End Class
