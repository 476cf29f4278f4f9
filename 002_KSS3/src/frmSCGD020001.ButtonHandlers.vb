' Event handlers for the form's load, close, file output, first-stage save and screen restore
' actions. Load fills the shared lists g_arReportID and g_arReportsParam, which btnFileOut later
' passes to frmCMFP010001. Save and restore work on the shared DataSet g_dstData. Handlers set
' g_iDispMode, and dispParts uses it to decide which parts can be used. Each handler logs its
' start and end, sends exceptions to clsCommon.subException, and hides any progress indicator it
' showed in its Finally block.
Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports

Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region "イベント"

    ' *********************************************************************************
    '　機能：フォームLOAD時処理
    '　引数：なし
    '　戻値：なし
    ' *********************************************************************************
    Private Sub frmSCGD020001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during setup goes to subException and stops the remaining steps, so later
        ' lists or tables may stay unfilled.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]frmSCGD020001_Load：開始", Nothing)

            Call subInit()

            ' Loading always starts in default mode, and dispParts at the end of this handler
            ' applies that mode to the controls.
            g_iDispMode = enDispMode.eDefault

            ''コントロールEnable設定
            Call clsCommon.sysInitialize(Me)

            'レポートID設定
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, "01"))
            ' Both report IDs are built from the current school type and the same "01" suffix, so
            ' they differ only by their base constant.
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, "01"))
            '都道府県・学校種・学校コード・学校コース・枚数
            g_arReportsParam.Add(clsDefine._strTDFKCode)
            g_arReportsParam.Add(clsDefine._strSchoolShu)
            g_arReportsParam.Add(clsDefine._strSchoolCode)
            g_arReportsParam.Add(clsDefine._strSchoolCource)
            ' The parameter order follows the comment above: prefecture, school type, school code,
            ' course, then a count that starts at 0. frmCMFP010001 receives the list in this
            ' order.
            g_arReportsParam.Add(0)

            'データテーブル作成
            Call initMakeTable()
            'パーツの利用可否制御
            dispParts(g_iDispMode)
        Catch ex As Exception
            ' 例外処理
            clsCommon.subException(Me, ex)
        Finally
            ' Because this line is in Finally, the end of the handler is logged on both normal and
            ' exception paths.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]frmSCGD020001_Load：終了", Nothing)
        End Try
    End Sub

    ' *********************************************************************************
    '　機能：閉じるボタン押下時処理
    '　引数：なし
    '　戻値：なし
    ' *********************************************************************************
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' The form closes only when the user confirms with OK. Cancel is the default button, so
        ' pressing Enter keeps the form open.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnClose_Click：開始", Nothing)

            ' 終了メッセージ表示
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK) Then
                'フォームクローズ
                Me.Close()
            End If
        Catch ex As Exception
            ' 例外処理
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnClose_Click：終了", Nothing)
        End Try
    End Sub

    ' *********************************************************************************
    '　機能：ファイル出力ボタン押下時処理
    '　引数：なし
    '　戻値：なし
    ' *********************************************************************************
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click

        Dim hashOption As New Hashtable       'オプション設定 
        Dim frm As frmCMFP010001 = Nothing   'ファイル出力指定画面クラス

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnFileOut_Click：開始", Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The report IDs and parameters built at load are passed through unchanged, and the
            ' dialog blocks until the user closes it.
            frm = New frmCMFP010001(g_arReportID, g_arReportsParam, True)
            frm.ShowDialog()

        Catch ex As Exception
            ' 例外処理
            clsCommon.subException(Me, ex)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' frm remains Nothing if the constructor throws, and this check prevents Dispose from
            ' being called on Nothing in that case.
            If frm IsNot Nothing Then frm.Dispose()
            ' Paired with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) above. Because it is in Finally, it runs on every
            ' path out of the handler.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub

    ' *********************************************************************************
    '　機能：１次登録保存ボタン押下時処理
    '　引数：なし
    '　戻値：なし
    ' *********************************************************************************
    Private Sub btnStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStore.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnStore_Click：開始", Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージ表示（登録処理を行ってもよいか？）
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK) Then
                ' エラーチェック処理
                If (clsCommon.ContainsVbTabInTextControl(Me, False) OrElse clsCommon.ContainsVbTabInTextControl(pnlKanendo, False)) Then
                    ' Leaving the handler here still runs Finally, so the progress indicator is
                    ' hidden and the end is logged. A tab found in text controls on either the
                    ' form or pnlKanendo cancels the save.
                    Exit Sub
                End If

                ' 検索結果あり
                If (g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0) Then
                    'データ取得
                    Call getDispData()
                    'データの更新
                    Call workDataInsert()
                Else
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_021", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The mode returns to default, but dispParts is not called on this path, so
                    ' the controls keep their current enabled state.
                    g_iDispMode = enDispMode.eDefault
                End If
            End If
        Catch ex As Exception
            ' 例外処理
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnStore_Click：終了", Nothing)
        End Try
    End Sub

    ' *********************************************************************************
    '　機能：画面復元ボタン押下時処理
    '　引数：なし
    '　戻値：なし
    ' *********************************************************************************
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        ' Holds the result code from workDataSearch. Only 0 is treated as success.
        Dim lngStatus As Integer

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnRestore_Click：開始", Nothing)

            '進捗アイコン表示
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK) Then

                '表示クリア
                Call clearDispData()

                ' The display and g_alCertification are cleared before the search runs, so nothing
                ' from the previous display remains when the search fails or finds nothing.
                g_alCertification.Clear()


                ' workDataSearch fills the passed DataSet g_dstData and returns a status code. For
                ' any non-zero status, the screen stays cleared and dispParts is skipped.
                lngStatus = workDataSearch(g_dstData)

                '業務処理結果　０：正常
                If (lngStatus = 0) Then
                    ' 検索結果あり
                    If (g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0) Then
                        ' This checks T_KOJINKOUFUINFO, not the table the save handler checks. Any
                        ' rows switch the form to search mode before the data is shown.
                        g_iDispMode = enDispMode.eSearch
                        'データ表示
                        Call setDispData(g_iDispMode, True)
                    Else
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' When there are no rows, a warning is shown and the form returns to
                        ' default mode. dispParts below then applies that mode to the controls.
                        g_iDispMode = enDispMode.eDefault
                    End If

                    'パーツの利用可否制御
                    Call dispParts(g_iDispMode)

                End If
            End If
        Catch ex As Exception
            ' 例外処理
            clsCommon.subException(Me, ex)
        Finally
            '進捗アイコン消去
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' The progress indicator is hidden and the end is logged on every exit path, including
            ' a cancelled confirmation.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]btnRestore_Click：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
