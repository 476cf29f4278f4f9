' Drives the unit-based qualification-notice confirmation form: it loads its settings, builds an
' empty in-memory table set, saves the notice document numbers and then opens the shared print
' form. Load reads the monthly limit and fills arReportID and arReportsParam, which btnPrint_Click
' later passes unchanged to frmCMFP010001 together with bDispFlg. It then calls InitMakeTable,
' which rebuilds dstData from table schemas read from strSchoolFile. When bDispFlg is False,
' printing first asks for confirmation, checks both document-number text boxes and calls
' UpdatePrintData. Any failed check ends the handler before the print form opens.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.Extensibility

Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

    '-----------------------------------------------------------------------------------------------------------
    Private Sub frmSCRA040001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' All setup steps share this one Try, so an exception at any step skips every later step,
        ' including the report IDs, the parameters and InitMakeTable. The Finally block still
        ' writes the end trace.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA040001][資格認定通知確認(単位制)]frmSCRA040001_Load：開始", Nothing)

            'フォームの初期化
            subInit()

            'システム日付・時刻取得
            clsCommon.sysInitialize(Me)

            '第1列～第2列を固定
            Me.dgvRegister.Columns(2).Frozen = True

            '処理月度上限額マスタから対象データを取得する
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first returned row is read. If the master query returns no rows, this
            ' indexing throws and the remaining setup is skipped through the Catch below.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString

            'レポートID設定
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            ' The three IDs are built from different report constants with the same school type
            ' and report kind. They are added in this order, which is the order frmCMFP010001
            ' receives them. The seven parameters below are positional, so inserting or reordering
            ' one shifts every later position.
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN))

            '帳票パラメータ設定（都道府県コード）
            arReportsParam.Add(clsDefine._strTDFKCode)
            '帳票パラメータ設定（学校種）
            arReportsParam.Add(clsDefine._strSchoolShu)
            '帳票パラメータ設定（学校コード）
            arReportsParam.Add(clsDefine._strSchoolCode)
            '帳票パラメータ設定（教室）
            arReportsParam.Add(clsDefine._strSchoolCource)
            '帳票パラメータ設定（リストインデックス）
            arReportsParam.Add(0)
            '帳票パラメータ設定（報告書区分）
            arReportsParam.Add(C_REPORT_KBN)
            '帳票パラメータ設定（テーブルレイアウト）
            arReportsParam.Add("1")

            'テーブル定義(インメモリデータ保持用)
            InitMakeTable()

        Catch ex As Exception
            ' The error is reported through the shared handler and not rethrown, so the form still
            ' opens with whatever setup finished before the failure.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA040001][資格認定通知確認(単位制)]frmSCRA040001_Load：終了", Nothing)
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------------------------
    '処　理名：フォーム初期化処理
    '関 数 名： InitMakeTable
    '引　数：なし
    '戻 り 値：なし
    '処理説明：フォーム初期化処理（テーブル定義）に関する処理を行う
    '-----------------------------------------------------------------------------------------------------------
    Private Sub InitMakeTable()

        ' There is one local per table. Each is filled only from the database schema, so no data
        ' rows are loaded in this method.
        Dim tblSTATE_MANAGE As Data.DataTable
        Dim tblSHINSEIINFO As Data.DataTable
        Dim tblJKSDAITYO_SYUNYU As Data.DataTable
        Dim tblJKSDAITYO_BASE As Data.DataTable
        Dim tblJKSDAITYO_STATE As Data.DataTable
        Dim tblJKSDAITYO_KASAN As Data.DataTable
        Dim tblJKSDAITYO_DETAIL As Data.DataTable
        Dim tblJKSDAITYO_TEISHI As Data.DataTable
        Dim tblGROUP_INFO As Data.DataTable
        Dim tblJKSDAITYO_UNITS As Data.DataTable

        Try

            ' A new DataSet replaces any earlier one on every call. Tables are attached only after
            ' all ten schemas and extra columns are built, so a failure in that part leaves
            ' dstData as an empty DataSet rather than a partial one.
            dstData = New DataSet

            '管理(TBL00001)
            tblSTATE_MANAGE = clsCommon.funcGetDBTableSchema(strSchoolFile, T_STATE_MANAGE)
            ' ROW_ID is added as a Decimal column to each of the ten tables, beyond the columns in
            ' the database. If a schema already had a column of that name, Columns.Add would throw
            ' a DuplicateNameException.
            tblSTATE_MANAGE.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '申請(TBL10001)
            tblSHINSEIINFO = clsCommon.funcGetDBTableSchema(strSchoolFile, T_SHINSEIINFO)
            tblSHINSEIINFO.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '収入(TBL10101)
            tblJKSDAITYO_SYUNYU = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_SYUNYU)
            tblJKSDAITYO_SYUNYU.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            ' Only the income and base tables get an extra Decimal STATUS column. The base table
            ' also gets a String SHINSEIINFO_SETVALUE column.
            tblJKSDAITYO_SYUNYU.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

            'ベース(TBL10201)
            tblJKSDAITYO_BASE = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            tblJKSDAITYO_BASE.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            tblJKSDAITYO_BASE.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))
            tblJKSDAITYO_BASE.Columns.Add("SHINSEIINFO_SETVALUE", System.Type.GetType("System.String"))

            '状態像(TBL10301)
            tblJKSDAITYO_STATE = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_STATE)
            tblJKSDAITYO_STATE.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '加算(TBL10401)
            tblJKSDAITYO_KASAN = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_KASAN)
            tblJKSDAITYO_KASAN.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '詳細項目(TBL10501)
            tblJKSDAITYO_DETAIL = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_DETAIL)
            tblJKSDAITYO_DETAIL.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '停止(TBL10601)
            tblJKSDAITYO_TEISHI = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_TEISHI)
            tblJKSDAITYO_TEISHI.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            'グループ情報 TBL10701
            tblGROUP_INFO = clsCommon.funcGetDBTableSchema(strSchoolFile, T_GROUP_INFO)
            tblGROUP_INFO.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '単位数 TBL10801
            tblJKSDAITYO_UNITS = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_UNITS)
            tblJKSDAITYO_UNITS.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            'テーブル定義をデータセットに反映
            dstData.Tables.Add(tblSTATE_MANAGE)                      '管理
            ' Tables.Add rejects a second table with the same name, and the index of each table in
            ' dstData.Tables follows this order.
            dstData.Tables.Add(tblSHINSEIINFO)                      '申請(TBL10001)
            dstData.Tables.Add(tblJKSDAITYO_SYUNYU)                 '収入(TBL10101)
            dstData.Tables.Add(tblJKSDAITYO_BASE)                   'ベース(TBL10201)
            dstData.Tables.Add(tblJKSDAITYO_STATE)                  '状態像(TBL10301)
            dstData.Tables.Add(tblJKSDAITYO_KASAN)                  '加算(TBL10401)
            dstData.Tables.Add(tblJKSDAITYO_DETAIL)                 '詳細項目(TBL10501)
            dstData.Tables.Add(tblJKSDAITYO_TEISHI)                 '停止(TBL10601)
            dstData.Tables.Add(tblGROUP_INFO)                      'GROUP_INFO(TBL10701)
            dstData.Tables.Add(tblJKSDAITYO_UNITS)                 '単位数(TBL10801)

        Catch ex As Exception
            ' The error is reported but not rethrown, so Load continues to its Finally block with
            ' dstData possibly empty.
            clsCommon.subException(Me, ex)
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------------------------
    '処　理名：印刷ボタン押下
    '関 数 名： btnPrint_Click
    '引　数： sender  : 操作されたオブジェクト
    '　　　　 e     : イベントに関連するデータ
    '戻 り 値：なし
    '処理説明：印刷ボタン押下処理を行う
    '-----------------------------------------------------------------------------------------------------------
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' The progress bar is shown inside this Try. The Finally block therefore hides it on every
        ' exit, including each Exit Sub below and any rethrown exception.
        Try

            ' On the menu path the confirmation defaults to No. Answering No skips all checks and
            ' the save but still opens the print form. When bDispFlg is True, the whole block is
            ' skipped and printing starts directly.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA040001][資格認定通知確認(単位制)]btnPrint_Click：開始", Nothing)

            'プログレスを表示する
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '-----------------------------------------------------------------------------------
            '１．入力チェック
            '-----------------------------------------------------------------------------------
            'メニューからの押下か、更新ボタンからの押下、どちらなのか確認

            'メニューからの押下
            If (bDispFlg = False) Then

                'メニューからの場合、メッセージ確認をする
                '　当該帳票を更新するか確認メッセージ表示（ＭＳＧ０１５）
                If clsMsgCommon.funcShowMsgQuestion( _
                       clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), _
                       MessageBoxIcon.Question, _
                       MessageBoxButtons.YesNo, _
                       MessageBoxDefaultButton.Button2 _
                   ) = DialogResult.Yes Then

                    '文書番号がNULLならメッセージを表示

                    '認定文書番号（認可）が未入力の時
                    If _
                               ((IsNothing(txtCBunSyoNoOk.Text)) Or (Trim(txtCBunSyoNoOk.Text) = "")) Then

                        ' Both number fields must be non-blank, and the approved one is checked
                        ' first. So when both are empty, only the approved-number warning appears.
                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（認可）", "", ""), _
                           MessageBoxIcon.Exclamation, _
                           MessageBoxButtons.OK, _
                           MessageBoxDefaultButton.Button1)
                        ' Leaving here means nothing is saved and the print form is not shown. The
                        ' same applies to every Exit Sub in this block.
                        Exit Sub

                    ElseIf ((IsNothing(txtCBunSyoNoNg.Text)) Or (Trim(txtCBunSyoNoNg.Text) = "")) Then

                        clsMsgCommon.funcShowMsgWarning( _
                           clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "認定文書番号（不認可）", "", ""), _
                           MessageBoxIcon.Exclamation, _
                           MessageBoxButtons.OK, _
                           MessageBoxDefaultButton.Button1)
                        Exit Sub

                    End If

                    '認定文書番号（認可）の値が40byteを超えるとき
                    If clsCommon.CheckByteCount(Me.txtCBunSyoNoOk.Text, 40) = False Then
                        ' The limit is counted in bytes, not characters, through CheckByteCount
                        ' with 40. The warning text comes from the clsCsvCommon message set, with
                        ' the field name and "40" filled in.
                        clsMsgCommon.funcShowMsgWarning( _
                                clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可）", "40", ""), _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxButtons.OK, _
                                MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    '認定文書番号（不認可）の値が40byteを超えるとき
                    If clsCommon.CheckByteCount(Me.txtCBunSyoNoNg.Text, 40) = False Then
                        clsMsgCommon.funcShowMsgWarning( _
                                clsMsgCommon.GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可）", "40", ""), _
                                MessageBoxIcon.Exclamation, _
                                MessageBoxButtons.OK, _
                                MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    'VBTAB文字チェック
                    If clsCommon.ContainsVbTabInTextControl(Me, False) Then
                        ' The form itself is passed, so every text control is checked at once.
                        ' When the check returns True the handler stops without showing any
                        ' message of its own.
                        Exit Sub
                    End If

                    '-----------------------------------------------------------------------------------
                    '２．更新処理 
                    '-----------------------------------------------------------------------------------

                    '保存処理(入力された値をデータベースに反映する)
                    If UpdatePrintData() Then
                        ' MSG_014 is shown on success and MSG_009 on failure. In both cases the
                        ' flow continues and the print form still opens with the same arguments.
                        clsMsgCommon.funcShowMsgInformation( _
                                clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), _
                                MessageBoxIcon.Information, _
                                MessageBoxButtons.OK, _
                                MessageBoxDefaultButton.Button1)
                    Else
                        'エラーが出た場合メッセージを表示
                        clsMsgCommon.funcShowMsgErr( _
                                clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), _
                                MessageBoxIcon.Error, _
                                MessageBoxButtons.OK, _
                                MessageBoxDefaultButton.Button1)
                    End If

                End If

            End If

            '印刷フォームへ
            Using objfrmCMFP010001 As New frmCMFP010001(arReportID, arReportsParam, bDispFlg)
                ' ShowDialog blocks until the print form closes. Using then disposes the form
                ' before the Finally block hides the progress bar.
                objfrmCMFP010001.ShowDialog()
            End Using

        Catch ex As Exception
            ' The exception is passed back to the caller after the Finally block runs. Unlike
            ' Load, this handler does not call subException.
            Throw ex
        Finally

            'プログレスを終了する
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            ' The end trace is written on every path, including early exits and exceptions.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmSCRA040001][資格認定通知確認(単位制)]btnPrint_Click：終了", Nothing)
        End Try


    End Sub

    '-----------------------------------------------------------------------------------------------------------
    '処　理名：閉じるボタン押下
    '関 数 名： btnClose_Click
    '引　数： sender  : 操作されたオブジェクト
    '　　　　 e     : イベントに関連するデータ
    '戻 り 値：なし
    '処理説明：閉じるボタン押下処理を行う
    '-----------------------------------------------------------------------------------------------------------
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' No Try is used here, so an exception from the message box or from Close propagates
        ' directly.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                              "[frmSCRA040001][資格認定通知確認(単位制)]btnClose_Click：開始", Nothing)

        ' Cancel is the default button, so pressing Enter leaves the form open. Only an explicit
        ' OK closes it.
        If clsMsgCommon.funcShowMsgQuestion( _
                clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                MessageBoxIcon.Question, _
                MessageBoxButtons.OKCancel, _
                MessageBoxDefaultButton.Button2 _
            ) = DialogResult.OK Then

            'フォームを閉じる
            Me.Close()

        End If

        ' The end trace is also written when the user cancels, so each start entry has a matching
        ' end entry.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                              "[frmSCRA040001][資格認定通知確認(単位制)]btnClose_Click：終了", Nothing)

    End Sub

End Class
