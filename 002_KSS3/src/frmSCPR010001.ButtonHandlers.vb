' Event handlers for the 実績報告 form: loading, closing, printing, saving, restoring and summing.
' Load fills g_arReportID and g_arReportsParam, and the print handler later hands both lists to
' frmCMFP010001. Save, restore and sum share g_dstData and g_iDispMode: restore and sum clear the
' screen, query into g_dstData and switch the display mode, and save writes the current screen
' values back. Every handler logs its start and end and sends exceptions to subException, so no
' error leaves the handler. The three data handlers show the progress display and hide it again in
' Finally.
Imports KSS3.clsCommon
Imports KSS3.clsLogCommon
Imports KSS3.clsDefine
Imports KSS3.clsMsgCommon

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order matters: labels are initialised and the mode is set to eDefault before sysInitialize,
    ''' and the lists and tables are ready before DispParts draws the controls for that mode.
    ''' </summary>
    Private Sub frmSCPR010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frm As Form                 'フォーム

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]frmSCPR010001_Load：開始", Nothing)

            'ラベルの初期化
            SubInit()

            '明細の色
            g_iDispMode = enDispMode.eDefault

            'フォーム設定
            frm = Me

            '初期処理
            Call sysInitialize(frm)

            ' Both report IDs come from ConvReportId with the same school type and "01", so they
            ' differ only in the base constant passed in.
            g_arReportID.Add(ConvReportId(C_REPORT_ID_01, _strSchoolShu, "01")) '帳票ID(明細)
            g_arReportID.Add(ConvReportId(C_REPORT_ID_02, _strSchoolShu, "01")) '帳票ID(合計)
            ' btnFileOut_Click passes this list unchanged to the print dialog, so the order of
            ' these five entries is the order that dialog receives; the last entry is the literal
            ' 0, and nothing in this file changes it.
            g_arReportsParam.Add(_strTDFKCode)
            g_arReportsParam.Add(_strSchoolShu)
            g_arReportsParam.Add(_strSchoolCode)
            g_arReportsParam.Add(_strSchoolCource)
            g_arReportsParam.Add(0)
            InitMakeTable()
            'コントロールの表示
            Call DispParts(g_iDispMode)

        Catch ex As Exception
            'フォームの初期化
            frm = Me
            ' A failure anywhere above stops the remaining setup steps, is reported through
            ' subException and is not rethrown; the Finally block still writes the end log.
            Call subException(frm, ex)

        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]frmSCPR010001_Load：終了", Nothing)

        End Try

    End Sub

    '******************************************************************************
    ' 機能：終了ボタンをクリックした時
    '
    ' 引数：sender：Form自身
    '       e　　　：イベント
    '
    ' 備考：
    '******************************************************************************
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Dim frm As Form         'フォーム
        Dim sMsgid As String    'メッセージID
        Dim sBuff As String     'メッセージバッファ
        Dim sButton As String   'メッセージ時のボタン
        Dim sIcon As String     'メッセージ時のアイコン
        Dim dsRes As DialogResult

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnClose_Click：開始", Nothing)

            sMsgid = FRM_ID
            sBuff = GetMessage(sMsgid, "MSG_001", "", "", "")
            ' Button2 makes Cancel the default, so pressing Enter on the question does not close
            ' the form.
            dsRes = funcShowMsgQuestion(sBuff, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            ' Only an explicit OK closes; Cancel or dismissing the box leaves the form as it is.
            If dsRes = Windows.Forms.DialogResult.OK Then

                Close()

            End If

        Catch ex As Exception
            'フォームの初期化
            frm = Me
            Call subException(frm, ex)

        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnClose_Click：終了", Nothing)

        End Try

    End Sub

    '******************************************************************************
    ' 機能：印刷ボタンをクリックした時
    '
    ' 引数：sender：Form自身
    '       e　　　：イベント
    '
    ' 備考：
    '******************************************************************************
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click

        ' Starts as Nothing so that Finally can tell whether the dialog was ever created, for
        ' example when its constructor throws.
        Dim frm As frmCMFP010001 = Nothing
        Dim hstDispData As New Hashtable

        Try

            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnFileOut_Click：開始", Nothing)

            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)


            '印刷の場合
            frm = New frmCMFP010001(g_arReportID, g_arReportsParam, True)
            ' ShowDialog blocks until the print dialog closes, so the progress display stays up
            ' for the whole dialog and is hidden only in Finally.
            frm.ShowDialog()


        Catch ex As Exception
            'フォームの初期化

            subException(Me, ex)

        Finally
            'カーソル戻し
            Cursor.Current = Cursors.Default
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            If frm IsNot Nothing Then frm.Dispose()

            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnFileOut_Click：終了", Nothing)

        End Try

    End Sub

    '******************************************************************************
    ' 機能：保存ボタンをクリックした時
    '
    ' 引数：sender：Form自身
    '       e　　　：イベント
    '
    ' 備考：
    '******************************************************************************
    Private Sub btnStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStore.Click

        Dim sMsgid As String    'メッセージID
        Dim sBuff As String     'メッセージバッファ
        Dim sButton As String   'メッセージ時のボタン
        Dim sIcon As String     'メッセージ時のアイコン
        Dim dsRes As DialogResult

        Try

            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnStore_Click：開始", Nothing)

            'プログレスバー表示開始
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            sMsgid = FRM_ID
            sBuff = GetMessage(sMsgid, "MSG_002", "", "", "")
            ' The progress display was shown before this question, so it is already visible while
            ' the user decides.
            dsRes = funcShowMsgQuestion(sBuff, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            ' Saving runs only when T_JKSDAITYO_BASE in g_dstData has rows; getDispData copies the
            ' screen values first, so WorkDataInsert works from what is currently displayed.
            If dsRes = Windows.Forms.DialogResult.OK Then

                '帳票データが取得できた場合
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                    '画面情報を保持する
                    getDispData()
                    'データベース更新
                    Call WorkDataInsert()
                Else
                    '帳票データ無し

                    'メッセージを表示する
                    sMsgid = FRM_ID
                    sBuff = GetMessage(sMsgid, "MSG_021", "", "", "")
                    Call funcShowMsgWarning(sBuff, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The mode falls back to eDefault, but this handler does not call DispParts,
                    ' so the controls are not redrawn here.
                    g_iDispMode = enDispMode.eDefault
                End If
            End If


        Catch ex As Exception
            'フォームの初期化

            subException(Me, ex)

        Finally
            'プログレスバー表示終了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnStore_Click：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Restore asks for confirmation, clears the screen and g_alCertification, reloads saved work
    ''' data with WorkDataSearch, and shows it in eRestore mode.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click

        Dim frm As Form         'フォーム
        Dim sMsgid As String    'メッセージID
        Dim sBuff As String     'メッセージバッファ
        Dim sButton As String   'メッセージ時のボタン
        Dim sIcon As String     'メッセージ時のアイコン
        Dim dsRes As DialogResult
        Dim int_res As Integer

        Try

            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnRestore_Click：開始", Nothing)
            'フォーム設定
            frm = Me
            'プログレスバー表示開始
            subProgress(frm, clsCommon.C_PROGRESSBAR.ST_SHOW)

            sMsgid = FRM_ID
            sBuff = GetMessage(sMsgid, "MSG_004", "", "", "")
            dsRes = funcShowMsgQuestion(sBuff, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            If dsRes = Windows.Forms.DialogResult.OK Then
                '画面情報をクリアする 20151022
                ClearDispData()

                '証明書IDのリストを初期化
                g_alCertification.Clear()

                '一覧読込
                int_res = WorkDataSearch(g_dstData)

                ' Any non-zero result from WorkDataSearch skips both the mode change and
                ' DispParts, so the screen stays cleared and g_iDispMode keeps its previous value.
                If int_res = 0 Then

                    ' A successful search with no rows in T_KOJINKOUFUINFO counts as nothing to
                    ' restore: MSG_005 is shown and the mode returns to eDefault.
                    If g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                        '処理区分毎
                        g_iDispMode = enDispMode.eRestore
                        '明細部設定
                        setDispData(g_iDispMode, True)
                    Else
                        sMsgid = FRM_ID
                        sBuff = GetMessage(sMsgid, "MSG_005", "", "", "")
                        Call funcShowMsgWarning(sBuff, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        g_iDispMode = enDispMode.eDefault
                    End If

                    'コントロールの表示
                    Call DispParts(g_iDispMode)

                End If

            End If

        Catch ex As Exception
            'フォームの初期化

            subException(Me, ex)

        Finally
            'プログレスバー表示終了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnRestore_Click：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Sum asks for confirmation, clears the screen and the certificate list, runs DataSearch in
    ''' eSearch mode, and shows the result.
    ''' </summary>
    Private Sub btnSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSum.Click

        Dim sMsgid As String    'メッセージID
        Dim sBuff As String     'メッセージバッファ
        Dim sButton As String   'メッセージ時のボタン
        Dim sIcon As String     'メッセージ時のアイコン
        Dim dsRes As DialogResult
        Dim int_res As Integer

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnSum_Click：開始", Nothing)

            'プログレスバー表示開始
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            sMsgid = FRM_ID
            sBuff = GetMessage(sMsgid, "MSG_012", "", "", "")
            dsRes = funcShowMsgQuestion(sBuff, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            If dsRes = Windows.Forms.DialogResult.OK Then

                '画面情報をクリアする 20151022
                ClearDispData()

                '証明書IDのリストを初期化
                g_alCertification.Clear()

                '一覧読込
                int_res = DataSearch(g_dstData, enDispMode.eSearch)

                ' Result 0 shows the data in eSearch mode, and result 3 shows MSG_013 and resets
                ' to eDefault. Any other value leaves g_iDispMode unchanged, yet DispParts below
                ' still runs because it sits outside this check.
                If int_res = 0 Then

                    g_iDispMode = enDispMode.eSearch
                    '明細部設定
                    setDispData(g_iDispMode, True)
                ElseIf int_res = 3 Then

                    sMsgid = FRM_ID
                    sBuff = GetMessage(sMsgid, "MSG_013", "", "", "")
                    ' Result 3 is reported with an information box rather than a warning, unlike
                    ' the empty-result case in restore.
                    Call funcShowMsgInformation(sBuff, MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                End If

                'コントロールの表示
                Call DispParts(g_iDispMode)

            End If

        Catch ex As Exception
            'フォームの初期化

            subException(Me, ex)

        Finally
            'プログレスバー表示終了
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' This end log is written on every path, including a Cancel answer and exceptions
            ' caught above.
            WriteLog(enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]btnSum_Click：終了", Nothing)

        End Try

    End Sub
End Class
