' Sets up the qualification-certification notice screen on load and prints its notices on request.
' Load reads the monthly limit for the current school kind and course. It also builds the three
' report IDs and the positional report parameters in arReportID and arReportsParam, and creates an
' empty DataSet, dstData, with eight tables. The print handler may confirm, validate and save the
' two document numbers first, depending on bDispFlg. It then hands the lists built at load time to
' the report output dialog.
Option Strict Off
Imports GrapeCity.ActiveReports


Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    Private Sub frmSCRA020001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]frmSCRA020001_Load：開始", Nothing)
            '初期処理
            subInit()

            'システム日付、証書番号フォーマットを拡張プロパティより取得
            clsCommon.sysInitialize(Me)

            ' Freezing column index 2 also freezes every column to its left, so the first three
            ' columns stay in view while the grid scrolls sideways.
            dgvRegister.Columns(2).Frozen = True

            '研修種別ごとに限度額が異なる
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first master row is read. If the lookup returns no row, the exception goes
            ' to the Catch below, and the report IDs, parameters and table schema are never set
            ' up.
            strGendogaku = drGendoMaster(0).Item("MONTH_GENDO").ToString

            ' The three IDs are added in this order, and the print dialog receives the list as is.
            ' Changing the order changes which report comes first.
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN))

            'パラメータ情報	
            arReportsParam.Add(clsDefine._strTDFKCode)
            ' The parameters are positional, after the prefecture code added above. Inserting or
            ' reordering an entry shifts every later position the print dialog reads.
            arReportsParam.Add(clsDefine._strSchoolShu)
            arReportsParam.Add(clsDefine._strSchoolCode)
            arReportsParam.Add(clsDefine._strSchoolCource)
            ' This fifth entry is a numeric 0, while the seventh entry is the string "0".
            arReportsParam.Add(0)
            arReportsParam.Add(C_REPORT_KBN)

            arReportsParam.Add("0")


            '取り込みスキーマ設定（TEMP格納用）
            Call InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]frmSCRA020001_Load：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh dstData that replaces any previous one. Each table's columns come from the
    ''' database schema for strSchoolFile, plus a ROW_ID column. The taxable-income and base tables
    ''' also get STATUS, and the base table gets SHINSEIINFO_SETVALUE.
    ''' </summary>
    Private Sub InitMakeTable()

        Try
            'ADDリスト用
            dstData = New DataSet()
            Dim dt1 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_STATE_MANAGE)
            dt1.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            Dim dt2 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_SHINSEIINFO)
            dt2.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            Dim dt3 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_SYUNYU)
            dt3.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            dt3.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))
            Dim dt4 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            dt4.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            dt4.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))
            dt4.Columns.Add("SHINSEIINFO_SETVALUE", System.Type.GetType("System.String"))
            Dim dt5 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_STATE)
            dt5.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            Dim dt6 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_KASAN)
            dt6.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            Dim dt7 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_DETAIL)
            dt7.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            Dim dt8 As DataTable = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_TEISHI)
            dt8.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' The tables are added only after all eight schemas have been read. If any read fails,
            ' dstData stays an empty DataSet rather than half filled. The order here fixes each
            ' table's index, from T_STATE_MANAGE at 0 to T_JKSDAITYO_TEISHI at 7.
            dstData.Tables.Add(dt1)
            dstData.Tables.Add(dt2)
            dstData.Tables.Add(dt3)
            dstData.Tables.Add(dt4)
            dstData.Tables.Add(dt5)
            dstData.Tables.Add(dt6)
            dstData.Tables.Add(dt7)
            dstData.Tables.Add(dt8)

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        End Try

    End Sub


    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Declared outside the Try so that it can be used after the optional update block.
        Dim frmTmpPrt As frmCMFP010001

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnPrint_Click：開始", Nothing)
            'プログレスON
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '通知書処理をした場合

            If bDispFlg = False Then
                ' This step runs only when bDispFlg is False. No is the default button. Answering
                ' No skips validation and the update, but the print dialog below still opens.
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                                                    MessageBoxIcon.Question, _
                                                    MessageBoxButtons.YesNo, _
                                                    MessageBoxDefaultButton.Button2) _
                                                    = Windows.Forms.DialogResult.Yes Then

                    ' The ElseIf chain stops at the first failing check, so the user sees one
                    ' warning at a time. The order is: approved number empty, rejected number
                    ' empty, approved over 40 bytes, rejected over 40 bytes. Exit Sub still runs
                    ' the Finally block, so the progress bar is hidden.
                    If IsNothing(Me.txtCBunSyoNoOk.Text) Or Trim(Me.txtCBunSyoNoOk.Text) = "" Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（認可）", "", ""), _
                                                        MessageBoxIcon.Exclamation, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)
                        Exit Sub
                    ElseIf IsNothing(Me.txtCBunSyoNoNg.Text) Or Trim(Me.txtCBunSyoNoNg.Text) = "" Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（不認可）", "", ""), _
                                                        MessageBoxIcon.Exclamation, _
                                                        MessageBoxButtons.OK, _
                                                        MessageBoxDefaultButton.Button1)
                        Exit Sub
                    ElseIf clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", _
                                                                           "認定文書番号（認可）", "40", ""), _
                                                       MessageBoxIcon.Exclamation, _
                                                       MessageBoxButtons.OK, _
                                                       MessageBoxDefaultButton.Button1)
                        Exit Sub

                    ElseIf clsCommon.CheckByteCount(txtCBunSyoNoNg.Text, 40) = False Then
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", _
                                                                           "認定文書番号（不認可）", "40", ""), _
                                                       MessageBoxIcon.Exclamation, _
                                                       MessageBoxButtons.OK, _
                                                       MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    'タブ、改行を含む場合はエラー
                    If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                        Exit Sub
                    End If

                    'スタッフからの聞き取りを行った旨を更新
                    If UpdatePrintData() = True Then
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), _
                                                            MessageBoxIcon.Information, _
                                                            MessageBoxButtons.OK, _
                                                            MessageBoxDefaultButton.Button1)
                    Else
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), _
                                                       MessageBoxIcon.Error, _
                                                       MessageBoxButtons.OK, _
                                                       MessageBoxDefaultButton.Button1)
                    End If

                End If


            End If

            '印刷処理
            '帳票出力設定
            frmTmpPrt = New frmCMFP010001(arReportID, arReportsParam, bDispFlg)

            '帳票出力設定:画面表示
            frmTmpPrt.ShowDialog()
            ' Dispose is reached only if ShowDialog returns normally. An exception here goes to
            ' the Catch, and the form is not disposed.
            frmTmpPrt.Dispose()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            'プログレスOFF
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnPrint_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 閉じるボタン処理
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' The close prompt uses OK/Cancel with Cancel as the default. The form closes only when OK
        ' is chosen, and both log lines are written either way.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnClose_Click：開始", Nothing)

        '確認メッセージの表示
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            'フォームの終了
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA020001][資格認定通知確認画面]btnClose_Click：終了", Nothing)

    End Sub


End Class
