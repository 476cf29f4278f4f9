' Handles the load, print, close and CSV-import events of the income-status notification
' confirmation form. Load sets up the screen, fills the report ID and report parameter lists, and
' builds the empty working DataSet g_dstData from database table schemas. CSV import later clears
' that DataSet, fills it from the newest matching CSV file and shows it in dgvRegister.
' g_intDispMode ties the handlers together: import sets it to eCsvIn or eDefault. Printing asks
' for document numbers and updates print data only in eDisp mode, then opens the target-selection
' form with the report lists unless a check stops it first.
Imports KSS3.clsLogCommon
Imports KSS3.clsCsvCommon
Imports KSS3.clsPublicCommon
Imports KSS3.clsCommon
Imports KSS3.clsMsgCommon
Imports KSS3.clsQueryCommon
Imports KSS3.clsDefine

Imports System.IO

Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

#Region "プロパティ"

#End Region

#Region "イベント処理"
    ''' <summary>
    ''' 画面ロードイベント
    ''' </summary>
    ''' <param name="sender">このイベントを発生したオブジェクト</param>
    ''' <param name="e">イベント発生時の状態を格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub frmSCRA060001_Load(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles MyBase.Load
        '例外が発生する可能性のある処理をtryブロックで囲む
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                   "[frmSCRA060001][収入状況通知確認画面]frmSCRA060001_Load：開始", Nothing)
            '画面初期化
            subInit()

            '画面モードをラジオボタン表示に設定
            g_intDispMode = enDispMode.eDefault
            ' The mode is applied right after subInit, so the controls already show the
            ' radio-button layout before system initialisation and the data loads run.
            Call setDisplayMode(g_intDispMode)

            'システム初期設定処理
            sysInitialize(Me)

            '非活性列の表示・非表示
            dgvRegister.Columns(3).Frozen = True

            '限度管理制約マスタを取得
            g_drGendoMaster = funcGetGendoMasterData(_strSchoolShu, _strSchoolCource)

            'レポートIDの設定
            g_arReportId.Add(ConvReportId(C_REPORT_ID_01, _strSchoolShu, C_REPORT_KBN))
            ' Each report ID is built by the same ConvReportId call with the school type and
            ' C_REPORT_KBN, so all six IDs vary only in their base constant; they are appended in
            ' order 01 to 06.
            g_arReportId.Add(ConvReportId(C_REPORT_ID_02, _strSchoolShu, C_REPORT_KBN))
            g_arReportId.Add(ConvReportId(C_REPORT_ID_03, _strSchoolShu, C_REPORT_KBN))
            g_arReportId.Add(ConvReportId(C_REPORT_ID_04, _strSchoolShu, C_REPORT_KBN))
            g_arReportId.Add(ConvReportId(C_REPORT_ID_05, _strSchoolShu, C_REPORT_KBN))
            g_arReportId.Add(ConvReportId(C_REPORT_ID_06, _strSchoolShu, C_REPORT_KBN))
            'レポートフォルダに渡すパラメータ
            g_arReportsParam.Add(_strTDFKCode)      '学校設置都道府県コード
            ' The parameter list is positional, with seven entries added in a fixed order, so
            ' inserting or reordering an Add shifts every later value seen by the form that
            ' receives g_arReportsParam.
            g_arReportsParam.Add(_strSchoolShu)     '学校種
            g_arReportsParam.Add(_strSchoolCode)    '学校コード
            g_arReportsParam.Add(_strSchoolCource)  '学科コード
            ' The target category is added as the integer 0 while the other entries are strings,
            ' so the list holds mixed types.
            g_arReportsParam.Add(0)                 '対象区分（学校レベル）
            g_arReportsParam.Add("04")              '届出区分（４桁の階層コード）
            ' An empty student ID is passed because this screen reports at school level, matching
            ' the 0 target category above.
            g_arReportsParam.Add(String.Empty)      '生徒ID

            'DB系列項目を取り扱うテーブルの生成
            Call InitMakeTable()

        Catch ex As Exception
            '例外情報発生時の処理を行う
            subException(Me, ex)
        Finally
            ' The Finally block writes the end trace even when an exception was handled by
            ' subException, so every start entry has a matching end entry.
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                    "[frmSCRA060001][収入状況通知確認画面]frmSCRA060001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データ取扱用テーブルの生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()

        ' Any failure while reading a schema or adding a table is rethrown to the caller; during
        ' Load that means subException reports it and the later steps are skipped.
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                    "[frmSCRA060001][収入状況通知確認画面]InitMakeTable：開始", Nothing)


            ' A new DataSet replaces any previous one, so calling this again discards all loaded
            ' rows and tables.
            g_dstData = New DataSet

            'テーブルスキーマをデータセットにコピーする
            '照会結果更新用データテーブルの生成
            Dim dtMakeQueryResult As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Each working table gets an extra decimal ROW_ID column that is not part of the
            ' database schema, giving every row a screen-side identifier.
            dtMakeQueryResult.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(論理親行)
            Dim dtMakeApply As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            ' The application table also gets its own ROW_ID, so rows here can be linked to rows
            ' in the other tables by that value.
            dtMakeApply.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' DGV_STATUS is stored as a decimal, so whatever sets it must supply a numeric value.
            dtMakeApply.Columns.Add("DGV_STATUS", Type.GetType("System.Decimal"))
            ' JUKYU_SERIAL_NUMBER, CURRENT_APPLY_KUBUN and FUTURE_SYUNYU_EXISTS_FLG exist only in
            ' this in-memory table and are never read from the T_SHINSEIINFO schema.
            dtMakeApply.Columns.Add("JUKYU_SERIAL_NUMBER", Type.GetType("System.Decimal"))
            '収入状況届出の通し番号
            dtMakeApply.Columns.Add("CURRENT_APPLY_KUBUN", Type.GetType("System.String"))
            '現在の申請区分
            dtMakeApply.Columns.Add("FUTURE_SYUNYU_EXISTS_FLG", Type.GetType("System.String"))
            '期間内の将来収入申請有無
            '照会結果更新用データテーブルの生成(収入状況）
            Dim dtMakeJkssyonin_SYUNYU As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_SYUNYU")
            ' The income-status table gets the same decimal ROW_ID as the other working tables.
            dtMakeJkssyonin_SYUNYU.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(受給異動基本）
            Dim dtMakeJkssyonin_BASE As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' The base table is likewise extended with ROW_ID.
            dtMakeJkssyonin_BASE.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(受給異動状況）
            Dim dtMakeJkssyonin_STATE As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            ' The state table is likewise extended with ROW_ID.
            dtMakeJkssyonin_STATE.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(受給異動加算）
            Dim dtMakeJkssyonin_KASAN As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            ' The addition table is likewise extended with ROW_ID.
            dtMakeJkssyonin_KASAN.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(受給異動明細）
            Dim dtMakeJkssyonin_DETAIL As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            ' The detail table is likewise extended with ROW_ID.
            dtMakeJkssyonin_DETAIL.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(停止）
            Dim dtMakeJkssyonin_TEISHI As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            ' The suspension table is likewise extended with ROW_ID.
            dtMakeJkssyonin_TEISHI.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(共通グループ情報）
            Dim dtMakeJkssyonin_G_INFO As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            ' The group-information table is likewise extended with ROW_ID.
            dtMakeJkssyonin_G_INFO.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '照会結果更新用データテーブルの生成(単位数）
            Dim dtMakeJkssyonin_UNITS As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            ' The units table is likewise extended with ROW_ID.
            dtMakeJkssyonin_UNITS.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            'データセットにテーブル設定

            g_dstData.Tables.Add(dtMakeQueryResult)
            ' Tables are added in this order, so their positions in g_dstData.Tables follow it,
            ' with T_STATE_MANAGE first and T_JKSDAITYO_UNITS last.
            g_dstData.Tables.Add(dtMakeApply)
            g_dstData.Tables.Add(dtMakeJkssyonin_SYUNYU)
            g_dstData.Tables.Add(dtMakeJkssyonin_BASE)
            g_dstData.Tables.Add(dtMakeJkssyonin_STATE)
            g_dstData.Tables.Add(dtMakeJkssyonin_KASAN)
            g_dstData.Tables.Add(dtMakeJkssyonin_DETAIL)
            g_dstData.Tables.Add(dtMakeJkssyonin_TEISHI)
            g_dstData.Tables.Add(dtMakeJkssyonin_G_INFO)
            g_dstData.Tables.Add(dtMakeJkssyonin_UNITS)

        Catch ex As Exception
            'キャッチした例外をスロー
            Throw ex
        Finally
            ' The end trace is written in Finally, so it also appears when the exception above is
            ' rethrown.
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                    "[frmSCRA060001][収入状況通知確認画面]InitMakeTable：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' 印刷ボタンをクリックするイベント
    ''' </summary>
    ''' <param name="sender">このイベントを発生したオブジェクト</param>
    ''' <param name="e">イベント発生時の状態を格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnPrint_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnPrint.Click


        ' The selection form is created only after the checks pass, so an early Exit Sub never
        ' leaves an undisposed instance.
        Dim objfrmCMFP010001 As frmCMFP010001       '対象選択画面

        '例外が発生する可能性のある処理をtryブロックで囲む
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                       "[frmSCRA060001][収入状況通知確認画面]btnPrint_Click：開始", Nothing)

            'プログレスバー描画
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' blnDispFormat is False only in eDisp mode; in every other mode no confirmation,
            ' validation or update runs before the selection form opens.
            Dim blnDispFormat As Boolean = True
            If (g_intDispMode = enDispMode.eDisp) Then blnDispFormat = False

            '確認メッセージ
            If blnDispFormat = False Then

                ' If the answer is No, the update is skipped but execution still falls through to
                ' open the target-selection form.
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, _
                                    MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = _
                                        Windows.Forms.DialogResult.Yes Then


                    '認定文書番号がNullの時
                    If (IsNothing(txtCBunSyoNoOk.Text)) Or _
                        Trim(txtCBunSyoNoOk.Text) = "" Then

                        ' Both document numbers must be non-blank; the approval number is checked
                        ' first, so when both are blank only this warning appears.
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_013", "認定文書番号（認可、差止）", "", ""), MessageBoxIcon.Exclamation, _
                                         MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Leaving here still runs the Finally block, which hides the progress bar
                        ' and logs the end.
                        Exit Sub

                    ElseIf (IsNothing(txtCBunSyoNoNg.Text)) Or _
                        Trim(txtCBunSyoNoNg.Text) = "" Then

                        ' This warning appears only when the approval number is filled but the
                        ' rejection number is blank.
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_013", "認定文書番号（不認可、所得制限）", "", ""), MessageBoxIcon.Exclamation, _
                                         MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' The early exit means the selection form is never opened after a failed
                        ' check.
                        Exit Sub

                    ElseIf Not CheckByteCount(txtCBunSyoNoOk.Text, 40) Then

                        ' Length is limited to 40 by byte count, not character count, using the
                        ' clsCsvCommon message with the field name and 40 filled in.
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（認可、差止）", "40", ""), MessageBoxIcon.Exclamation, _
                                         MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' No update or report runs until both lengths pass.
                        Exit Sub

                    ElseIf Not CheckByteCount(txtCBunSyoNoNg.Text, 40) Then

                        ' The rejection number gets the same 40-byte limit, checked only after the
                        ' approval number passes.
                        funcShowMsgWarning(GetMessage("clsCsvCommon", "MSG_006", "認定文書番号（不認可、所得制限）", "40", ""), MessageBoxIcon.Exclamation, _
                                         MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' The Finally block still hides the progress bar on this exit.
                        Exit Sub

                    Else

                        'タブを含んでいるかの確認
                        If ContainsVbTabInTextControl(Me, False) Then Exit Sub
                        '文書番号の更新
                        If UpdatePrintData() Then
                            '印刷データ更新成功
                            '情報：印刷が完了しました
                            funcShowMsgInformation(GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Information, _
                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Else
                            'エラー：印刷データの更新に失敗しました
                            funcShowMsgErr(GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Error, _
                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        End If

                    End If

                End If

            End If

            '対象選択画面へ遷移
            objfrmCMFP010001 = New frmCMFP010001(g_arReportId, g_arReportsParam, blnDispFormat)
            ' The selection form opens whether UpdatePrintData succeeded or failed; the result
            ' only decides which message is shown first.
            objfrmCMFP010001.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
            ' explicitly here.
            objfrmCMFP010001.Dispose()

        Catch ex As Exception
            '例外情報発生時の処理を行う
            subException(Me, ex)
        Finally
            'プログレスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            ' The progress bar is hidden before this log entry on every path, including each Exit
            ' Sub inside the Try.
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                    "[frmSCRA060001][収入状況通知確認画面]btnPrint_Click：終了", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタンをクリックするイベント
    ''' </summary>
    ''' <param name="sender">このイベントを発生したオブジェクト</param>
    ''' <param name="e">イベント発生時の状態を格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnClose.Click
        'ログ出力
        WriteLog(clsDefine.enmLogType.LOG_TRACE, _
               "[frmSCRA060001][収入状況通知確認画面]btnClose_Click：開始", Nothing)
        '確認メッセージ
        '情報：終了確認メッセージを表示する

        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, _
                            MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            ' Cancel leaves the form open and only the end trace is written.
            Me.Close()
        End If
        'ログ出力
        WriteLog(clsDefine.enmLogType.LOG_TRACE, _
               "[frmSCRA060001][収入状況通知確認画面]btnClose_Click：終了", Nothing)

    End Sub

    ''' <summary>
    ''' CSVボタンクリックイベント
    ''' </summary>
    ''' <param name="sender">このイベントを発生したオブジェクト</param>
    ''' <param name="e">イベント発生時の状態を格納しているオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnCsvIn.Click

        ' The name starts empty and is filled by funcMakeCSVFileName before being reduced to a
        ' search pattern.
        Dim strCSVFile As String 'CSVファイル名
        ' The import folder is a fixed subfolder of _strConfCsvInFolder, and it must also contain
        ' a 99_取込済みCSV subfolder.
        Dim strFldName As String '取込済みCsvフォルダ名

        ' The progress bar appears before the confirmation prompt and is hidden in Finally,
        ' whichever branch ends the handler.
        Try
            'ログ出力
            WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                   "[frmSCRA060001][収入状況通知確認画面]btnCsvIn_Click：開始", Nothing)

            'プログレスバー描画
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Choosing OK clears the grid and the DataSet rows at once, before any folder or file
            ' check. A later failure therefore leaves an empty screen in default mode.
            ' DataSet.Clear keeps the schemas built by InitMakeTable, which must have run during
            ' Load.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, _
                               MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = _
                                   Windows.Forms.DialogResult.OK Then

                '検索結果リストを初期化
                Me.dgvRegister.Rows.Clear()
                'データセットの初期化

                g_dstData.Clear()

                'CSVファイル名
                strCSVFile = ""
                '取込済みCsvフォルダ名初期化
                strFldName = Path.Combine( _
                                    _strConfCsvInFolder _
                                    , "04_収入状況届出結果")

                'CSVフォルダが存在しない場合
                If funcCheckFolder(strFldName) = False Then

                    '表示モードを「0」（ラジオボタン表示）に設定
                    g_intDispMode = enDispMode.eDefault
                    '表示モード制御
                    setDisplayMode(g_intDispMode)

                    ' Exiting here leaves the grid empty and the mode at eDefault; no warning
                    ' message is shown for a missing folder.
                    Exit Sub

                End If

                '取込済みCsvフォルダが存在しない場合
                If funcCheckFolder(Path.Combine(strFldName, "99_取込済みCSV")) = False Then

                    '表示モードを「0」（ラジオボタン表示）に設定
                    g_intDispMode = enDispMode.eDefault
                    '表示モード制御
                    setDisplayMode(g_intDispMode)

                    ' A missing 99_取込済みCSV subfolder ends the import the same silent way, even
                    ' when the main folder exists.
                    Exit Sub

                End If

                'CSVファイル名の作成
                funcMakeCSVFileName(strCSVFile)

                ' Only the first 15 characters of the generated name are kept and a wildcard
                ' suffix is added, so any file sharing that prefix and ending in _A-16.csv
                ' matches. A generated name shorter than 15 characters makes Substring throw,
                ' which subException handles.
                strCSVFile = strCSVFile.Substring(0, 15) & "*_A-16.csv"

                'ファイルが存在するかを確認
                strCSVFile = getLatestFilePath(strFldName, strCSVFile)
                ' The result of getLatestFilePath is tested with File.Exists, so any returned path
                ' that is not an existing file leads to the MSG_003 warning.
                If File.Exists(strCSVFile) = False Then
                    ' 警告：指定されたディレクトリ内にデータファイルが存在しません (MSG_003) 
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, _
                                        MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    '表示モードを「0」（ラジオボタン表示）に設定
                    g_intDispMode = enDispMode.eDefault
                    ' Setting the mode again here restores the radio-button layout after the grid
                    ' and DataSet were cleared above.
                    Call setDisplayMode(g_intDispMode)
                Else
                    'データセットにCSVファイルを転記
                    If setCsv2DSet(strCSVFile) Then

                        'データグリッド表示
                        Call setDataGridView()

                        ' The success message is shown before the mode becomes eCsvIn;
                        ' setDisplayMode applies the new mode only after this message closes.
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Information, _
                                                    MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        '表示モードを「1」（CSV表示）に設定
                        g_intDispMode = enDispMode.eCsvIn
                    Else

                        ' When setCsv2DSet returns False, rows it may already have added to
                        ' g_dstData are not cleared here, while the mode falls back to eDefault.
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation, _
                                                MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                        '表示モードを「0」（ラジオボタン表示）に設定
                        g_intDispMode = enDispMode.eDefault

                    End If

                    ' One call applies whichever mode the success or failure branch chose.
                    Call setDisplayMode(g_intDispMode)

                End If

            End If

        Catch ex As Exception
            '例外情報発生時の処理を行う
            subException(Me, ex)
        Finally
            'プログレスバー消去
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            ' The end trace is written after the progress bar is hidden, on every exit path,
            ' including a cancelled prompt.
            WriteLog(clsDefine.enmLogType.LOG_TRACE,
                   "[frmSCRA060001][収入状況通知確認画面]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub

#End Region

End Class
