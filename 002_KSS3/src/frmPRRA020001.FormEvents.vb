' Handles the load, close and print events of the payment eligibility review screen
' (credit-based). Load sets up the grid and form and reads the limit master row into
' drGendoMaster. It also fills the shared lists arReportID and arReportsParam, which the print
' handler later passes to frmCMFP020001. When bDispFlg is False, printing can first validate the
' two certification document numbers and save them through UpdatePrintData. The report dialog then
' opens unless a validation check exits early, and closing the form asks for confirmation first.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports KSS3.clsDefine.enmDaiDescripterDataType

Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

#Region "フォームイベント"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPRRA020001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any exception in the setup steps goes to clsCommon.subException, so a failure part way
        ' through leaves later steps such as the report lists unfilled, while Finally still writes
        ' the end trace.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA020001][支給資格審査（単位制）画面]frmPRRA020001_Load：開始", Nothing)

            'フォーム初期化
            subInit()

            '支給限度単位テーブル取得
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            '先頭列を固定
            dgvRegister.Columns(3).Frozen = True

            'データグリッドビューを初期化
            clsCommon.dgvInitialize(Me.dgvRegister, 1)
            'フォームを初期化
            clsCommon.sysInitialize(Me)

            'レポートリストの帳票IDに値を設定
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            ' Each of the five report IDs combines a report constant with the current school type
            ' and C_REPORT_KBN, so the IDs depend on clsDefine._strSchoolShu being set before the
            ' form loads.
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_04, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_05, clsDefine._strSchoolShu, C_REPORT_KBN))

            'レポートリストの引数に値を設定

            '当該都道府県CD
            arReportsParam.Add(clsDefine._strTDFKCode)
            '当該学校種CD
            arReportsParam.Add(clsDefine._strSchoolShu)
            '当該学校コード
            arReportsParam.Add(clsDefine._strSchoolCode)
            '当該学科コード
            arReportsParam.Add(clsDefine._strSchoolCource)
            '指定報告段階
            arReportsParam.Add(0)
            '指定報告段階テキスト
            arReportsParam.Add("01")
            '文書種類
            arReportsParam.Add("1")

            ' InitMakeTable runs only after both lists are filled. The parameters added above are
            ' positional (prefecture, school type, school, course, stage 0, stage text "01",
            ' document type "1"), so inserting or reordering one shifts every later entry.
            Call InitMakeTable()

        Catch ex As Exception
            '例外エラー
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA020001][支給資格審査（単位制）画面]frmPRRA020001_Load：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                              "[frmPRRA020001][支給資格審査（単位制）画面]btnClose_Click：開始", Nothing)

        ' Cancel is the default button, so pressing Enter at the prompt keeps the form open, and
        ' only OK closes it.
        If clsMsgCommon.funcShowMsgQuestion( _
            clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
            MessageBoxIcon.Question, _
            MessageBoxButtons.OKCancel, _
            MessageBoxDefaultButton.Button2) = DialogResult.OK Then

            Close()
        End If

        ' The end trace is written whether or not the form was closed.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                              "[frmPRRA020001][支給資格審査（単位制）画面]btnClose_Click：終了", Nothing)

    End Sub

    ''' <summary>
    ''' 印刷ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        ' The progress bar is shown before any prompt, and Finally hides it and resets the cursor
        ' on every exit, including the Exit Sub returns from validation below.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA020001][支給資格審査（単位制）画面]btnPrint_Click：開始", Nothing)

            'プログレスバー開始
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' When bDispFlg is True the save block is skipped and the report dialog opens
            ' directly. When it is False and the user answers No, nothing is saved but the dialog
            ' still opens.
            If Not bDispFlg Then
                '登録確認
                If clsMsgCommon.funcShowMsgQuestion( _
                             clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), _
                             MessageBoxIcon.Question, _
                             MessageBoxButtons.YesNo, _
                             MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                    '入力チェック
                    '------------------------------------
                    '必須チェック
                    '------------------------------------
                    If IsNothing(Me.txtCBunSyoNoOk.Text) Or Trim(Me.txtCBunSyoNoOk.Text) = "" Then
                        ' Both document numbers are required. The approval number is checked
                        ' first, and an empty field shows a warning naming it and leaves without
                        ' saving or printing.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    If IsNothing(Me.txtCBunSyoNoNg.Text) Or Trim(Me.txtCBunSyoNoNg.Text) = "" Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "認定文書番号（不認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '------------------------------------
                    ' 文字数チェック
                    '------------------------------------
                    If Not clsCommon.CheckByteCount(Me.txtCBunSyoNoOk.Text, 40) Then
                        ' The 40 passed to CheckByteCount is repeated as the limit in this
                        ' message, which comes from the clsCsvCommon message set rather than this
                        ' form's, so both figures must change together.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    If Not clsCommon.CheckByteCount(Me.txtCBunSyoNoNg.Text, 40) Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '------------------------------------
                    ' タブ文字入力チェック
                    '------------------------------------
                    If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                        ' Leaves before anything is saved when any text control on the form holds
                        ' a tab character.
                        Exit Sub
                    End If

                    ' UpdatePrintData's Boolean result only chooses between the success and error
                    ' messages, and the report dialog below opens in either case.
                    If UpdatePrintData() Then
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If

            '帳票出力クラスのインスタンス化
            Dim frm As New frmCMFP020001(arReportID, arReportsParam, bDispFlg)
            ' The dialog receives the lists built in Load together with bDispFlg. Dispose is
            ' called because a form shown with ShowDialog is only hidden, not disposed, when it
            ' closes.
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            '例外エラー
            clsCommon.subException(Me, ex)
        Finally
            'カーソルをもとに戻す
            Cursor.Current = Cursors.Default
            'プログレスバー終了
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRRA020001][支給資格審査（単位制）画面]btnPrint_Click：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
