' Runs the "支給再開登録" (benefit resumption registration) screen, whose buttons drive one shared
' display mode (g_intDispMode) that setDisplayMode turns into which of the decide and file-output
' buttons are visible. Load resets the screen, reads the limit master row and fills g_alReportID
' and g_alReportsParam, which later go to the report output dialog. Load then builds the empty
' typed DataSet g_dstData that every later handler clears and refills. CSV import or display fills
' that DataSet, and setDataGridView copies it into the grid. Decide writes it to the database and
' stores the new serial number into report parameter slot 4 for file output.
Option Explicit On

Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports

Imports KSS3UTIL.clsDefine
Imports KSS3UTIL.clsLogCommon
Imports KSS3UTIL.clsMsgCommon
Imports KSS3UTIL.clsCommon
Imports KSS3UTIL.clsCsvCommon
Imports KSS3.clsCalcCommon
Imports KSS3UTIL.StateChangeDefine
Imports KSS3UTIL.GroupDefine

Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

    '<summary>
    '画面ID
    '</summary>
    Private Const FRM_ID As String = "frmPRMD030001"
    '<summary>
    '課程
    '</summary>
    '<summary>
    '変更届
    '</summary>

    '<summary>
    'ステータス
    '</summary>

    '<summary>
    '単位制フラグ
    '</summary>

    '<summary>
    '帳票ID 支給再開者一覧
    '</summary>
    '<remarks>支給再開者一覧</remarks>

    '<summary>
    '帳票ID 支給再開通知
    '</summary>
    '<remarks>支給再開通知</remarks>

    '<summary>
    'データテーブル
    '</summary>

    '<summary>
    '前回支給額計算用
    '</summary>

    '<summary>
    '現在の画面表示モード(0:初期状態 1:ＣＳＶ取込後 2:決定後 3:表示後)
    '</summary>

    '<summary>
    '上限テーブルデータ行
    '</summary>

    '<summary>
    'DBファイルパス
    '</summary>

    '<summary>
    '処理フォルダパス
    '</summary>

    '<summary>
    '通知書番号
    '</summary>

    '<summary>
    '学校上限月額
    '</summary>

    '＜summary＞
    '単位制フラグ
    '＜/summary＞

    '<summary>
    '帳票ID 
    '</summary>

    '<summary>
    '帳票 ファイル出力パラメータ
    '</summary>

    '<summary>
    '初期処理
    '</summary>
    Private Sub frmPRMD030001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]frmPRMD030001_Load：開始")

            ' subInit runs first so the labels, document number box and notice date are reset
            ' before the mode and grid are set up.
            subInit()

            ' Starting in default mode hides the decide and file-output buttons until data has
            ' been imported or displayed.
            g_intDispMode = enDispMode.eDefault
            setDisplayMode(g_intDispMode)

            'データグリッドビューの設定
            dgvInitialize(dgvList, 1)

            'システム日付初期セット
            sysInitialize(Me)

            ' Only the first returned row is read; an empty result makes the index fail, and the
            ' Catch below passes that exception to subException like any other load error.
            g_drGendoMaster = funcGetGendoMasterData(_strSchoolShu, _strSchoolCource)
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString()


            '帳票ID 追加
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKYUU_SAIKAI_ICHIRAN, _strSchoolShu, "02"))
            ' The report IDs are added in this order, list report first and notice second, and the
            ' whole list is passed unchanged to frmCMFP020001 on file output.
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKYUU_SAIKAI_TSUUCHI, _strSchoolShu, "02"))

            '帳票出力パラメータ
            g_alReportsParam.Add(_strTDFKCode)
            g_alReportsParam.Add(_strSchoolShu)
            g_alReportsParam.Add(_strSchoolCode)
            g_alReportsParam.Add(_strSchoolCource)
            ' Slot 4 starts at 0 and is overwritten with g_intStateSerialNo after a successful
            ' decide, so the order of these six Add calls must stay fixed for that index to keep
            ' pointing here.
            g_alReportsParam.Add(0)
            g_alReportsParam.Add("03")

            ' This runs last and creates g_dstData, so the Clear calls in the button handlers
            ' depend on Load having completed.
            InitMakeTable()

        Catch ex As Exception
            subException(Me, ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]frmPRMD030001_Load：終了")
        End Try
    End Sub

    '<summary>
    'CSV取込ボタン押下
    '</summary>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        ' Receives the name built by funcMakeCSVFileName, then is reused for the search pattern
        ' and finally for the resolved file path.
        Dim strCsvFileName As String = ""

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnCsvIn_Click：開始")

            'プログレスバーの初期化(値のセットと表示)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ（「CSVファイルを取込みますか？」）
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001"), _
                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) _
                                = Windows.Forms.DialogResult.OK Then

                'データグリッドビュー初期化
                dgvList.Rows.Clear()

                'データセットのクリア
                g_dstData.Clear()

                'CSV処理フォルダチェック
                If Not funcCheckFolder(g_strCsvInputPath) Then
                    ' The grid and DataSet were already cleared above, so each early exit drops
                    ' back to default mode, which hides the decide button.
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '取込済みCSVフォルダチェック
                If Not funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                'CSVファイルパス作成(県都道府県コード(3桁)+学校種別(1桁)+学校コード(10桁)+処理対象年度(2桁)_A-19.csv)
                funcMakeCSVFileName(strCsvFileName)

                '作成日付チェック
                strCsvFileName = strCsvFileName.Substring(0, 15) & "*_A-19.csv"
                ' The first 15 characters of the built name are kept as a fixed prefix and the
                ' rest becomes a wildcard before "_A-19.csv", so files with the same prefix but a
                ' different tail all match; getLatestFilePath picks one of them from
                ' g_strCsvInputPath. A built name shorter than 15 characters makes Substring
                ' throw, which the Catch handles.
                strCsvFileName = getLatestFilePath(g_strCsvInputPath, strCsvFileName)

                'CSVファイルが存在するかチェック
                If Not System.IO.File.Exists(strCsvFileName) Then
                    ' No file matched the pattern, so nothing is imported and the screen returns
                    ' to default mode.
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_002"), _
                                MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                'CSVファイル内容をデータセットへ取込む
                If CsvFileInput(strCsvFileName) Then
                    ' Only a successful import moves to eCsvIn, the one mode that shows the decide
                    ' button.
                    g_intDispMode = enDispMode.eCsvIn
                    'ボタンの表示/非表示
                    setDisplayMode(g_intDispMode)

                    'メッセージ「CSVファイルの取込がを完了しました」
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003"), _
                                MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    ' A failed import leaves the screen in default mode, so neither decide nor
                    ' file output can act on partial data.
                    g_intDispMode = enDispMode.eDefault
                    'ボタンの表示/非表示
                    setDisplayMode(g_intDispMode)


                    ' メッセージ、「CSVファイルの取込ができませんでした」表示
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_017"), _
                                MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
            'プログレスバーの非表示化
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnCsvIn_Click：終了")
        End Try
    End Sub

    '<summary>
    '表示ボタン押下
    '</summary>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnDisp_Click：開始")

            'プログレスバーの初期化(値のセットと表示)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ（「表示ます。よろしいですか？」）
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004"), _
                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) _
                            = Windows.Forms.DialogResult.OK Then
                'データグリッドビュー初期化
                dgvList.Rows.Clear()

                'データセットのクリア
                g_dstData.Clear()

                ' The mode is set before the search because DataSearch receives it as an argument.
                g_intDispMode = enDispMode.eDisp

                ' 表示データ検索
                DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, "")

                ' The emptiness check looks at T_JKSDAITYO_BASE. setDataGridView still runs
                ' afterwards, and it clears the grid before filling it from T_SHINSEIINFO.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' メッセージ（表示可能な支給再開者一覧はありません）
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005"), _
                                    MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' With nothing to show, the screen falls back to default mode so file output
                    ' is hidden again.
                    g_intDispMode = enDispMode.eDefault
                End If

                '支給再開情報を表示する
                setDataGridView()

                'ボタンの表示/非表示
                setDisplayMode(g_intDispMode)
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
            'プログレスバーの非表示化
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnDisp_Click：終了")
        End Try
    End Sub

    '<summary>
    '決定ボタン押下
    '</summary>
    Private Sub btnDecide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' Passed to UpdateDB, but its value is not read again in this handler.
        Dim intUpdate As Integer = 0
        ' Snapshot of the mode before the update, so a failed UpdateDB can restore the same button
        ' layout.
        Dim intdispNo As Integer = g_intDispMode

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnDecide_Click：開始")

            'プログレスバーの初期化(値のセットと表示)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '確認メッセージ
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_006"), _
                                MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) _
                            = Windows.Forms.DialogResult.OK Then

                '文書番号チェック
                If Not CheckSetValue(txtCBunSyoNoOk.Text) Then
                    ' The document number is required; the check stops before any database work,
                    ' and the Finally still hides the progress bar.
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_007", "文書番号"), _
                                      MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' The limit is counted in bytes by CheckByteCount, not in characters, so a shorter
                ' text in wide characters can still exceed 40.
                If Not CheckByteCount(txtCBunSyoNoOk.Text, 40) Then
                    funcShowMsgWarning(GetMessage(FRM_ID, "MSG_008", "文書番号", "40"), _
                                        MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' TABチェック
                If clsCommon.ContainsVbTabInTextControl(Me, False) Then
                    Exit Sub
                End If


                '支給再開情報の状態管理を更新する
                If UpdateDB(intUpdate) Then
                    ' The serial number from the update goes into report parameter slot 4, so a
                    ' later file output uses the notice number that was just registered.
                    g_alReportsParam(4) = g_intStateSerialNo
                    '更新した情報の再表示
                    setDataGridView()

                    ' Re-applies whatever g_intDispMode now holds; this handler does not assign it
                    ' on the success path.
                    setDisplayMode(g_intDispMode)

                Else
                    funcShowMsgErr(GetMessage(FRM_ID, "MSG_009"), _
                                MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' Restores the mode captured at entry, so the buttons match what was shown
                    ' before the attempt.
                    g_intDispMode = intdispNo
                    setDisplayMode(g_intDispMode)
                End If
            End If
        Catch ex As Exception
            subException(Me, ex)
        Finally
            'プログレスバーの非表示化
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnDecide_Click：終了")
        End Try
    End Sub


    '<summary>
    '閉じるボタン押下
    '</summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' This handler has no Try block, so an exception here is not routed to subException.
        WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnClose_Click：開始")

        '確認メッセージ（「画面を閉じますか？」）
        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_010"), _
                            MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) _
                        = Windows.Forms.DialogResult.OK Then
            '自画面を閉じる
            Me.Close()
        End If

        WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnClose_Click：終了")
    End Sub

    '<summary>
    'ファイル出力ボタンクリック
    '</summary>
    Private Sub btnFileOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFileOut.Click
        ' Stays True when the mode is neither eDecide nor eDisp, because neither branch below
        ' changes it then.
        Dim blnChk As Boolean = True
        Dim frmFile As frmCMFP020001

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnFileOut_Click：開始")
            'プログレスバーの初期化(値のセットと表示)
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'ファイル出力
            If g_intDispMode = enDispMode.eDisp Then
                '確認メッセージ
                If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_011"), _
                                    MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) _
                                = Windows.Forms.DialogResult.Yes Then

                    '文書番号チェック
                    If IsNothing(txtCBunSyoNoOk.Text) OrElse Trim(txtCBunSyoNoOk.Text) = "" Then
                        ' Unlike the decide path, this check uses Trim, so a number made only of
                        ' spaces is also rejected.
                        funcShowMsgWarning(GetMessage(FRM_ID, "MSG_007", "文書番号"), _
                                          MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' The limit message is taken from the clsCsvCommon message set, not from this
                    ' screen's FRM_ID set.
                    If Not clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) Then
                        funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_008", "文書番号", "40"), _
                                            MessageBoxIcon.Warning, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If

                    ' TABチェック
                    If clsCommon.ContainsVbTabInTextControl(Me, False) Then
                        ' A tab in any text control ends the handler here, before the update and
                        ' before the output dialog.
                        Exit Sub
                    End If
                    '「支給再開情報」更新
                    If UpdateShinseiInfo() Then
                        ' A No answer or a failed update does not stop the handler; execution
                        ' still reaches the output dialog below. Only the validation exits above
                        ' skip it.
                        funcShowMsgInformation(GetMessage(FRM_ID, "MSG_012"), _
                                    MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        funcShowMsgErr(GetMessage(FRM_ID, "MSG_013"), _
                                MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If

            ' Decided data passes True to the output dialog and displayed data passes False; any
            ' other mode keeps the initial True.
            If g_intDispMode = enDispMode.eDecide Then
                blnChk = True
            ElseIf g_intDispMode = enDispMode.eDisp Then
                blnChk = False
            End If

            frmFile = New frmCMFP020001(g_alReportID, g_alReportsParam, blnChk)

            ' ShowDialog blocks until the output dialog closes, and the dialog is disposed right
            ' after it returns.
            frmFile.ShowDialog()
            frmFile.Dispose()
        Catch ex As Exception
            subException(Me, ex)
        Finally
            ' The cursor is reset on every exit, in case the output dialog or the update changed
            ' it.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            'プログレスバーの非表示化
            subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]btnFileOut_Click：終了")
        End Try
    End Sub

    '<summary>
    '画面初期情報セット用処理
    '</summary>
    Private Sub subInit()
        Try
            ' Errors are rethrown to the caller, so in Load they end up in subException.
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]subInit：開始")

            '画面の大きさをPCの画面サイズにする
            Me.WindowState = FormWindowState.Maximized

            ' 都道府県名をラベルに表示
            lblTDFKName.Text = "都道府県名：" & _strTDFKName
            ' 処理対象年度をラベルに表示
            lblTargetYear.Text = "処理対象年度：" & _strShoriNendo
            ' 学校名称をラベルに表示
            lblSchool.Text = "学校名称：" & _strSchoolName
            '文書番号（決定）のクリア
            txtCBunSyoNoOk.Clear()
            '通知日(締め日)設定
            dtpNoticeDay.Text = ""

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]subInit：終了")
        End Try
    End Sub

    '<summary>
    'ボタンの表示非表示を行う
    '</summary>
    '<param name="p_intDispMode">画面表示モード</param>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setDisplayMode：開始")

            ' eDecide and eDisp produce the same layout, decide hidden and file output shown. A
            ' value that matches no Case leaves the buttons as they were. Freezing column 3 keeps
            ' columns 0 to 3 visible during horizontal scrolling in every mode.
            Select Case p_intDispMode
                Case enDispMode.eDefault  '初期化時
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eCsvIn  'ＣＳＶ取込後
                    btnDecide.Show()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDecide  '決定後
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDisp  '表示後
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setDisplayMode：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one grid row per T_SHINSEIINFO row, joining each to its T_JKSDAITYO_BASE row by
    ''' CERTIFICATION_ID.
    ''' </summary>
    Private Sub setDataGridView()
        Dim strCertificationId As String = ""
        Dim strCreditFlag As String = ""

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setDataGridView：開始")

            ' Scroll bars are turned off while rows are added and switched back to Both at the
            ' end.
            dgvList.Rows.Clear()
            dgvList.ScrollBars = ScrollBars.None

            With g_dstData.Tables("T_SHINSEIINFO")
                Dim drData() As DataRow
                Dim drCopy() As DataRow

                For i As Integer = 0 To .Rows.Count - 1
                    'データグリッドビューにトランザクションデータをセットする
                    strCertificationId = .Rows(i)("CERTIFICATION_ID").ToString
                    ' The ID is quoted into the Select filter, and only the first match is used.
                    ' If g_dstData has no matching row, drData(0) throws and the exception is
                    ' rethrown.
                    drData = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                    ' The status shown comes from g_dstCopy, while name, course and credit flag
                    ' come from the current g_dstData row with the same ID.
                    drCopy = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                    ' Only a flag of "1" is translated through the code master; for example, "0"
                    ' or an empty value shows a blank cell.
                    If drData(0)("CREDIT_FLAG").ToString() = "1" Then
                        strCreditFlag = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drData(0)("CREDIT_FLAG").ToString())
                    Else
                        strCreditFlag = ""
                    End If


                    ' The eight values are given by position, so their order must match the grid's
                    ' column order: ID, change type, status, name, course, credit flag, start
                    ' year-month, remarks.
                    dgvList.Rows.Add(strCertificationId, _
                                    clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, .Rows(i)("APPLY_KUBUN").ToString), _
                                    clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drCopy(0)("CERTIFICATE_STATUS").ToString), _
                                    drData(0)("NAME").ToString, _
                                    clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drData(0)("COURSE").ToString), _
                                    strCreditFlag, _
                                    clsCommon.cnvDateYearMonth(.Rows(i)("START_YM").ToString), _
                                    .Rows(i)("BIKOU").ToString)

                Next
            End With
            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setDataGridView：終了")
        End Try
    End Sub
    '<summary>
    'データセットのテーブルスキーマ設定
    '</summary>
    Private Sub InitMakeTable()
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]InitMakeTable：開始")

            ' A new DataSet replaces any previous one, so tables and rows from earlier use are
            ' discarded.
            g_dstData = New DataSet

            'テーブルスキーマを取得し、データセットへセット
            '1.T_STATE_MANAGE
            Dim drStateManage As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Every table gets its database schema plus an extra Decimal ROW_ID column that is not
            ' part of that schema.
            drStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '2.T_SHINSEIINFO
            Dim drShinseiInfo As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            drShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '3.T_JKSDAITYO_BASE
            Dim drBase As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            drBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' Only the base table also gets an extra Decimal STATUS column.
            drBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))

            '4.T_JKSDAITYO_STATE
            Dim drState As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            drState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '5.T_JKSDAITYO_DETAIL
            Dim drDetail As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            drDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '6.T_JKSDAITYO_TEISHI
            Dim drTeisi As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            drTeisi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '7.T_JKSDAITYO_KASAN
            Dim drKasan As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            drKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            'T_JKSDAITYO_UNITS
            Dim drUnits As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            drUnits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '8.T_GROUP_INFO
            Dim drGroup As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            drGroup.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            '9.T_SHINSEIINFO_BEF_KINGAKU
            Dim drKingakuBase As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU")
            drKingakuBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '10.T_SHINSEIINFO_BEF_KINGAKU_DTL
            Dim drKingakuDtl As DataTable = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU_DTL")
            drKingakuDtl.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Eleven tables are added under their database table names, and the other handlers
            ' look them up by those names.
            g_dstData.Tables.Add(drStateManage)
            g_dstData.Tables.Add(drShinseiInfo)
            g_dstData.Tables.Add(drBase)
            g_dstData.Tables.Add(drState)
            g_dstData.Tables.Add(drDetail)

            g_dstData.Tables.Add(drTeisi)
            g_dstData.Tables.Add(drKasan)
            g_dstData.Tables.Add(drUnits)
            g_dstData.Tables.Add(drGroup)
            g_dstData.Tables.Add(drKingakuBase)
            g_dstData.Tables.Add(drKingakuDtl)

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]InitMakeTable：終了")
        End Try
    End Sub

    '<summary>
    '申請書情報データセットへの設定処理（前回支給額）
    '</summary>
    '<param name="p_dtDetail">支給月額・支給年額計算用データセット</param>
    '<param name="p_strCertificationId">認定ID</param>
    '<param name="p_intSerialNo">通知書番号</param>
    '<param name="p_dtStartYm">支給開始月</param>
    Private Sub setShinseiInfo_BefKingaku(ByVal p_dtDetail As DataTable, _
                                        ByVal p_strCertificationId As String, _
                                        ByVal p_intSerialNo As Integer, _
                                        ByVal p_dtStartYm As Date)
        ' Builds one row of previous payment amounts for a single certification and adds it to
        ' T_SHINSEIINFO_BEF_KINGAKU.
        Dim intTargetNendo As Integer
        Dim drShinseiInfoBef As DataRow

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setShinseiInfo_BefKingaku：開始")
            ' The target year is the processing year, and the yearly totals below are calculated
            ' for that same year.
            intTargetNendo = _intShoriNendo

            ' 申請書情報（前回支給額）
            drShinseiInfoBef = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").NewRow

            ' ROW_ID is not assigned in this method.
            drShinseiInfoBef("CERTIFICATION_ID") = p_strCertificationId                           ' 認定ID
            drShinseiInfoBef("SERIAL_NUMBER") = p_intSerialNo                                     ' 通知書番号
            drShinseiInfoBef("TARGET_YEAR") = intTargetNendo                                      ' 対象年度

            ' Codes 1 to 4 select the fee, reduction, payment and additional amounts for the start
            ' month, and code 5 selects the monthly total. The same codes are passed to the yearly
            ' calculation below.
            drShinseiInfoBef("FEES_AMOUNT_1") = funcGetSikyuGetsugaku(p_dtStartYm, _
                                                            p_dtDetail, 1, p_strCertificationId)  ' （月額）授業料
            drShinseiInfoBef("REDUCE_AMOUNT_1") = funcGetSikyuGetsugaku(p_dtStartYm, _
                                                            p_dtDetail, 2, p_strCertificationId)  ' （月額）授業料減免額
            drShinseiInfoBef("PAY_AMOUNT_1") = funcGetSikyuGetsugaku(p_dtStartYm, _
                                                            p_dtDetail, 3, p_strCertificationId)  ' （月額）入学考査料・入学料
            drShinseiInfoBef("ADD_AMOUNT_1") = funcGetSikyuGetsugaku(p_dtStartYm, _
                                                            p_dtDetail, 4, p_strCertificationId)  ' （月額）教科書・教材・学用品等
            drShinseiInfoBef("TOTAL_AMOUNT_1") = funcGetSikyuGetsugaku(p_dtStartYm, _
                                                            p_dtDetail, 5, p_strCertificationId)


            ' The yearly totals take the processing year instead of the start month, but use the
            ' same detail table and certification ID as the monthly amounts.
            drShinseiInfoBef("FEES_TOTAL") = funcGetSikyuNendogaku(intTargetNendo, _
                                                            p_dtDetail, 1, p_strCertificationId)  ' 年額授業料
            drShinseiInfoBef("REDUCE_TOTAL") = funcGetSikyuNendogaku(intTargetNendo, _
                                                            p_dtDetail, 2, p_strCertificationId)  ' 年額授業料減免額
            drShinseiInfoBef("PAY_TOTAL") = funcGetSikyuNendogaku(intTargetNendo, _
                                                            p_dtDetail, 3, p_strCertificationId)  ' 年額入学考査料・入学料
            drShinseiInfoBef("ADD_TOTAL") = funcGetSikyuNendogaku(intTargetNendo, _
                                                            p_dtDetail, 4, p_strCertificationId)  ' 年額教科書・教材・学用品等
            drShinseiInfoBef("ALL_TOTAL") = funcGetSikyuNendogaku(intTargetNendo, _
                                                            p_dtDetail, 5, p_strCertificationId)  ' 年額合計計

            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Rows.Add(drShinseiInfoBef)

            ' AcceptChanges marks the new row, and any other pending row in this table, as
            ' Unchanged, so it no longer counts as an Added row.
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmPRMD030001][支給再開登録]setShinseiInfo_BefKingaku：終了")
        End Try
    End Sub
End Class
