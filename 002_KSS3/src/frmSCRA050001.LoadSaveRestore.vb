' Code-behind for an income-status notification screen, covering form load and the close, print,
' store, restore and clear buttons. Load fills the report ID list and report parameter list, and
' btnPrint later passes both to the print dialog, so Load must run before printing. The handlers
' share g_intDispMode, g_dstData and dgvRegister: restore and clear reset the dataset and grid,
' then call setDisplayMode so the controls match the new mode. Each handler except close wraps its
' work in Try/Catch, routes errors to clsCommon.subException, and logs its end in Finally.
Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    '******************************************************************************
    '処理概要：フォームロード処理
    '引   数：sender,e  : padding
    '戻 り 値：なし
    '******************************************************************************
    Private Sub frmSCRA050001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If any step throws, the remaining steps are skipped, including filling the report lists
        ' and InitMakeTable, but the exception is handled and the form still opens.
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]frmSCRA050001_Load：開始", Nothing)

            '各種項目の初期化処理
            subInit()
            '画面モードを初期化(0:登録前)
            g_intDispMode = enDispMode.eDefault
            '表示モードの設定
            setDisplayMode(g_intDispMode)
            'データグリッドビューの初期化
            clsCommon.dgvInitialize(dgvRegister, 1)
            'システム日付の初期化
            clsCommon.sysInitialize(Me)

            ' A frozen DataGridView column also freezes every column to its left, so columns 0 to
            ' 5 stay visible during horizontal scrolling; the grid needs at least six columns
            ' after dgvInitialize.
            dgvRegister.Columns(5).Frozen = True

            '限度額情報取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            '帳票ID設定
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            ' The four report IDs are appended in the order 01 to 04 and go to the print form in
            ' that order.
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN))
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN))
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_04, clsDefine._strSchoolShu, C_REPORT_KBN))

            'レポートパラメータ
            g_arReportsParam.Add(clsDefine._strTDFKCode)                 '都道府県コード
            ' Each parameter's meaning comes from its position in the list: prefecture, school
            ' type, school, course, year, report category. Add appends, so a second call would add
            ' a second set.
            g_arReportsParam.Add(clsDefine._strSchoolShu)                '学校種コード
            g_arReportsParam.Add(clsDefine._strSchoolCode)               '学校コード
            g_arReportsParam.Add(clsDefine._strSchoolCource)             '課程コード
            g_arReportsParam.Add(0)                                      '作成年度
            g_arReportsParam.Add("04")                                   '帳票区分

            '内部テーブル定義の作成
            InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]frmSCRA050001_Load：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Button2 (Cancel) is the default, so pressing Enter on the prompt leaves the form open. This
    ''' handler has no Try, so errors here are not routed to subException.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        '開始ログ
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnClose_Click：開始", Nothing)

        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If

        '終了ログ
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnClose_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' Printing is allowed by default and is blocked only when the screen is in MOD mode.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Dim frmNew As frmCMFP010001
        Dim bln印刷可能 As Boolean = True
        Try
            '開始ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnPrint_Click：開始", Nothing)

            '待機カーソル表示(砂時計)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '帳票出力可能フラグを取得
            If g_intDispMode = C_DispMode.MOD Then
                'パラメータ上書き：帳票出力不可能（ロジックで判定済み）
                bln印刷可能 = False
            Else

            End If

            ' ShowDialog blocks until the print form closes, and the form is then disposed.
            frmNew = New frmCMFP010001(g_arReportID, g_arReportsParam, bln印刷可能)
            frmNew.ShowDialog()
            frmNew.Dispose()
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '待機カーソル解除
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            ''終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnPrint_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in order: confirm, then ChkWorkData, then InsertWorkData. A failed check or insert
    ''' shows no message here.
    ''' </summary>
    Private Sub btnStore_Click(sender As Object, e As EventArgs) Handles btnStore.Click
        '開始ログ
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnStore_Click：開始", Nothing)

            ' The progress indicator is shown before the confirmation prompt, so it stays visible
            ' while the user decides.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' Exit Sub still runs Finally, so the progress indicator is hidden and the end log
                ' is written.
                If ChkWorkData() = False Then Exit Sub 'チェック(中断)処理

                If InsertWorkData() = True Then
                    '保存完了メッセージの表示
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else

                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnStore_Click：終了", Nothing)
        End Try
    End Sub

    Private Sub btnRestore_Click(sender As Object, e As EventArgs) Handles btnRestore.Click
        '開始ログ
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnRestore_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '復元確認
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                ' The grid and dataset are emptied first so restored rows do not mix with earlier
                ' ones.
                dgvRegister.Rows.Clear()
                g_dstData.Clear()

                ' The mode is set before the search because WorkDataSearch receives it as an
                ' argument.
                g_intDispMode = C_DispMode.NEW

                WorkDataSearch(g_dstData, g_intDispMode)

                ' Tables(name) returns Nothing for an unknown table, and that would throw here.
                ' The T_SHINSEIINFO table must already exist in g_dstData.
                If g_dstData.Tables("T_SHINSEIINFO").Rows.Count = 0 Then
                    'レコードなし
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    '画面モードを更新
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    ' Exit Sub still runs Finally; the mode goes back to 0 and the display is
                    ' set to match it on this path.
                    Exit Sub
                End If

                'データグリッドビューの設定
                setDataGridView()
                '表示モードの設定
                setDisplayMode(g_intDispMode)
            Else

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnRestore_Click：終了", Nothing)
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        '開始ログ
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnClear_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            '確認メッセージの表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then


                'DataSourceを更新
                g_dstData.Clear()
                ' Clear removes rows but keeps the table definitions. AcceptChanges then discards
                ' pending change states, so no deleted rows remain to be saved.
                g_dstData.AcceptChanges()

                'データグリッドの明細部をクリア
                dgvRegister.Rows.Clear()

                '画面モードを更新(0:登録前)
                g_intDispMode = enDispMode.eDefault

                '表示モードの設定
                setDisplayMode(g_intDispMode)

                txtCertificationId.Clear()
                ' Choosing index 0 requires the combo box to have at least one item.
                cmbCertificateStatus.SelectedIndex = 0

                ' These buttons are hidden after setDisplayMode runs, so they end up hidden
                ' whatever that call sets for them.
                btnDelete.Hide()
                btnDecide.Hide()
                btnCsvOut.Hide()
            End If


        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA050001][収入状況届出]btnClear_Click：終了", Nothing)
        End Try

    End Sub

End Class
