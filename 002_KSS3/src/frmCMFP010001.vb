''' <summary>
''' Lets the user pick from reports supplied by the caller and export each checked one as a PDF or
''' Excel file into the configured output folder. The three-argument constructor stores the report
''' ID list, the parameter list and a dialog flag, and copies the second parameter into
''' strSchoolSyu. On load, the report grid gets one row per report ID in list order, so a grid row
''' index always points at the same position in ptReportId. Each export handler confirms with the
''' user and checks the folder. For every checked row it reads header rows from a per-school
''' database with MASTER.db attached, renders the report once per header row or start-month group,
''' and saves a timestamped file. The outcome of each export is gathered into one summary message
''' shown at the end.
''' </summary>
Public Class frmCMFP010001

    '''----------------------------------------------------------------------------------------
    ''' <summary>
    '''     宣言
    ''' </summary>
    '''----------------------------------------------------------------------------------------

    Private Const FRM_ID As String = "frmCMFP010001"                       '当画面のID
    ''' <summary>
    ''' Used as the window title in subInit.
    ''' </summary>
    Private Const FRM_NAME As String = "帳票ファイル出力画面"             '当画面の名称

    ''' <summary>
    ''' Report IDs from the caller, kept in grid order. Row iCnt of dgvFormList stands for element
    ''' iCnt here, because setDataGridView adds the rows in this list's order. Every element must
    ''' convert with CStr.
    ''' </summary>
    Private ptReportId As ArrayList          'パラメタ（帳票ID）
    ''' <summary>
    ''' Caller parameters. The whole list goes to getinit on load, and the constructor needs at
    ''' least two elements, because it reads index 1.
    ''' </summary>
    Private ptReportParam As ArrayList       'パラメタ（帳票パラメタ）
    ''' <summary>
    ''' In the shown code this is only passed on to getinit.
    ''' </summary>
    Private ptDispFlg As Boolean             '印刷ダイアログ表示は、必要（true)・不要（False）
    ''' <summary>
    ''' A field initializer, so it is evaluated when the form object is created. _strConfDbFolder
    ''' must already be set by then. The path is attached to every header query and passed to
    ''' getPageReport and getSectionReport.
    ''' </summary>
    Private strDBFile As String = _strConfDbFolder & "\MASTER.db" 'MASTER.dbファイル

    ''' <summary>
    ''' デフォルトコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This constructor leaves ptReportId and ptReportParam as Nothing and ptDispFlg as False.
        ' The load path reads ptReportId.Count, so a form built this way has no report list to
        ' show.
        Try

            InitializeComponent()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="arReportId">ptReportId</param>
    ''' <param name="arReportParam">ptReportParam</param>
    ''' <param name="bDispFlg">Boolean型 ptDispFlg</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal arReportId As ArrayList, ByVal arReportParam As ArrayList, ByVal bDispFlg As Boolean)
        Dim i As Integer
        Dim j As Integer
        ' Any exception here is rethrown to the caller, so the form is never handed back half
        ' built.
        Try
            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]New：開始", Nothing)

            InitializeComponent()
            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]InitializeComponent()：終了１", Nothing)

            ' The ArrayLists are stored by reference, not copied. Changes the caller makes to them
            ' before Load runs will show up in the grid and the exports.
            ptReportId = arReportId
            ptReportParam = arReportParam
            ptDispFlg = bDispFlg
            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]InitializeComponent()：終了２", Nothing)

            ' Each element is logged through ToString. A Nothing element therefore throws and
            ' fails construction, so both lists must hold non-null entries.
            For i = 0 To arReportId.Count - 1
                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "arReportId(" & i.ToString & ")=" & arReportId(i).ToString, Nothing)
            Next

            For j = 0 To arReportParam.Count - 1
                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "arReportParam(" & j.ToString & ")=" & arReportParam(j).ToString, Nothing)
            Next

            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "bDispFlg=" & bDispFlg, Nothing)

            ' Index 1 is the second element. A list with fewer than two entries throws here,
            ' before strSchoolSyu is set.
            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "ptReportParam(1)=" & ptReportParam(1).ToString, Nothing)
            ' Sets strSchoolSyu, a value held outside this class, from the caller's second
            ' parameter. Other code reading it sees the value of the most recently constructed
            ' form.
            strSchoolSyu = CStr(ptReportParam(1))
            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "strSchoolSyu=" & strSchoolSyu.ToString, Nothing)

            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]New：終了", Nothing)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' [帳票　]フォームロード処理
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub frmCMFP010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The order matters. subInit formats both grids before setDataGridView adds rows to them,
        ' and getinit runs last with the stored parameters and flag.
        Try

            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]frmCMFP010001_Load：開始", Nothing)

            ' フォームの初期化
            Call subInit()

            ' DataGridViewセット
            Call setDataGridView()

            ' 帳票用変数への値のセット
            Call getinit(ptReportParam, ptDispFlg)

        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]frmCMFP010001_Load：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' PDF出力　押下
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnOutPDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutPDF.Click

        Dim ptFileName As String '出力ファイル名称
        Dim ptFilePath As String '出力ファイルPATH

        Dim iCnt As Integer

        Dim strReportId As String
        Dim iPrintSts As Integer
        Dim flgCheck As Boolean
        Dim blnPDF As Boolean
        Dim strErrMsg As String = Nothing

        Dim ii, jj As Integer
        Dim jjmax_P2 As Integer     'ヘッダーデータカウント(ページレポート)

        Dim strSQL_P2 As String          'SQL（ヘッダーデータ）(ページレポート)
        Dim dsData1_P2 As New DataSet    'データセットオブジェクト作成(ページレポート)
        Dim db_P2 As clsDBCommon         'データオブジェクト(ページレポート)

        Dim strPrmSinsei_P2 As String    '帳票パラメタ申請2(ページレポート)

        Dim strSQL_S1, strDBFile_S1 As String          'SQL（ヘッダーデータ）(セクションレポート)
        Dim jjmax_S1 As Integer     'ヘッダーデータカウント(セクションレポート)
        Dim dsData1_S1 As New DataSet    'データセットオブジェクト作成(セクションレポート)
        Dim db_S1 As clsDBCommon           'データオブジェクト(セクションレポート)

        Dim iPageCount As Integer = 0  '学期別用
        Dim strStartYm As String = String.Empty  '学期別用
        Dim strPrmStartYm As String = String.Empty  '学期別用
        Dim strStartYmNext As String = String.Empty '学期別用

        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnOutPDF_Click：開始", Nothing)

            ' Mode 1 is paired with mode 2 in Finally. That makes the closing call run on every
            ' exit path, including the early Exit Sub and any exception.
            subScreenProgress(Me, 1)

            ' Working values are reset for each click, so nothing from an earlier export carries
            ' into this one.
            ptFileName = ""
            ptFilePath = ""
            strReportId = ""
            flgCheck = False
            blnPDF = False
            iPrintSts = 0

            '出力用帳票用メッセージボックス表示 → Yes：発行
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' Only OK continues. Button2, the Cancel button of an OK/Cancel box, is passed as
                ' the default, so pressing Enter cancels without exporting anything.
                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "1", Nothing)

                '出力フォルダ存在チェック
                If funcCheckFolder(_strConfReportOutFolder) = False Then
                    ' Leaves without any export or summary message. Finally still runs, so the
                    ' progress display is closed.
                    Exit Sub
                End If

                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "2", Nothing)


                ' The row index is reused to read ptReportId.Item(iCnt). This depends on
                ' setDataGridView having added exactly one row per ID, in order.
                For iCnt = 0 To Me.dgvFormList.Rows.Count - 1 Step 1    '参照設定カウント(ページレポート)

                    ' Unchecked rows are skipped. CBool turns a Nothing cell value into False.
                    If CBool(dgvFormList.Rows(iCnt).Cells("Column4").Value) Then        'グリッド内のチェックボックス判断

                        ' This is set as soon as any row is checked, even if that row's export
                        ' then fails. It decides between the MSG_003 summary and the MSG_001
                        ' message at the end.
                        blnPDF = True            'PDF出力判定フラグ設定

                        WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "3", Nothing)

                        '帳票IDのセット
                        strReportId = CStr(ptReportId.Item(iCnt))

                        WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "4", Nothing)


                        ' Page reports render into pdReport through getPageReport. All other types
                        ' go to the section-report branch, which renders into srReport.
                        If getReportSyu(strReportId) = ReportSyu_PageReport Then        'ページレポートだったら
                            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]" & "5", Nothing)
                            dsData1_P2 = New DataSet
                            strSQL_P2 = String.Empty
                            jjmax_P2 = 0
                            ' The current database file name joins three codes with no separator.
                            ' For example, codes 13, 2 and 001 give 132001.db in _strConfDbFolder.
                            strDBFile_S1 = _strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)


                            ' Only report IDs whose last three characters are "070" get a header
                            ' query. For any other page report the SQL stays empty, and the loop
                            ' below runs once against an empty table.
                            If Strings.Right(strReportId, 3) = "070" Then
                                strSQL_P2 = getPrintSQL_Header(strReportId, "", "")
                            End If

                            ' When there is no SQL, the Else branch adds an empty HEADER_TABLE.
                            ' Later lookups by that name then find a table with zero rows instead
                            ' of Nothing.
                            If strSQL_P2 <> "" Then
                                db_P2 = New clsDBCommon

                                ' Open selects the per-school file, and Attach adds MASTER.db to
                                ' that open connection, so the header SQL can read both. Using
                                ' disposes db_P2 even if Fill throws.
                                Using db_P2

                                    '   カレントDB（テーブル）取得
                                    db_P2.Open(strDBFile_S1)

                                    '   Attach句に渡すファイル名をDBオブジェクトに設定
                                    db_P2.Attach(strDBFile)

                                    '   [HEADER_TABLE]取得
                                    db_P2.Fill(strSQL_P2, dsData1_P2, "HEADER_TABLE")

                                    ' Detach undoes the Attach before the connection is closed.
                                    db_P2.Detach()
                                    db_P2.Close()
                                End Using 'db_P2
                                '   取得レコードがある場合
                                If dsData1_P2.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    '   取得件数分ループ
                                    jjmax_P2 = dsData1_P2.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            Else
                                '申請データは存在しない場合
                                dsData1_P2.Tables.Add("HEADER_TABLE")
                            End If


                            ' jjmax_P2 stays 0 when there are no header rows, so the loop always
                            ' runs at least once. For example, 3 rows give jjmax_P2 = 2, so ii
                            ' runs 0, 1, 2 and produces three renders and three files.
                            For ii = 0 To jjmax_P2
                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面] ループ： " & ii.ToString, Nothing)
                                ' The flag is cleared on every pass, so a value read from the
                                ' previous row cannot reach this row's render.
                                strPrmSinsei_P2 = String.Empty
                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]7-1", Nothing)

                                If dsData1_P2.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]7-2", Nothing)

                                    '申請取消しか判定
                                    If dsData1_P2.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") Then
                                        ' A DBNull cell gives an empty string through ToString.
                                        ' Only the exact text "1" selects the 申請なし file name.
                                        strPrmSinsei_P2 = dsData1_P2.Tables("HEADER_TABLE").Rows(ii)("SHINSEI_SHINAI_FLG").ToString

                                        If strPrmSinsei_P2 = "1" Then
                                            ' These names do not include ii. Several header rows
                                            ' rendered within the same second therefore get the
                                            ' same file name.
                                            ptFileName = getReportName(strReportId) & "申請なし_" & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                        Else
                                            ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                        End If
                                    Else
                                        ' Without the flag column, the number in the name is
                                        ' one-based. For a report name R and ii = 1, the file is
                                        ' R2_ plus the timestamp plus .pdf.
                                        ptFileName = getReportName(strReportId) & (ii + 1).ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                    End If
                                Else
                                    ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                End If

                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面] prm1: " & strPrmSinsei_P2, Nothing)


                                ' The status that getPageReport leaves in iPrintSts decides
                                ' whether a file is written. iPrintSts is not cleared between rows
                                ' or reports, so it holds whatever the latest call left.
                                getPageReport(strReportId, strDBFile, iPrintSts, "", strPrmSinsei_P2)

                                '印刷処理
                                If iPrintSts <> 0 Then
                                    ' The output folder was checked once, before the loop.
                                    ' Path.Combine only joins the folder and name and does not
                                    ' check that the folder still exists.
                                    ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)

                                    ' Exports the page report that getPageReport just filled. It
                                    ' runs only when the status is nonzero.
                                    PdfExport1.Export(pdReport, ptFilePath)

                                    '戻り値に値がある場合は正常
                                    flgCheck = True

                                    ' Every render adds one line: MSG_005 in the nonzero (normal)
                                    ' case, MSG_002 otherwise. A report with three header rows
                                    ' adds three lines. The $n marker is left as text for
                                    ' GetMessage in the final summary.
                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")

                                Else
                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")

                                End If
                            Next


                        Else

                            '出力ファイル名のセット
                            '   startYm用にデータ取得用
                            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]15", Nothing)
                            ' Fresh state for each checked section report, so rows and counts from
                            ' a previous report are not reused.
                            dsData1_S1 = New DataSet
                            strSQL_S1 = String.Empty
                            jjmax_S1 = 0
                            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]16", Nothing)
                            strDBFile_S1 = _strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)
                            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]17", Nothing)
                            ' Unlike the page-report branch, every section report asks for header
                            ' SQL, whatever its ID.
                            strSQL_S1 = getPrintSQL_Header(strReportId, "", "")
                            WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]18", Nothing)

                            ' When the SQL is empty, no HEADER_TABLE is created here and jjmax_S1
                            ' stays 0.
                            If strSQL_S1 <> "" Then
                                db_S1 = New clsDBCommon

                                Using db_S1

                                    '   カレントDB（テーブル）取得
                                    db_S1.Open(strDBFile_S1)

                                    '   Attach句に渡すファイル名をDBオブジェクトに設定
                                    db_S1.Attach(strDBFile)

                                    '   [HEADER_TABLE]取得
                                    db_S1.Fill(strSQL_S1, dsData1_S1, "HEADER_TABLE")

                                    db_S1.Detach()
                                    db_S1.Close()
                                End Using 'db_S1

                                '   取得レコードがある場合
                                If dsData1_S1.Tables("HEADER_TABLE").Rows.Count <> 0 Then

                                    '   取得件数分ループ
                                    jjmax_S1 = dsData1_S1.Tables("HEADER_TABLE").Rows.Count - 1
                                End If

                            End If

                            ' Reports flagged by getExistStartYmFlg produce one file per header
                            ' row, numbered by start-month group. Other section reports are
                            ' rendered once.
                            If getExistStartYmFlg(strReportId) Then
                                ' The group counter and the previous month start over for each
                                ' report, so numbering restarts at 1 in each report's files.
                                iPageCount = 0
                                strStartYmNext = String.Empty

                                ' The loop runs jjmax_S1 + 1 times, and at least once when the
                                ' table has no rows.
                                For jj = 0 To jjmax_S1
                                    strStartYm = String.Empty
                                    strPrmStartYm = String.Empty

                                    '   取得レコードがある場合
                                    If dsData1_S1.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                        'start_ymのチェック
                                        If IsDBNull(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM")) = False AndAlso String.IsNullOrEmpty(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString) = False AndAlso IsDate(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString) Then
                                            ' START_YM is accepted only when it is not DBNull, not
                                            ' empty and parses as a date. It is then rewritten as
                                            ' yyyy-MM-dd, so the comparison below and the value
                                            ' passed to getSectionReport use one format. Otherwise
                                            ' strStartYm stays empty.
                                            strStartYm = CDate(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString).ToString("yyyy-MM-dd")
                                        End If
                                        ' iPageCount counts changes between consecutive rows, not
                                        ' distinct values. For START_YM values A, A, B, B, A the
                                        ' counts are 1, 1, 2, 2, 3. If the first row has no valid
                                        ' date, its empty value equals the empty starting value,
                                        ' so its count stays 0.
                                        If strStartYmNext <> strStartYm Then
                                            iPageCount = iPageCount + 1
                                            strStartYmNext = strStartYm
                                        End If

                                        '申請取消しか判定
                                        If dsData1_S1.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") Then
                                            If IsDBNull(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG")) = False AndAlso String.IsNullOrEmpty(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG").ToString) = False Then
                                                ' Despite its name, strPrmStartYm receives the
                                                ' SHINSEI_SHINAI_FLG value. It is passed to
                                                ' getSectionReport as the flag argument.
                                                strPrmStartYm = dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG").ToString
                                            End If
                                            If strPrmStartYm = "1" Then
                                                ' Rows in the same start-month group share the
                                                ' iPageCount number, so their names differ only by
                                                ' the timestamp.
                                                ptFileName = getReportName(strReportId) & iPageCount.ToString & "_ 申請なし_" & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                            Else
                                                ptFileName = getReportName(strReportId) & iPageCount.ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                            End If
                                        Else
                                            ptFileName = getReportName(strReportId) & iPageCount.ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                        End If

                                    Else
                                        '申請データは存在しない場合
                                        ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                    End If


                                    ' The normalized start month and the flag from this row select
                                    ' what getSectionReport renders into srReport. The status then
                                    ' decides whether a file is written.
                                    getSectionReport(strReportId, strDBFile, iPrintSts, strStartYm, strPrmStartYm)

                                    '印刷処理
                                    If iPrintSts <> 0 Then
                                        ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)

                                        ' The section report is exported through its Document, not
                                        ' the report object itself.
                                        PdfExport1.Export(srReport.Document, ptFilePath)

                                        '戻り値に値がある場合は正常
                                        flgCheck = True

                                        strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")
                                    Else
                                        strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")
                                    End If
                                Next

                            Else

                                ' One render per checked report, with an empty start month and an
                                ' empty flag.
                                getSectionReport(strReportId, strDBFile, iPrintSts, "", "")


                                '印刷処理
                                If iPrintSts <> 0 Then
                                    ' The file name is built only after a successful render, so a
                                    ' failed render leaves no name and no file.
                                    ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".pdf"
                                    ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)


                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]25", Nothing)
                                    PdfExport1.Export(srReport.Document, ptFilePath)
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]26", Nothing)

                                    '戻り値に値がある場合は正常
                                    flgCheck = True

                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]27", Nothing)

                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")

                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]28", Nothing)
                                Else
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]29", Nothing)

                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")

                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]30", Nothing)

                                End If
                            End If
                        End If

                    End If
                Next
                ' At this point every grid row has been visited, unless an exception ended the
                ' loop early.
                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]31", Nothing)
                '出力完了メッセージ
                If blnPDF Then            'チェックが１つ以上設定されている場合
                    ' strErrMsg holds one line per render attempt across all checked reports and
                    ' is passed to MSG_003 as its argument.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", strErrMsg, "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else                        'チェックが１つも設定されていない場合
                    ' Reached when no row was checked. This includes an empty report list, where
                    ' the grid has no rows.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]32", Nothing)
            End If

        Catch ex As Exception
            ' An exception stops the row loop, so later checked reports are not exported and no
            ' summary is shown. Files already written stay in the folder.
            subException(Me, ex)
        Finally
            ' This runs after an exception too, so the progress display started at the top is
            ' always closed.
            subScreenProgress(Me, 2)
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnOutPDF_Click：終了", Nothing)
        End Try

    End Sub


    ''' <summary>
    ''' エクセル出力ボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnOutExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutExcel.Click

        Dim ptFileName As String '出力ファイル名称
        Dim ptFilePath As String '出力ファイルPATH

        Dim iCnt As Integer

        Dim strReportId As String
        Dim iPrintSts As Integer
        Dim flgCheck As Boolean = False
        Dim blnPDF As Boolean = False
        Dim strErrMsg As String = Nothing


        Dim jj As Integer
        Dim jjmax_P2 As Integer     'ヘッダーデータカウント(ページレポート)

        Dim strSQL_P2 As String          'SQL（ヘッダーデータ）(ページレポート)
        Dim dsData1_P2 As New DataSet    'データセットオブジェクト作成(ページレポート)
        Dim db_P2 As clsDBCommon           'データオブジェクト(ページレポート)

        Dim strPrmSinsei_P2 As String    '帳票パラメタ申請2(ページレポート)

        Dim strSQL_S1, strDBFile_S1 As String          'SQL（ヘッダーデータ）(セクションレポート)
        Dim jjmax_S1 As Integer     'ヘッダーデータカウント(セクションレポート)
        Dim dsData1_S1 As New DataSet    'データセットオブジェクト作成(セクションレポート)
        Dim db_S1 As clsDBCommon           'データオブジェクト(セクションレポート)

        Dim strPrmSinsei_S1 As String    '帳票パラメタ申請2(セクションレポート)

        Dim iPageCount As Integer = 0  '学期別用
        Dim strStartYm As String = String.Empty  '学期別用
        Dim strStartYmNext As String = String.Empty '学期別用

        ' The Excel export follows the same steps as the PDF export. The differences are that it
        ' writes .xls files through XlsExport1, and that the grouped section path keeps the flag
        ' in strPrmSinsei_S1.
        Try
            'ローディングマークの表示開始 
            subScreenProgress(Me, 1)

            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnOutExcel_Click：開始", Nothing)

            ptFileName = ""
            ptFilePath = ""
            strReportId = ""
            iPrintSts = 0

            '出力用帳票用メッセージボックス表示 → Yes：発行
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '出力フォルダ存在チェック
                If funcCheckFolder(_strConfReportOutFolder) = False Then
                    ' Leaves before any row is processed. Finally still closes the progress
                    ' display.
                    Exit Sub
                End If

                For iCnt = 0 To Me.dgvFormList.Rows.Count - 1 Step 1    '参照設定カウント(ページレポート)

                    ' The checkbox cell of each row decides whether that report is exported, and
                    ' the row index selects its ID.
                    If CBool(dgvFormList.Rows(iCnt).Cells("Column4").Value) Then        'グリッド内のチェックボックス判断

                        blnPDF = True            'エクセル出力判定フラグ設定

                        '帳票IDのセット
                        strReportId = CStr(ptReportId.Item(iCnt))


                        ' The page-report path renders into pdReport. Every other report type goes
                        ' to getSectionReport and srReport.
                        If getReportSyu(strReportId) = ReportSyu_PageReport Then        'ページレポートだったら
                            dsData1_P2 = New DataSet
                            strSQL_P2 = String.Empty
                            jjmax_P2 = 0
                            strDBFile_S1 = _strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)


                            ' As in the PDF export, only IDs ending in "070" fetch header rows for
                            ' a page report.
                            If Strings.Right(strReportId, 3) = "070" Then
                                strSQL_P2 = getPrintSQL_Header(strReportId, "", "")
                            End If


                            ' With no SQL, the Else branch adds an empty HEADER_TABLE so
                            ' Rows.Count can be read below.
                            If strSQL_P2 <> "" Then

                                db_P2 = New clsDBCommon

                                Using db_P2

                                    '   カレントDB（テーブル）取得
                                    db_P2.Open(strDBFile_S1)

                                    '   Attach句に渡すファイル名をDBオブジェクトに設定
                                    db_P2.Attach(strDBFile)

                                    '   [HEADER_TABLE]取得
                                    db_P2.Fill(strSQL_P2, dsData1_P2, "HEADER_TABLE")

                                    db_P2.Detach()
                                    db_P2.Close()
                                End Using 'db_P2

                                '   取得レコードがある場合
                                If dsData1_P2.Tables("HEADER_TABLE").Rows.Count > 0 Then

                                    '   取得件数分ループ
                                    jjmax_P2 = dsData1_P2.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            Else
                                '申請データは存在しない場合
                                dsData1_P2.Tables.Add("HEADER_TABLE")
                            End If


                            ' The loop runs once per header row, or once when there are none,
                            ' because jjmax_P2 stays 0.
                            For jj = 0 To jjmax_P2
                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面] ループ： " & jj.ToString, Nothing)
                                strPrmSinsei_P2 = String.Empty
                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]7-1", Nothing)
                                If dsData1_P2.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]7-2", Nothing)
                                    '申請取消しか判定
                                    If dsData1_P2.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") Then

                                        ' ToString turns DBNull into an empty string, so only the
                                        ' exact text "1" selects the 申請なし name.
                                        strPrmSinsei_P2 = dsData1_P2.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG").ToString

                                        If strPrmSinsei_P2 = "1" Then
                                            ptFileName = getReportName(strReportId) & "申請なし_" & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                        Else
                                            ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                        End If
                                    Else
                                        ' The numbering is one-based. The first row (jj = 0) gives
                                        ' the report name followed by 1_, then the timestamp and
                                        ' .xls.
                                        ptFileName = getReportName(strReportId) & (jj + 1).ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                    End If

                                Else
                                    ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                End If

                                WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面] prm1: " & strPrmSinsei_P2, Nothing)

                                ' The flag from this header row is passed through as
                                ' getPageReport's last argument, and the start month is always
                                ' empty on this path.
                                getPageReport(strReportId, strDBFile, iPrintSts, "", strPrmSinsei_P2)

                                '印刷処理
                                If iPrintSts <> 0 Then
                                    ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)

                                    ' XlsExport1 takes the same pdReport object that the PDF path
                                    ' hands to PdfExport1.
                                    XlsExport1.Export(pdReport, ptFilePath)

                                    '戻り値に値がある場合は正常
                                    flgCheck = True

                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")
                                Else
                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")
                                End If
                            Next

                        Else


                            '   startYm用にデータ取得用
                            dsData1_S1 = New DataSet
                            strSQL_S1 = String.Empty
                            ' Cleared for each report here, and again for each row in the loop
                            ' below.
                            strPrmSinsei_S1 = String.Empty
                            jjmax_S1 = 0
                            strDBFile_S1 = _strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode)
                            strSQL_S1 = getPrintSQL_Header(strReportId, "", "")
                            ' When no header SQL is returned, the table is never created and the
                            ' row count stays at its initial 0.
                            If strSQL_S1 <> "" Then

                                db_S1 = New clsDBCommon

                                Using db_S1

                                    '   カレントDB（テーブル）取得
                                    db_S1.Open(strDBFile_S1)

                                    '   Attach句に渡すファイル名をDBオブジェクトに設定
                                    db_S1.Attach(strDBFile)

                                    '   [HEADER_TABLE]取得
                                    db_S1.Fill(strSQL_S1, dsData1_S1, "HEADER_TABLE")

                                    db_S1.Detach()
                                    db_S1.Close()
                                End Using 'db_S1

                                '   取得レコードがある場合
                                If dsData1_S1.Tables("HEADER_TABLE").Rows.Count <> 0 Then

                                    '   取得件数分ループ
                                    jjmax_S1 = dsData1_S1.Tables("HEADER_TABLE").Rows.Count - 1

                                End If

                            End If

                            ' Grouped reports give one file per header row. All others get a
                            ' single render with empty arguments.
                            If getExistStartYmFlg(strReportId) Then
                                iPageCount = 0
                                strStartYmNext = String.Empty
                                ' jjmax_S1 is the last row index, so the loop visits each header
                                ' row once.
                                For jj = 0 To jjmax_S1
                                    strStartYm = String.Empty
                                    strPrmSinsei_S1 = String.Empty
                                    '   取得レコードがある場合
                                    If dsData1_S1.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                        'start_ymのチェック
                                        If IsDBNull(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM")) = False AndAlso String.IsNullOrEmpty(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString) = False AndAlso IsDate(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString) Then
                                            ' The date is normalized to yyyy-MM-dd before it is
                                            ' compared and passed on. Rows whose START_YM is not a
                                            ' readable date keep an empty string.
                                            strStartYm = CDate(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("START_YM").ToString).ToString("yyyy-MM-dd")
                                        End If
                                        ' The number goes up only when the month differs from the
                                        ' previous row's. For example, A, A, B gives numbers 1, 1,
                                        ' 2.
                                        If strStartYmNext <> strStartYm Then
                                            iPageCount = iPageCount + 1
                                            strStartYmNext = strStartYm
                                        End If

                                        '申請取消しか判定
                                        If dsData1_S1.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") Then
                                            If IsDBNull(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG")) = False AndAlso String.IsNullOrEmpty(dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG").ToString) = False Then
                                                ' The value is taken only when it is neither DBNull
                                                ' nor empty, so a blank cell leaves the flag empty.
                                                strPrmSinsei_S1 = dsData1_S1.Tables("HEADER_TABLE").Rows(jj)("SHINSEI_SHINAI_FLG").ToString
                                            End If

                                            If strPrmSinsei_S1 = "1" Then
                                                ' Files in the same start-month group share the
                                                ' group number and differ only by timestamp.
                                                ptFileName = getReportName(strReportId) & iPageCount.ToString & "_ 申請なし_" & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                            Else
                                                ptFileName = getReportName(strReportId) & iPageCount.ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                            End If
                                        Else
                                            ptFileName = getReportName(strReportId) & iPageCount.ToString & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                        End If

                                    Else
                                        '申請データは存在しない場合
                                        ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                    End If

                                    ' Both the normalized start month and this row's flag reach
                                    ' getSectionReport. iPrintSts then decides whether an .xls
                                    ' file is written.
                                    getSectionReport(strReportId, strDBFile, iPrintSts, strStartYm, strPrmSinsei_S1)

                                    '印刷処理
                                    If iPrintSts <> 0 Then
                                        ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)

                                        ' Writes the document of the section report that
                                        ' getSectionReport just rendered.
                                        XlsExport1.Export(srReport.Document, ptFilePath)

                                        '戻り値に値がある場合は正常
                                        flgCheck = True

                                        strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")
                                    Else
                                        strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")
                                    End If
                                Next

                            Else

                                ' A single render with no start month or flag, for section reports
                                ' without start-month grouping.
                                getSectionReport(strReportId, strDBFile, iPrintSts, "", "")


                                '印刷処理
                                If iPrintSts <> 0 Then
                                    ' The name and path are built only once the render status is
                                    ' nonzero.
                                    ptFileName = getReportName(strReportId) & Now.ToString("yyyyMMdd_HHmmss") & ".xls"
                                    ptFilePath = IO.Path.Combine(_strConfReportOutFolder, ptFileName)
                                    XlsExport1.Export(srReport.Document, ptFilePath)
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]31", Nothing)
                                    '戻り値に値がある場合は正常
                                    flgCheck = True

                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]32", Nothing)
                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n")
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]33", Nothing)

                                Else
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]34", Nothing)
                                    strErrMsg += ("・" & ConvReportId(CStr(ptReportId(iCnt))) & " : " & GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n")
                                    WriteLog(enmLogType.LOG_DEBUG, "[frmCMFP010001]" & "[帳票ファイル出力画面]35", Nothing)
                                End If
                            End If
                        End If
                    End If
                Next
                '出力完了メッセージ
                If blnPDF Then            'チェックが１つ以上設定されている場合
                    ' One line per render attempt is gathered in strErrMsg and shown in a single
                    ' information box.
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003", strErrMsg, "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else                        'チェックが１つも設定されていない場合
                    funcShowMsgInformation(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ' Any failure ends the whole export. Remaining checked reports are skipped, and no
            ' summary is shown.
            subException(Me, ex)
        Finally
            ' Runs on every exit path, so the progress display opened at the top is closed.
            subScreenProgress(Me, 2)
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnOutExcel_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン押下処理
    ''' </summary>
    ''' <param name="sender">イベント呼び出し元</param>
    ''' <param name="e">イベント</param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnClose_Click：開始", Nothing)
        ' The trace line after Close is still written, because Close does not end this handler.
        Me.Close()
        WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]btnClose_Click：終了", Nothing)
    End Sub


    ''' <summary>
    ''' フォーム初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' sysInitialize runs first, so the title, icon and fixed size set afterwards take
        ' precedence. The form list grid is made editable as a whole, then column 1 is made
        ' read-only. setDataGridView puts the report name in that column, so only the checkbox can
        ' be changed.
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]subInit：開始", Nothing)

            ' 画面初期表示
            Call sysInitialize(Me)

            ' フォームタイトルの設定
            Me.Text = FRM_NAME

            'アイコン
            getSystemIcon(Me)

            ' 最大化ボタン非表示
            Me.MaximizeBox = False

            'サイズを固定する。
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            ' 帳票グリッド初期化
            Call dgvInitialize(dgvFormList, 1)

            ' 学校グリッド初期化
            Call dgvInitialize(dgvFormSchoolList, 1)

            ' グリッドのREADONLY設定
            Call dgvReadOnly(dgvFormList, False)

            '帳票名列のREADONLY設定
            dgvFormList.Columns(1).ReadOnly = True


        Catch ex As Exception
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[frmCMFP010001]" & "[帳票ファイル出力画面]subInit：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' DataGridViewセット処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()

        ' Called on Load after subInit has set up both grids.
        Try
            Dim i As Integer

            '学校コード追加
            dgvFormSchoolList.Rows.Add(True, _strSchoolCode, _strSchoolName)

            ' Rows.Add fills columns left to right, so each row starts checked (True) and shows
            ' the ConvReportId text in column 1. Rows are added in ptReportId order, which keeps
            ' grid index and list index aligned for the export handlers. An empty list adds no
            ' rows.
            For i = 0 To ptReportId.Count - 1 Step 1
                '登録処理
                dgvFormList.Rows.Add(True, ConvReportId(CStr(ptReportId(i))))

            Next

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

End Class
