' Lets the user pick a founder and then one of its schools from the SQLite master database, shows
' that school's course and address, and exports a report as PDF or Excel. On load only the founder
' combo is filled. Choosing a founder reloads the school combo, and choosing a school fills the
' detail boxes from the matching DataSet row. Both export buttons validate the two selections,
' derive a report ID from the checked radio button, copy the selection into the Shared fields, ask
' for confirmation and hand off to reportOutPDF or reportOutXls. Exceptions rethrown by those
' methods end in the button handler, which logs them and shows an error message.
Imports System.Data.SQLite
Imports System.IO
Imports GrapeCity.ActiveReports.SectionReportModel

Public Class frmCMFO010001

#Region "public 宣言"
    ''' <summary>
    ''' Public Shared, so other code can read them without an instance of the form. The export
    ''' handlers overwrite them just before the confirmation dialog, so a cancelled export still
    ''' leaves the latest selection in them.
    ''' </summary>
    Public Shared strSchoolCode As String = ""      '学校ＩＤ
    Public Shared strScoolName As String = ""       '学校名
    Public Shared strSettisyaID As String = ""      '設置者ＩＤ
    Public Shared strSettisya As String = ""        '設置者名
    Public Shared strSchoolSyuKatei As String = ""  '学校種・課程等
    Public Shared strAddress1 As String = ""        '都道府県
    Public Shared strAddress2 As String = ""        '市区町村
    Public Shared strAddress3 As String = ""        '以下住所
#End Region

#Region " private 宣言 "

    Private Const FRM_ID = "frmCMFO010001"          '画面ＩＤ
    Private Const FRM_NAME = "申請書出力"            '画面名
    ''' <summary>
    ''' Set back to -1 each time schoolkSearch reloads the school list.
    ''' </summary>
    Private lngRowIdx As Int64 = -1
    ''' <summary>
    ''' Filled by getRePortId in each export handler before reportOutPDF or reportOutXls runs. Both
    ''' methods read it to choose the file name prefix and the generation path.
    ''' </summary>
    Private strREPORT_ID As String                  'レポートＩＤ
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Built once when the form instance is created, from the configured folder value at that time.
    ''' Both the founder query and the school query, and the report data calls, use this file.
    ''' </summary>
    Private strDBFile As String = _strConfDbFolder & "\" & "MASTER.db"
    ''' <summary>
    ''' Also names the DataTable that Fill creates. settiSearch and schoolkSearch each set it first,
    ''' so it always holds the table of the last search run.
    ''' </summary>
    Private strTableName As String = "T_SCL_SETTISYA_MASTER"
    ''' <summary>
    ''' Each DataSet keeps its rows after the combo is filled, because the school handler looks up
    ''' the chosen row by index in dstSchool.
    ''' </summary>
    Private dstSetti As DataSet
    Private dstSchool As DataSet
#End Region

#Region " 閉じる・閉じるボタンクリック処理 "
    ''' <summary>
    ''' 閉じる・閉じるボタンクリック処理
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnClose_Click：開始")
            ' Closing still runs the Finally block, so the end trace line is written after the
            ' form is closed.
            Me.Close()
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnClose_Click：終了")
        End Try
    End Sub
#End Region

#Region "フォームロード"
    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub frmCMFO010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]frmCMFO010001_Load：開始")

            ' subInit sets the combo styles and the default radio button before sysInitialize
            ' runs. The founder list is loaded last, once the controls are configured.
            Call subInit()
            Call sysInitialize(Me)


            Call settiSearch()

            ' The school combo stays disabled until a founder selection produces at least one
            ' school.
            CmdGakkou.Enabled = False
        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]frmCMFO010001_Load：終了")
        End Try
    End Sub
#End Region

#Region "PDF出力ボタンクリック処理"
    ''' <summary>
    ''' PDF出力ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPDF.Click
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnPDF_Click：開始")
            ' Exit Sub below still runs Finally, so subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) always undoes this, even
            ' when validation fails.
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            Dim strDataName As String = ""          'データ名
            Dim strFullPath As String = ""          'フルパス
            Dim numRecordCount As Integer = 0
            ' chkCmbValue shows its own warning, so a failed check just leaves quietly.
            If Not (chkCmbValue()) Then
                Exit Sub
            End If
            ' Combo items have the form "ID|NAME". Mid(text, 1, 4) takes the first four characters
            ' as the ID, and Mid(text, 6) takes everything after the separator as the name. For
            ' "A001|North High" this gives "A001" and "North High", which assumes four-character
            ' IDs.
            strREPORT_ID = getRePortId()
            strScoolName = Mid(CmdGakkou.Text, 6)                   '学校名
            strSchoolCode = Mid(CmdGakkou.Text, 1, 4)               '学校ＩＤ
            strSettisya = Mid(cmbSettiShamei.Text, 6)               '設置者名
            strSchoolSyuKatei = txtKateiTou.Text                    '学校種・課程等
            strAddress1 = txtTodouhuken.Text                        '都道府県
            strAddress2 = txtSikutyouson.Text                       '市区町村
            strAddress3 = txtJyuusho.Text                           '以下住所

            ' Button2 makes Cancel the default, so pressing Enter does not start an export.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Call reportOutPDF()
            End If

        Catch ex As Exception
            ' Exceptions rethrown by getRePortId, chkCmbValue and the report methods arrive here.
            ' They are logged through subException and followed by the generic MSG_004 error.
            Call subException(Me, ex)
            Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
        Finally
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnPDF_Click：終了")
        End Try
    End Sub
#End Region

#Region "Excel出力ボタンクリック処理"
    ''' <summary>
    ''' Excel出力ボタンクリック処理
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnExcel_Click：開始")
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            ' Same flow as the PDF button. Only the final call differs, so changes to the field
            ' copying must be made in both handlers.
            If Not chkCmbValue() Then
                Exit Sub
            End If
            strREPORT_ID = getRePortId()
            strScoolName = Mid(CmdGakkou.Text, 6)                   '学校名
            strSchoolCode = Mid(CmdGakkou.Text, 1, 4)               '学校ＩＤ
            strSettisya = Mid(cmbSettiShamei.Text, 6)               '設置者名
            strSchoolSyuKatei = txtKateiTou.Text                    '学校種・課程等
            strAddress1 = txtTodouhuken.Text                        '都道府県
            strAddress2 = txtSikutyouson.Text                       '市区町村
            strAddress3 = txtJyuusho.Text                           '以下住所

            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Call reportOutXls()
            End If
        Catch ex As Exception
            Call subException(Me, ex)
            Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
        Finally
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]btnExcel_Click：終了")
        End Try
    End Sub
#End Region

#Region "設置者名コンボボックス選択後処理"
    ''' <summary>
    ''' 設置者名コンボボックス選択後処理
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub cmbSettiShamei_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSettiShamei.SelectedIndexChanged
        ' Stores the founder ID, which schoolkSearch uses to filter M_SCHOOL. The detail boxes are
        ' cleared because they described a school of the previous founder.
        strSettisyaID = Mid(cmbSettiShamei.Text, 1, 4)
        txtKateiTou.Text = ""           '学校種・課程等
        txtTodouhuken.Text = ""         '都道府県
        txtSikutyouson.Text = ""        '市区町村
        txtJyuusho.Text = ""            '以下住所

        ' Rebuilding the school list clears its items, so the user must pick a school again before
        ' chkCmbValue passes.
        Call schoolkSearch()

        ' The combo is only ever enabled here, so it stays enabled even if a later founder has no
        ' schools.
        If CmdGakkou.Items.Count > 0 Then
            CmdGakkou.Enabled = True
        End If
    End Sub
#End Region

#Region "学校名コンボボックス選択後処理"
    ''' <summary>
    ''' 学校名コンボボックス選択後処理
    ''' </summary>
    ''' <param name="sender">コントロールオブジェクト</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub CmdGakkou_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdGakkou.SelectedIndexChanged
        ' Both IDs are reread from the combo text in the "ID|NAME" layout, taking the first four
        ' characters.
        strSettisyaID = Mid(cmbSettiShamei.Text, 1, 4)          '設置者ID
        strSchoolCode = Mid(CmdGakkou.Text, 1, 4)
        txtKateiTou.Text = ""                    '学校種・課程等
        txtTodouhuken.Text = ""                  '都道府県
        txtSikutyouson.Text = ""                 '市区町村
        txtJyuusho.Text = ""                     '以下住所
        ' The combo lists the rows of dstSchool in order, one entry per school and course, so the
        ' chosen entry is the row at SelectedIndex.
        Dim drSchool As DataRow() = {dstSchool.Tables("T_SCHOOL_MASTER").Rows(CmdGakkou.SelectedIndex)}

        ' The detail boxes are filled from the chosen row. COURSE is passed through ConvCodeMaster
        ' under the "課程" category rather than shown as stored.
        strSchoolSyu = drSchool(0)("SCHOOL_SYU")                             '学校種 
        txtKateiTou.Text = ConvCodeMaster("課程", drSchool(0)("COURSE"))     '学校種・課程等
        txtTodouhuken.Text = drSchool(0)("ADDRESS1")                         '都道府県
        txtSikutyouson.Text = drSchool(0)("ADDRESS2")                        '市区町村
        txtJyuusho.Text = drSchool(0)("ADDRESS3")                            '以下住所

    End Sub
#End Region


#Region "帳票ID設定"
    ''' <summary>
    ''' 帳票ID設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getRePortId() As String
        Try
            Dim strTmp As String = ""
            ' Each checked button overwrites strTmp, so the last checked one in this order would
            ' win. For example, the default rdoJyukyuu01 set in subInit yields "011".
            If rdoJyukyuu01.Checked Then
                strTmp = "011"
            End If
            If rdoJyukyuu02.Checked Then
                strTmp = "012"
            End If
            If rdoJyukyuu03.Checked Then
                strTmp = "013"
            End If
            If rdoJyukyuu04.Checked Then
                strTmp = "014"
            End If
            If rdoSikyuu01.Checked Then
                strTmp = "210"
            End If
            If rdoSikyuu02.Checked Then
                strTmp = "251"

            End If
            If rdoSikyuu03.Checked Then
                strTmp = "252"
            End If

            ' Returns "" when no radio button is checked.
            Return strTmp
        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]" & "subInit：終了")
        End Try
    End Function

#End Region

#Region "subInit 画面初期処理"
    ''' <summary>
    '''  画面初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]subInit：開始")

            ' DropDownList stops typed text, so each combo's Text is always one of the "ID|NAME"
            ' items that the Mid calls depend on.
            Me.WindowState = FormWindowState.Maximized

            cmbSettiShamei.DropDownStyle = ComboBoxStyle.DropDownList
            CmdGakkou.DropDownStyle = ComboBoxStyle.DropDownList
            ' Gives getRePortId a non-empty result even if the user never touches the radio
            ' buttons.
            rdoJyukyuu01.Checked = True

        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]subInit：終了")
        End Try
    End Sub
#End Region

#Region "設置者・学校検索"

    ''' <summary>
    '''   設置者検索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub settiSearch()
        ' Creates a new DataSet each call, so a reload replaces earlier founder rows instead of
        ' appending to them.
        strTableName = "T_SCL_SETTISYA_MASTER"
        dstSetti = New DataSet

        Using objDB As New clsDBCommon()
            Try
                WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]settiSearch：開始")
                objDB.Open(strDBFile)
                'テーブルから全データを取得
                Call objDB.Fill(CreateSQL_settiSearch(), dstSetti, strTableName)

                Dim i As Integer
                ' Errors in this method are caught and reported. On failure the combo stays
                ' cleared or partly filled.
                cmbSettiShamei.Items.Clear()
                '取得したデータを画面に表示
                For i = 0 To dstSetti.Tables(strTableName).Rows.Count - 1
                    ' Builds each item as "SETTISYA_ID|SETTISYA_NAME", the format that the Mid
                    ' calls in the handlers split. Items keep the query's prefecture and category
                    ' order.
                    cmbSettiShamei.Items.Add(dstSetti.Tables(strTableName).Rows(i)("SETTISYA_ID").ToString() & "|" & _
                                                  dstSetti.Tables(strTableName).Rows(i)("SETTISYA_NAME").ToString())
                Next i

                ' Runs only on success. The Using block disposes the connection object on either
                ' path.
                objDB.Close()

            Catch ex As Exception
                Call subException(Me, ex)
            Finally
                WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]settiSearch：終了")
            End Try
        End Using
    End Sub

    ''' <summary>
    '''    学校マスタ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub schoolkSearch()
        ' Shares strTableName with settiSearch. It must match the "T_SCHOOL_MASTER" literal that
        ' CmdGakkou_SelectedIndexChanged uses to find rows.
        strTableName = "T_SCHOOL_MASTER"
        Using objDB As New clsDBCommon()
            Try
                WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]schoolkSearch：開始")

                objDB.Open(strDBFile)


                ' A fresh DataSet per founder keeps row indices aligned with the rebuilt combo
                ' items.
                dstSchool = New DataSet
                'テーブルから全データを取得
                Call objDB.Fill(CreateSQL_schoolSearch(strSettisyaID), dstSchool, strTableName)

                Dim i As Integer
                CmdGakkou.Items.Clear()
                ' The items are added in row order with no filtering, so combo index i always maps
                ' to row i of the table.
                lngRowIdx = -1
                '取得したデータを画面に表示
                For i = 0 To dstSchool.Tables(strTableName).Rows.Count - 1
                    CmdGakkou.Items.Add(dstSchool.Tables(strTableName).Rows(i)("SCHOOL_ID").ToString() & "|" & _
                                                  dstSchool.Tables(strTableName).Rows(i)("SCHOOL_NAME").ToString())
                Next i

                objDB.Close()

            Catch ex As Exception
                Call subException(Me, ex)
            Finally
                WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]schoolkSearch：終了")
            End Try
        End Using
    End Sub
#End Region

#Region "チェック"
    ''' <summary>
    ''' チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function chkCmbValue() As Boolean
        Try
            ' The founder is checked first, so only one warning appears even when both combos are
            ' empty.
            If cmbSettiShamei.SelectedIndex < 0 Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If
            If CmdGakkou.SelectedIndex < 0 Then
                funcShowMsgWarning(GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            Throw (ex)
        End Try
        Return True
    End Function
#End Region

#Region "レポート出力処理(PDF)"
    ''' <summary>
    ''' レポート出力処理(PDF)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub reportOutPDF()
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]reportOutPDF：開始")
            Dim strDataName As String = ""
            Dim strFullPath As String = ""
            Dim numRecordCount As Integer = 0
            Dim numRepSyu As Integer = 0

            'フォルダチェック
            If Not funcCheckFolder(_strConfReportOutFolder) Then
                Exit Sub
            End If

            'データ名を設定
            strDataName = getReportName(strREPORT_ID) & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"

            'フルパスを設定
            strFullPath = System.IO.Path.Combine(_strConfReportOutFolder, strDataName)

            numRepSyu = getReportSyu(strREPORT_ID)

            ' These IDs take a separate path. getpdReport prepares pdReport, which is exported
            ' with no record-count check, so MSG_003 is always shown on this path.
            If strREPORT_ID = "012" Or strREPORT_ID = "014" Or strREPORT_ID = "152" Then
                Call getpdReport()
                PdfExport1.Export(pdReport, strFullPath)
                'メッセージ表示
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' For other IDs, getReportSyu picks the engine: page reports export pdReport, and any
            ' other type exports srReport.Document.
            If numRepSyu = ReportSyu_PageReport Then
                'ページレポートの場合
                'データ取得
                numRecordCount = getPageReport(strREPORT_ID, strDBFile)

                ' A count of zero writes no file and shows MSG_005 instead of the success message.
                If numRecordCount <> 0 Then
                    'レポートをPDFで出力
                    PdfExport1.Export(pdReport, strFullPath)

                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                'データ取得
                numRecordCount = getSectionReport(strREPORT_ID, strDBFile)

                ' Same zero-count rule as the page-report branch, applied to the section report.
                If numRecordCount <> 0 Then
                    'レポートをPDFで出力
                    PdfExport1.Export(srReport.Document, strFullPath)

                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If

        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]reportOutPDF：終了")
        End Try
    End Sub
#End Region

#Region "レポート出力処理(EXCEL)"
    ''' <summary>
    ''' レポート出力処理(EXCEL)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub reportOutXls()
        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]reportOutXls：開始")
            Dim strDataName As String = ""          'データ名
            Dim strFullPath As String = ""          'フルパス
            Dim numRecordCount As Integer = 0
            Dim numRepSyu As Integer = 0


            'フォルダチェック
            If Not funcCheckFolder(_strConfReportOutFolder) Then
                ' Leaves without a file or message from this method when the output folder check
                ' fails.
                Exit Sub
            End If

            'データ名を設定
            strDataName = getReportName(strREPORT_ID) & Now.ToString("yyyyMMdd_HHmmss") & ".xls"

            'フルパスを設定
            strFullPath = System.IO.Path.Combine(_strConfReportOutFolder, strDataName)
            numRepSyu = getReportSyu(strREPORT_ID)
            ' Same three-way split as reportOutPDF, but XlsExport1 writes the files and the
            ' extension is .xls.
            If strREPORT_ID = "012" Or strREPORT_ID = "014" Or strREPORT_ID = "152" Then
                Call getpdReport()
                XlsExport1.Export(pdReport, strFullPath)
                'メッセージ表示
                funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' getReportSyu is evaluated again here instead of using numRepSyu, with the same
            ' argument.
            If getReportSyu(strREPORT_ID) = ReportSyu_PageReport Then
                'ページレポートの場合
                'データ取得
                numRecordCount = getPageReport(strREPORT_ID, strDBFile)

                If numRecordCount <> 0 Then
                    'レポートをExcelで出力
                    XlsExport1.Export(pdReport, strFullPath)

                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            Else
                'データ取得
                numRecordCount = getSectionReport(strREPORT_ID, strDBFile)

                If numRecordCount <> 0 Then
                    'レポートをExcelで出力
                    XlsExport1.Export(srReport.Document, strFullPath)

                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    'メッセージ表示
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If

        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]reportOutXls：終了")
        End Try
    End Sub
#End Region

#Region "SQL作成（設置者検索）"
    ''' <summary>
    ''' SQL作成（設置者検索）
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_settiSearch() As String

        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]" & "CreateSQL_settiSearch：開始")

            Dim strSQL As New System.Text.StringBuilder

            ' All columns are read. The code later uses SETTISYA_ID and SETTISYA_NAME from this
            ' table.
            strSQL.AppendLine("SELECT * ")
            strSQL.AppendLine("FROM M_SCL_SETTISYA ")

            ' This order becomes the order of the founder combo items.
            strSQL.AppendLine("ORDER BY TDFK_ID , SETTISYA_KBN ")

            Return strSQL.ToString
        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]" & "CreateSQL_settiSearch：終了")
        End Try

    End Function

#End Region
#Region "SQL作成（学校検索）"
    ''' <summary>
    ''' SQL作成（学校検索）
    ''' </summary>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_schoolSearch(ByVal strSettisyaID As String) As String

        Try
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]" & "CreateSQL_schoolSearch：開始")

            Dim strSQL As New System.Text.StringBuilder

            strSQL.AppendLine("SELECT * ")
            strSQL.AppendLine("FROM  M_SCHOOL ")
            ' The String length is used as a Boolean, so any non-zero length adds the filter. An
            ' empty ID lists all schools.
            If strSettisyaID.Length Then
                ' Doubling embedded double quotes keeps the ID inside the quoted literal.
                strSQL.AppendLine("WHERE SETTISYA_ID = """ & Replace(strSettisyaID, """", """""") & """")
            End If
            ' Because SCHOOL_ID is followed by COURSE, one school can appear as several
            ' consecutive items, one per course.
            strSQL.AppendLine("ORDER BY TDFK_ID , SCHOOL_SYU , SCHOOL_ID , COURSE")

            Return strSQL.ToString
        Catch ex As Exception
            Throw (ex)
        Finally
            WriteLog(enmLogType.LOG_TRACE, FRM_ID & "[" & FRM_NAME & "]" & "CreateSQL_schoolSearch：終了")
        End Try

    End Function

#End Region

End Class
