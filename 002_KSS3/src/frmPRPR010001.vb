' Windows form that shows a school's result and decided amounts, imports or cancels result CSV
' files, saves a decision and opens the report output dialog. Each button handler asks for
' confirmation and shows the progress bar; its Finally block hides the bar and writes a trace log,
' and exceptions go to clsCommon.subException. The display mode in g_iDispMode is the shared
' state: load and failed imports set it to 0, and a successful display sets it to 3. DispParts is
' called after these changes so the controls follow the mode, and the decide handler passes the
' current mode to DataInsert. The increase box strips its number format on focus and reapplies it
' on leave, then recomputes two totals from the stored result and decided amounts.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf

Imports System.IO
Imports System.Text         'StringBuilder
Imports System.Data.SqlClient

Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

    '************************************************************************************************
    'フォームID
    '画面ID ： (画面（サブ）)
    Const C_REPORT_ID_01 As String = "（別紙）確定額一覧"    '帳票ID

    ''' <summary>
    ''' Report kind code; ConvReportId combines it with the report title and school type to build
    ''' the report ID registered at load.
    ''' </summary>
    Const C_REPORT_KBN As String = "02"         '帳票区分

    ''' <summary>
    ''' Filled by DataSearch in the display handler. Its T_JKSDAITYO_BASE and T_KOJINKOUFUINFO
    ''' tables must both have rows before the form enters mode 3.
    ''' </summary>
    Private g_dstData As DataSet                'データセット
    ''' <summary>
    ''' Only 0 and 3 are assigned in this code. The value goes to DispParts after each change and to
    ''' DataInsert when deciding.
    ''' </summary>
    Private g_iDispMode As Integer              'データ表示モード、0：初期状態、1：実績のみ、2：確定のみ、3：実績、確定ともあり

    ''' <summary>
    ''' Base name produced by clsCsvCommon.funcMakeCSVFileName when deciding; adding the _Y-21
    ''' suffix gives g_strCsvOutFullFileName.
    ''' </summary>
    Private g_strOutCsvFileName As String       'CSVファイル名
    Private g_strCsvOutFullFileName As String   'CSVファイル格納パス
    ''' <summary>
    ''' txtKanendoSum_LostFocus subtracts this from the result plus the increase to get the figure
    ''' shown in txtShortSum.
    ''' </summary>
    Private g_lKoufuDecideAmount As Long        '更新前確定額
    ''' <summary>
    ''' Base to which the entered increase is added for both txtApplySum and txtShortSum.
    ''' </summary>
    Private g_lJissekiAmount As Long            '実績額

    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvCsvIn As System.Windows.Forms.DataGridView
    Friend WithEvents txtBunsyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblBunSyoNo As System.Windows.Forms.Label
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents dtpNotifyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents lblShortSum As System.Windows.Forms.Label
    Friend WithEvents txtShortSum As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents lblDecideSum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtDecideSum As System.Windows.Forms.TextBox
    Friend WithEvents lblResultAmount As System.Windows.Forms.Label
    Friend WithEvents lblStudentNum As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn


    ''' <summary>
    ''' フォームロード時に初期設定を行います
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmPRPR010001_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]frmPRPR010001_Load：開始", Nothing)

            'フォームの初期化処理
            SubInit()

            ' Start in the initial mode so the DispParts call below lays out the form with no
            ' data.
            g_iDispMode = 0

            '***************************************************************
            'タイトル設定
            '***************************************************************
            'フォーム初期化処理
            clsCommon.sysInitialize(Me)
            ' The report ID and parameters are collected once per load and passed unchanged to the
            ' output dialog in btnFileOut_Click. That dialog therefore receives them in this
            ' order: prefecture code, school type, school code, course, then 4.
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            g_arReportsParam.Add(clsDefine._strTDFKCode)
            g_arReportsParam.Add(clsDefine._strSchoolShu)
            g_arReportsParam.Add(clsDefine._strSchoolCode)
            g_arReportsParam.Add(clsDefine._strSchoolCource)
            g_arReportsParam.Add(4)

            InitMakeTable()

            '***************************************************************
            'パーツを表示する
            '***************************************************************
            DispParts(g_iDispMode)

        Catch ex As Exception
            ' This also reports failures rethrown from SubInit.
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]frmPRRA010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 「表示」ボタンクリック時の処理です
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnDisp_Click：開始", Nothing)

            ' The bar is shown before the confirmation, and Finally hides it whether the user
            ' confirms, cancels or an error occurs.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.OK Then
                ClearDispData()

                '表示モードは実績、確定ともあり
                DataSearch(g_dstData, 3)

                ' Both tables need at least one row. If either is empty, the user gets MSG_007 and
                ' the form drops back to mode 0.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso
                    g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                    g_iDispMode = 3
                    setDispData(g_iDispMode)
                Else
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = 0
                End If

                ' Runs on both branches, so the controls follow whichever mode was just set.
                DispParts(g_iDispMode)

            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnDisp_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' 「確定」ボタンクリック時の処理です
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click

        ' Return code of DataInsert: 3 shows warning MSG_005, 1 shows error MSG_010, and any other
        ' value shows no message before the redisplay.
        Dim iRet As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnDecide_Click：開始", Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.OK Then

                ' Exit Sub inside Try still runs Finally, so every early exit below still hides
                ' the progress bar and writes the end log.
                If Not clsCommon.funcCheckFolder(g_OutputPath) Then Exit Sub  ' フォルダのチェック

                ' The tab-character checks run only if CheckDispData passes. They cover the form's
                ' text controls, then those in pnlKanendo, and any hit ends the handler without
                ' saving.
                If CheckDispData() Then
                    If clsCommon.ContainsVbTabInTextControl(Me, False) Then
                        Exit Sub
                    End If
                    If clsCommon.ContainsVbTabInTextControl(pnlKanendo, False) Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If

                '画面の入力情報の取得
                getDispData()

                'ファイル名を生成
                'クラスフィールドのCSVファイル名設定
                clsCsvCommon.funcMakeCSVFileName(g_strOutCsvFileName)
                ' Holds the generated name plus the suffix; a name NAME becomes NAME_Y-21.csv.
                g_strCsvOutFullFileName = g_strOutCsvFileName & "_Y-21.csv"

                iRet = DataInsert(g_iDispMode)
                If iRet = 3 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""),
                                       MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf iRet = 1 Then
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""),
                                   MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                'データ再表示
                DispParts(g_iDispMode)
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 「閉じる」ボタンクリック時の処理です
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnClose_Click：開始", Nothing)

        ' The form closes only on OK. On Cancel it stays open, and both trace entries are written
        ' either way.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnClose_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' 「ファイル出力」ボタンクリック時の処理です
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnFileOut_Click(sender As Object, e As System.EventArgs) Handles btnFileOut.Click
        ' Declared outside Try so Finally can dispose it, even if construction or ShowDialog
        ' throws.
        Dim printParam As frmCMFP020001 = Nothing
        Dim ParamList As New Hashtable
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnFileOut_Click：開始", Nothing)

            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' ShowDialog is modal, so Finally runs only after the dialog closes.
            printParam = New frmCMFP020001(g_arReportID, g_arReportsParam, True)
            printParam.ShowDialog()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            If printParam IsNot Nothing Then printParam.Dispose()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub

    '2016/09/08 介護分対応_Start
    ''' <summary>
    ''' 「CSV取込」ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(sender As Object, e As EventArgs) Handles btnCsvIn.Click
        Dim strPath As String = String.Empty
        Dim strFullPath As String = String.Empty
        Dim strAnotherPath As String = String.Empty
        ' Set when the chosen file is the _X-21D variant. That file goes to DataCancel after a
        ' second confirmation and is not imported.
        Dim bCancel As Boolean = False
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnCsvIn_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '画面表示を初期状態に戻す
                ClearDispData()

                ' 「31_実績報告_学校_県」フォルダのチェック
                Dim strFolder = Path.Combine(clsDefine._strConfCsvInFolder, "31_実績報告_学校_県")
                ' Both the import folder and its 99_取込済みCSV subfolder must pass funcCheckFolder.
                ' Otherwise the form is reset to mode 0 and the handler ends.
                If Not clsCommon.funcCheckFolder(strFolder) Then
                    g_iDispMode = 0
                    DispParts(g_iDispMode)
                    Exit Sub
                End If

                ' 「99_取込済みCSV」フォルダのチェック
                If Not clsCommon.funcCheckFolder(Path.Combine(strFolder, "99_取込済みCSV")) Then
                    g_iDispMode = 0
                    DispParts(g_iDispMode)
                    Exit Sub
                End If

                'CSVから読み込み
                'クラスフィールドのCSVファイル名設定
                clsCsvCommon.funcMakeCSVFileName(strPath)
                ' Keeps the first 15 characters of the generated CSV name and adds a wildcard,
                ' matching files that share that prefix and end in _X-21.csv. A name shorter than
                ' 15 characters makes Substring throw, and the Catch block reports it.
                strFullPath = strPath.Substring(0, 15) & "*_X-21.csv"
                strFullPath = clsCommon.getLatestFilePath(strFolder, strFullPath)
                strAnotherPath = strPath.Substring(0, 15) & "*_X-21D.csv"
                ' Same prefix with the _X-21D.csv ending; each getLatestFilePath result is then
                ' tested with File.Exists.
                strAnotherPath = clsCommon.getLatestFilePath(strFolder, strAnotherPath)

                ' If both files exist, the paths are compared as strings. If only one exists, that
                ' file is used, and an _X-21D file always leads to cancellation. If neither
                ' exists, MSG_003 is shown and the form resets to mode 0.
                If File.Exists(strFullPath) AndAlso File.Exists(strAnotherPath) Then
                    ' 両方存在する場合は、処理時間遅いほうをCSV取込できない
                    If strFullPath <= strAnotherPath Then
                        strPath = strFullPath
                    Else
                        strPath = strAnotherPath
                        bCancel = True
                    End If
                ElseIf File.Exists(strFullPath) Then
                    strPath = strFullPath
                ElseIf File.Exists(strAnotherPath) Then
                    strPath = strAnotherPath
                    bCancel = True
                Else
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = 0
                    DispParts(g_iDispMode)
                    Exit Sub
                End If

                ' If the second confirmation is declined, nothing is imported or cancelled and
                ' DispParts is not called on this path.
                If bCancel Then
                    If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                        DataCancel(strPath)
                    End If
                Else
                    'CSV取込処理
                    CsvInput(strPath)
                End If
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub
    '2016/09/08 介護分対応_End

    ''' <summary>
    ''' 予算増額のチェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtKanendoSum.KeyPress
        Try

            ' A minus is accepted anywhere in the text, so input like 1-2 can be typed. It then
            ' fails Long.TryParse on leave and counts as 0.
            If e.KeyChar = "-" Then
                Exit Sub
            End If
            ' Backspace, minus and digits leave Handled False and reach the box; every other key
            ' is swallowed.
            If e.KeyChar = vbBack Then
                Exit Sub
            End If

            '0～9までの数字の場合、入力を許可する
            If ("0"c <= e.KeyChar) AndAlso (e.KeyChar <= "9"c) Then
            Else
                '押されたキーが0～9でない場合は、イベントをキャンセルする
                e.Handled = True
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' 予算増額のフォーカス遷移（Enter）時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_GotFocus(sender As Object, e As EventArgs) Handles txtKanendoSum.GotFocus
        Try
            ' The doubled backslash in the format escapes a literal backslash, so formatting 0
            ' yields a backslash then 0, and Mid takes that backslash as the prefix to remove.
            ' Removing it and the commas turns \1,234 into 1234 and \-1,234 into -1234 for
            ' editing.
            txtKanendoSum.Text = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), ""), ",", "")
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' 予算増額のフォーカス遷移（Leave）時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtKanendoSum_LostFocus(sender As Object, e As EventArgs) Handles txtKanendoSum.LostFocus
        ' Stays 0 when the text fails CheckSetValue or Long.TryParse, so empty or unparsable input
        ' adds nothing to the totals.
        Dim lngWork As Long
        Try
            lngWork = 0
            If clsCommon.CheckSetValue(txtKanendoSum.Text) Then
                If Long.TryParse(txtKanendoSum.Text, lngWork) Then
                    ' Reapplies the prefix and commas that GotFocus removes; 20000 becomes
                    ' \20,000. Text that did not parse is left as typed.
                    txtKanendoSum.Text = lngWork.ToString("\\#,0;\\-#,0")
                End If
            End If
            ' Example: result 500,000, increase 20,000 and decided 510,000 give 520,000 here and
            ' 10,000 in txtShortSum. With no increase, the second figure is -10,000, shown as
            ' \-10,000. Both totals are recomputed even when the input was not parsed.
            txtApplySum.Text = (g_lJissekiAmount + lngWork).ToString("\\#,0;\\-#,0")
            txtShortSum.Text = ((g_lJissekiAmount + lngWork) - g_lKoufuDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        End Try
    End Sub

    ''' <summary>
    ''' コントロールのフォームを初期化します
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]SubInit：開始", Nothing)
            ' Maximizes the window and fills the header labels from clsDefine values. It then
            ' makes the grid read-only and disables the document number, notice date and increase
            ' panel, and nothing in this method enables them again.
            Me.WindowState = FormWindowState.Maximized

            lblTDFK.Text = "都道府県名：" & clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            clsCommon.dgvInitialize(dgvCsvIn, 1)

            dgvCsvIn.ReadOnly = True

            txtBunsyoNo.Enabled = False

            dtpNotifyDay.Enabled = False

            pnlKanendo.Enabled = False

        Catch ex As Exception
            ' Rethrown so the load handler's Catch reports the failure; the Finally log line runs
            ' before control leaves.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][実績確認]SubInit：終了", Nothing)
        End Try
    End Sub

End Class
