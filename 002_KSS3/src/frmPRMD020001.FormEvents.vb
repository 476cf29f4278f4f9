''' <summary>
''' 支給停止登録
''' </summary>
Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region "定数"

    ''' <summary>課程</summary>
    Private Const C_CATEGORY_COURSE As String = "課程"

    ''' <summary>変更届</summary>
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"

    ''' <summary>ステータス</summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"

    ''' <summary>単位制フラグ</summary>
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

    ''' <summary>帳票設定(支給停止一覧)</summary>
    Private Const C_REPORT_ID_SHIKYUU_TEISHI_ICHIRAN As String = "支給停止者一覧"

    ''' <summary>帳票設定(支給停止通知)</summary>
    Private Const C_REPORT_ID_SHIKYUU_TEISHI_TSUUCHI As String = "支給停止通知"
#End Region

#Region "変数"


#End Region



    '''<summary>
    '''フォームロード
    '''</summary>
    Private Sub frmPRMD020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Every step below runs in order inside one Try. subInit fills the labels, the mode hides
        ' the action buttons, the grid and screen are initialised, and then the report lists and
        ' DataSet are prepared. Any exception goes to clsCommon.subException with this form. The
        ' remaining steps are then skipped, and the end trace is still written in Finally.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]frmPRMD020001_Load：開始", Nothing)

            'メニューから渡されたパラメータを保持
            subInit()

            '表示モードの設定
            g_intDispMode = enDispMode.eDefault
            ' The form always opens in eDefault. Both Decide and FileOut stay hidden until a CSV
            ' import or a search switches the mode.
            setDisplayMode(g_intDispMode)

            'DataGridView初期化
            clsCommon.dgvInitialize(Me.dgvList, 1)

            '画面の初期化
            clsCommon.sysInitialize(Me)

            ' 支給限度額月額の取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first row of the limit master for the current school type and course is
            ' used. If the lookup returns no rows, index 0 throws, Load falls into the Catch, and
            ' the report lists and InitMakeTable below are never set up.
            g_strGendogaku = g_drGendoMaster(0).Item("MONTH_GENDO").ToString


            '帳票参照渡しデータ設定
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKYUU_TEISHI_ICHIRAN,
                                        clsDefine._strSchoolShu,
                                        "02"))
            ' The report IDs are added in a fixed order: index 0 is the stop list and index 1 is
            ' the stop notice. The same "02" reason code used here is also stored as the last
            ' report parameter.
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKYUU_TEISHI_TSUUCHI,
                                       clsDefine._strSchoolShu,
                                       "02"))
            ' The positions of g_alReportsParam matter: 0 prefecture, 1 school type, 2 school
            ' code, 3 course, 4 serial number, 5 reason code. btnDecide_Click overwrites Item(4),
            ' so inserting or reordering entries here would make it replace the wrong value.
            g_alReportsParam.Add(clsDefine._strTDFKCode)                     '都道府県コード
            g_alReportsParam.Add(clsDefine._strSchoolShu)                    '学校種コード
            g_alReportsParam.Add(clsDefine._strSchoolCode)                   '学校コード
            g_alReportsParam.Add(clsDefine._strSchoolCource)                 '課程コード
            ' The serial number stays 0 until a successful Decide copies g_intStateSerialNo into
            ' this slot. A preview opened after only a search therefore still carries 0.
            g_alReportsParam.Add(0)                                          'シリアル番号(初期値0で設定)
            ' This is the same reason code that was passed to ConvReportId for both report IDs
            ' above.
            g_alReportsParam.Add("02")                                       '申請状況制御事由

            'データセットの設定   
            Call Me.InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]frmPRMD020001_Load：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' CSV取込処理
    ''' </summary>
    Private Sub btnCsvIn_Click(sender As System.Object, e As System.EventArgs) Handles btnCsvIn.Click

        ' funcMakeCSVFileName fills this path. It must end up at least 15 characters long, or the
        ' Substring below throws and the import ends in the Catch.
        Dim strFilePath As String = ""   'CSV取込対象ファイルパス

        ' The progress display shown here is hidden in Finally. Every Exit Sub inside the Try
        ' therefore still releases it.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnCsvIn_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' 確認メッセージ
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' 初期化
                Me.dgvList.Rows.Clear()
                ' The previous grid rows and DataSet rows are discarded as soon as the user
                ' confirms. This happens even if a folder check or the file lookup fails
                ' afterwards, which is why each failure path below resets the mode to eDefault.
                ' Clear removes rows only, so the table schemas built by InitMakeTable remain.
                g_dstData.Clear()

                '【CSV入力パス】フォルダが存在する場合
                If clsCommon.funcCheckFolder(g_strCsvInputPath) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If
                '【取込済みCSV保存パス】フォルダが存在する場合
                If clsCommon.funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '保存ファイル名の設定
                clsCsvCommon.funcMakeCSVFileName(strFilePath)
                ' The generated name becomes a search pattern rather than a file name. Its first
                ' 15 characters are kept, and "*_A-17.csv" is appended, so any file in the input
                ' folder that starts with those 15 characters and ends in _A-17.csv can match.
                ' getLatestFilePath then picks the latest of them.
                strFilePath = strFilePath.Substring(0, 15) & "*_A-17.csv"

                '指定フォルダ内の最新のファイルを取得
                strFilePath = clsCommon.getLatestFilePath(g_strCsvInputPath, strFilePath)

                ' The returned path is accepted only if it names an existing file. Otherwise the
                ' user sees the MSG_002 warning and the form stays in default mode.
                If IO.File.Exists(strFilePath) = False Then
                    ' 対象ファイルが存在しない場合
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                Else
                    ' 上記以外
                    If CsvFileInput(strFilePath) = True Then
                        ' 全件エラーチェック成功した場合
                        g_intDispMode = enDispMode.eCsvIn
                        ' eCsvIn shows only the Decide button. Imported rows can be registered,
                        ' but the print button appears only after a decide or a search.
                        setDisplayMode(g_intDispMode)
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        ' 全件エラーチェック成功しなかった場合
                        g_intDispMode = enDispMode.eDefault
                        setDisplayMode(g_intDispMode)
                        ' When CsvFileInput returns False, the Decide button stays hidden. Nothing
                        ' from this import can then be registered.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If

        Catch ex As Exception
            ' An exception anywhere in the import is reported here. The Finally below still hides
            ' the progress display and logs the end.
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnCsvIn_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 表示ボタン
    ''' </summary>
    Private Sub btnDisp_Click(sender As System.Object, e As System.EventArgs) Handles btnDisp.Click

        ' The Display button runs a fresh search of existing data into g_dstData and shows the
        ' result in the grid. Cancelling the confirmation leaves the current grid and mode
        ' untouched.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnDisp_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージ表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' 初期化
                Me.dgvList.Rows.Clear()
                ' The mode is set to eDisp before the search because DataSearch receives it as an
                ' argument. It is switched back to eDefault below when nothing is found.
                g_dstData.Clear()
                g_intDispMode = enDispMode.eDisp       'モード（3：検索後）設定
                ' データを取得
                Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, "")

                '検索結果0件の場合メッセージ表示
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' The zero-result check reads T_JKSDAITYO_BASE, while setDataGridView builds
                    ' rows from T_SHINSEIINFO. With no base rows the form returns to default mode,
                    ' so both action buttons are hidden.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                End If

                ' データグリッドビュー設定
                Call setDataGridView()
                'ボタンの表示・非表示設定
                Call setDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            ' An exception from DataSearch or setDataGridView is reported here. The mode set above
            ' may then already be eDisp without the buttons having been refreshed.
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnDisp_Click：終了", Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' 決定ボタン
    ''' </summary>
    Private Sub btnDecide_Click(sender As System.Object, e As System.EventArgs) Handles btnDecide.Click
        ' This count starts at 0 and is handed to UpdateDB. It is not read again in this method.
        Dim intShikyuuRectNo As Integer = 0    '取消フラグを更新するレコード数
        ' The mode is saved before UpdateDB runs so that a failed write can put the buttons back
        ' as they were. On success, the grid and buttons instead follow whatever mode
        ' g_intDispMode holds after UpdateDB.
        Dim intDispModeBack As Integer = g_intDispMode

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnDecide_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'メッセージ表示
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' 「→文書番号」必須チェック
                If clsCommon.CheckSetValue(txtCBunSyoNoOk.Text) = False Then
                    ' 必須入力エラー
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Exit Sub inside the Try still runs the Finally, so the progress display is
                    ' hidden and the end is logged.
                    Exit Sub
                End If

                ' 桁数チェック (40バイト以内)
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    '入力桁数エラー
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "文書番号", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' Any text control containing a tab cancels the decide. No message is shown from
                ' this method in that case.
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    Exit Sub
                End If

                ' Nothing is written until the required check, the byte-length check and the tab
                ' check have all passed. On success, index 4 of the report parameters receives
                ' g_intStateSerialNo, so a later print preview targets the batch that was just
                ' registered.
                If UpdateDB(intShikyuuRectNo) = True Then
                    'DB書込成功時
                    '帳票出力するシリアルNOを設定
                    g_alReportsParam.Item(4) = g_intStateSerialNo      'シリアル番号
                    ' データグリッドビュー設定
                    Call setDataGridView()
                    'ボタンの表示・非表示設定
                    Call setDisplayMode(g_intDispMode)

                Else
                    '失敗時
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' After a failed write, the mode is restored from the saved value, so the
                    ' Decide button stays available for a retry.
                    g_intDispMode = intDispModeBack
                    Call setDisplayMode(g_intDispMode)
                    Exit Sub

                End If

            End If

        Catch ex As Exception
            ' An exception from UpdateDB or the grid refresh ends here. The mode is then not
            ' restored from intDispModeBack.
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' This handler has no Try. It only logs, asks for confirmation and closes.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnClose_Click：開始", Nothing)
        ' The question's default button is Button2, which is Cancel. Pressing Enter on the dialog
        ' therefore keeps the form open, as with the other confirmations here.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnClose_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' トータルデータ書き込み処理
    ''' </summary>
    Private Sub btnFileOut_Click(sender As System.Object, e As System.EventArgs) Handles btnFileOut.Click
        ' The flag starts True and is changed only for eDecide (True) and eDisp (False). Any other
        ' mode reaching the preview keeps True.
        Dim bolKakuteiFlg As Boolean = True

        Try

            ' Printing has two stages. After a search, the document number can first be written to
            ' the application info, and then the preview opens. After a decide, the preview opens
            ' directly.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnFileOut_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Only eDisp, the post-search mode, asks whether to write the document number.
            ' Answering No skips the write but still opens the preview. For example, eDisp with No
            ' opens the preview with bolKakuteiFlg False and the serial number still at its
            ' current value.
            If g_intDispMode = enDispMode.eDisp Then

                'メッセージ表示
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                    ' 「→文書番号」必須チェック
                    If IsNothing(txtCBunSyoNoOk.Text) OrElse Trim(txtCBunSyoNoOk.Text) = "" Then
                        ' 必須入力エラー
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' 桁数チェック (40バイト以内)
                    If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                        '入力桁数エラー
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_008", "文書番号", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' As in Decide, a tab in any text control stops the process here without a
                    ' message. This also skips the preview.
                    If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                        Exit Sub
                    End If

                    'DB書込処理
                    If (UpdateShinseiInfo() = True) Then

                        ' メッセージ表示(完了)
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        '失敗時
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If

                End If
            End If

            '支給停止一覧表示データ指定
            If g_intDispMode = enDispMode.eDecide Then
                ' eDecide means the rows were just registered, so the preview receives True.
                bolKakuteiFlg = True
            ElseIf g_intDispMode = enDispMode.eDisp Then
                ' eDisp means the rows came from a search, so the preview receives False.
                bolKakuteiFlg = False
            End If

            '帳票印刷プレビュー
            Using Repo As New frmCMFP020001(g_alReportID, g_alReportsParam, bolKakuteiFlg)
                ' The preview is modal, and Using disposes it once it closes. It receives the same
                ' ArrayList objects held by this form, including the serial number set by Decide.
                Repo.ShowDialog()
            End Using

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' The cursor is reset to the default in every outcome, together with hiding the
            ' progress display.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub

#Region "データグリッドビュー操作の開始"
#End Region

#Region "単独メソッド"

    ''' <summary>
    ''' フォーム起動時の初期処理
    ''' </summary>
    Private Sub subInit()

        ' Any failure here is rethrown and handled by the Catch in the Load handler.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]subInit：開始", Nothing)

            '最大化表示
            Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

            ' 学校情報を表示
            lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            ' The header labels are filled once from the shared session values. They are not
            ' refreshed after Load.
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            ' 各項目の初期化
            txtCBunSyoNoOk.Clear()
            dtpNoticeDay.Text = ""

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]subInit：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' ボタンの表示・非表示処理
    ''' </summary>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)

        ' The mode decides which of the two action buttons is visible. eDefault shows neither,
        ' eCsvIn shows only Decide, and eDecide and eDisp show only FileOut.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setDisplayMode：開始", Nothing)

            ' A mode value matching none of the cases leaves the buttons as they were.
            Select Case p_intDispMode
                Case enDispMode.eDefault
                    '初期
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    ' Freezing column 3 also keeps every column to its left fixed. With the order
                    ' used in setDataGridView, the ID, change-notice type, status and name columns
                    ' stay visible during horizontal scrolling. This is set the same way in every
                    ' mode.
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eCsvIn
                    'CSV入力後
                    btnDecide.Show()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDecide
                    '決定後
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDisp
                    '検索後
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

            End Select


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setDisplayMode：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' DataGridViewに値を表示する
    ''' </summary>
    Private Sub setDataGridView()
        ' One grid row is built for each T_SHINSEIINFO row. The name, course and credit flag come
        ' from the matching T_JKSDAITYO_BASE row in g_dstData, and the status before the change
        ' comes from the same table in g_dstCopy.
        Dim strCertificationid As String = ""
        Dim strCreditFlag As String = ""
        Dim drJyougenDaityou() As DataRow      'データ格納用
        Dim drShinseiInfo() As DataRow         '申請情報データ格納用

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setDataGridView：開始", Nothing)

            '初期化
            Me.dgvList.Rows.Clear()
            ' Scroll bars are turned off while rows are added and restored to both directions once
            ' the loop completes.
            dgvList.ScrollBars = ScrollBars.None

            With g_dstData.Tables("T_SHINSEIINFO")

                For i As Integer = 0 To .Rows.Count - 1
                    ' Both lookups below use element 0. Every application row therefore needs at
                    ' least one row with the same certification ID in g_dstData and in g_dstCopy,
                    ' or an exception is rethrown to the caller.
                    strCertificationid = .Rows(i)("CERTIFICATION_ID").ToString
                    'DataSet内の支給条件変更届よりデータ抽出
                    drJyougenDaityou = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationid & "'")
                    'DataSet内のコピー前データより変更前の資格認定ステータスをデータ抽出
                    drShinseiInfo = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationid & "'")

                    ' Credit-flag text is shown only for the value "1". Any other value, including
                    ' an empty one, leaves the column blank.
                    If drJyougenDaityou(0)("CREDIT_FLAG").ToString() = "1" Then
                        'コード名称変換（単位制フラグ）
                        strCreditFlag = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drJyougenDaityou(0)("CREDIT_FLAG").ToString)
                    Else
                        strCreditFlag = ""
                    End If

                    With Me.dgvList

                        ' The eight values must follow the grid's column order: ID, change-notice
                        ' type, prior status, name, course, credit flag, start year-month and
                        ' remarks. Index 3, the name, is the last frozen column.
                        .Rows.Add(
                            strCertificationid, _
                            clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, g_dstData.Tables("T_SHINSEIINFO").Rows(i)("APPLY_KUBUN").ToString), _
                            clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drShinseiInfo(0)("CERTIFICATE_STATUS").ToString), _
                            drJyougenDaityou(0)("NAME").ToString, _
                            clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJyougenDaityou(0)("COURSE").ToString), _
                            strCreditFlag, _
                            clsCommon.cnvDateYearMonth(g_dstData.Tables("T_SHINSEIINFO").Rows(i)("START_YM").ToString), _
                            g_dstData.Tables("T_SHINSEIINFO").Rows(i)("BIKOU").ToString
                        )
                    End With
                Next i
            End With

            ' The scroll bars are restored only after the whole loop succeeds. If a row throws,
            ' they stay off.
            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データベースをテーブル単位で作成する（カラム情報とレコード情報を含む）
    ''' </summary>
    Private Sub InitMakeTable()

        ' g_dstData is built from the schemas of eleven tables read from g_strSchoolFile. Each
        ' table gets an extra Decimal ROW_ID column, and T_JKSDAITYO_BASE also gets a STATUS
        ' column. The tables are created empty and later filled by the import or the search.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]InitMakeTable：開始", Nothing)

            ' A new DataSet replaces any previous one. The Clear calls in the import and search
            ' handlers later reuse these tables rather than rebuilding them.
            g_dstData = New DataSet()

            Dim dtStateManage As DataTable          '処理状況管理テーブルデータ格納用
            Dim dtShinseiInfo As DataTable          '申請情報テーブルデータ格納用
            Dim dtJyougen As DataTable              '上限額テーブルデータ格納用
            Dim dtStatus As DataTable               'T_JKSDAITYO_STATEテーブルデータ格納用
            Dim dtShikyuu As DataTable               '支給額テーブルデータ格納用
            Dim dtTeishi As DataTable               '停止テーブルデータ格納用
            Dim dtKasan As DataTable               '加算額テーブルデータ格納用
            Dim dtUnits As DataTable               '単位数格納用
            Dim dtGroup As DataTable               'グループ情報テーブルデータ格納用
            Dim dtBef As DataTable                 '更新前申請情報　額テーブルデータ格納用
            Dim dtBefDtl As DataTable               '更新前申請情報　額詳細テーブルデータ格納用

            ' DataTableの定義を取得
            dtStateManage = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")

            '処理状況管理TBL登録処理の為、連番を新たに追加
            dtStateManage.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtShinseiInfo = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")

            '支給条件変更届テーブルへの登録処理の為、連番を新たに追加
            dtShinseiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtJyougen = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")

            '支給条件変更届テーブルへの登録処理の為、連番であるROW_ID、ステータス用のSTATUSを新たに追加
            dtJyougen.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            ' STATUS is added only to the base table. It is not part of the schema read from the
            ' file.
            dtJyougen.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtStatus = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")

            '更新時削除処理・挿入処理用の為、連番を新たに追加
            dtStatus.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtShikyuu = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")

            '更新時挿入処理用の為、連番を新たに追加
            dtShikyuu.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtTeishi = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")

            '更新時挿入処理用の為、連番を新たに追加
            dtTeishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtKasan = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")

            '更新時挿入処理用の為、連番を新たに追加
            dtKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtUnits = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")

            '登録・更新時挿入処理用の為、連番を新たに追加
            dtUnits.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtGroup = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")

            '更新時削除・挿入処理用の為、連番を新たに追加
            dtGroup.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtBef = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU")

            '更新時挿入処理用の為、連番を新たに追加
            dtBef.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' DataTableの定義を取得
            dtBefDtl = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU_DTL")

            '更新時挿入処理用の為、連番を新たに追加
            dtBefDtl.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            '空のテーブルをDataSetに追加
            g_dstData.Tables.Add(dtStateManage)
            ' All tables must be added here, because other methods look them up by name, for
            ' example T_SHINSEIINFO, T_JKSDAITYO_BASE and T_SHINSEIINFO_BEF_KINGAKU.
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtJyougen)
            g_dstData.Tables.Add(dtStatus)
            g_dstData.Tables.Add(dtShikyuu)
            g_dstData.Tables.Add(dtTeishi)
            g_dstData.Tables.Add(dtKasan)
            g_dstData.Tables.Add(dtUnits)
            g_dstData.Tables.Add(dtGroup)
            g_dstData.Tables.Add(dtBef)
            g_dstData.Tables.Add(dtBefDtl)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]InitMakeTable：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 変更前申請情報-額・詳細テーブルに書き込む
    ''' </summary>
    ''' <param name="p_dtDetail">書き込むデータが含まれたデータテーブル</param>
    ''' <param name="p_strCertificationId">資格認定ID</param>
    ''' <param name="p_intSerialNo">シリアルNo</param>
    Private Sub setShinseiInfo_BefKingaku(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer, ByVal p_dtStartYm As Date)
        ' One row of before-change amounts is built for a certification ID and serial number. Kind
        ' codes 1 to 5, as labelled in the inline comments, select which amount clsCalcCommon
        ' returns. Monthly figures are taken at the start month, and totals are taken for the
        ' processing year.
        Dim drBefKingaku As DataRow          '変更前申請情報-額テーブルデータ格納用
        Dim intShinseiNendo As Int32

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setShinseiInfo_BefKingaku：開始", Nothing)

            '申請年度
            intShinseiNendo = clsDefine._intShoriNendo

            '変更前申請情報-額テーブル
            drBefKingaku = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").NewRow

            drBefKingaku("CERTIFICATION_ID") = p_strCertificationId   '資格認定ID
            drBefKingaku("SERIAL_NUMBER") = p_intSerialNo     'シリアル番号
            drBefKingaku("TARGET_YEAR") = intShinseiNendo     '処理対象年度
            '第一回（4月分）
            drBefKingaku("FEES_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 1, p_strCertificationId)       '授業料月額
            drBefKingaku("REDUCE_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 2, p_strCertificationId)       '半額月額
            drBefKingaku("PAY_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 3, p_strCertificationId)       '支給月額
            drBefKingaku("ADD_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 4, p_strCertificationId)       '加算額月額
            drBefKingaku("TOTAL_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 5, p_strCertificationId)       '上限額月額

            '合計額(4月~3月)
            drBefKingaku("FEES_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 1, p_strCertificationId)       '授業料
            drBefKingaku("REDUCE_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 2, p_strCertificationId)       '半額
            drBefKingaku("PAY_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 3, p_strCertificationId)       '高等部等就学支給額
            drBefKingaku("ADD_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 4, p_strCertificationId)       '加算額
            drBefKingaku("ALL_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 5, p_strCertificationId)       '上限額
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Rows.Add(drBefKingaku)
            ' AcceptChanges right after Add marks the new row Unchanged rather than Added. Code
            ' that later selects rows by RowState will not treat it as a new row.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").AcceptChanges()


        Catch ex As Exception
            ' Failures are rethrown so that the calling method decides how to report them.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][支給停止登録]setShinseiInfo_BefKingaku：終了", Nothing)
        End Try

    End Sub

#End Region

End Class
