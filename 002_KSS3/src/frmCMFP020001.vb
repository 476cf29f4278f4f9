' Lets the user pick reports from a checkbox list and export each checked one as PDF or Excel
' files into the configured report output folder. The constructor stores the report IDs and
' parameters. Load builds both grids from them and hands the parameters to the shared
' clsReportcommon helper. Each export button reads header rows from the school database, with the
' master database attached, and builds one report per header row through clsReportcommon. It then
' writes that report through the ActiveReports exporter on the form and collects a per-file result
' line for one closing summary message. The click handlers find a report ID by grid row index, so
' grid rows must stay in the same order as ptReportId.
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section

''' <summary>
''' 帳票ファイル出力画面（都道府県）クラス
''' </summary>
''' <remarks></remarks>
Public Class frmCMFP020001

#Region " 定数定義 "

    ''' <summary>
    ''' 定義体ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FRM_ID As String = "frmCMFP020001"

    ''' <summary>
    ''' 定義体名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const FRM_NAME As String = "帳票ファイル出力画面(都道府県)"

#End Region

#Region " 変数定義 "

    ''' <summary>
    ''' Report IDs in display order. setDataGridView adds one grid row per element in this order,
    ''' and both export handlers index this list with the grid row number.
    ''' </summary>
    Private ptReportId As ArrayList
    ''' <summary>
    ''' Report parameters passed to clsReportcommon.getinit on Load; the constructor also reads
    ''' element 1 as the school type.
    ''' </summary>
    Private ptReportParam As ArrayList
    ''' <summary>
    ''' Flag passed unchanged to clsReportcommon.getinit together with ptReportParam.
    ''' </summary>
    Private ptDispFlg As Boolean
    ''' <summary>
    ''' Full path of the master database file. Every header query attaches it to the school
    ''' database, and it is passed to both report builders.
    ''' </summary>
    Private strDBFile As String = clsDefine._strConfDbFolder + "\MASTER.db"

#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The designer constructor only builds the controls and leaves the report fields unset.
        ' The Load handler reads ptReportId, so working instances are created through the
        ' three-argument overload.
        Try
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Both lists must be non-null, because they are logged element by element below. arReportParam
    ''' needs at least two elements, because index 1 is read. Failures are logged nowhere here and
    ''' are rethrown to the caller.
    ''' </summary>
    Public Sub New(ByVal arReportId As ArrayList, ByVal arReportParam As ArrayList, ByVal bDispFlg As Boolean)
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]New：開始", Nothing)
            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]InitializeComponent()：終了１", Nothing)

            'ﾊﾟﾗﾒｰﾀを変数に格納する
            ptReportId = arReportId
            ptReportParam = arReportParam
            ptDispFlg = bDispFlg

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]InitializeComponent()：終了２", Nothing)

            ' Writes every ID at debug level so a failing export can be matched to the list the
            ' caller supplied.
            For i As Integer = 0 To arReportId.Count - 1
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]arReportId(" & i.ToString & ")=" & arReportId(i).ToString, Nothing)
            Next i

            For j As Integer = 0 To arReportParam.Count - 1
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]arReportParam(" & j.ToString & ")=" & arReportParam(j).ToString, Nothing)
            Next j

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]bDispFlg=" & bDispFlg, Nothing)

            ' Index 1 must exist: a one-element parameter list throws ArgumentOutOfRangeException
            ' here, which the Catch rethrows, so the form is never shown.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]ptReportParam(1)=" & ptReportParam(1).ToString, Nothing)
            ' Stores the school type in a shared field of clsReportcommon, so the report code sees
            ' it without it being passed. A later form instance overwrites it.
            clsReportcommon.strSchoolSyu = ptReportParam(1)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]strSchoolSyu=" & clsReportcommon.strSchoolSyu.ToString, Nothing)

            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]New：終了", Nothing)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region " フォームイベント処理 "

    ''' <summary>
    ''' フォームロードイベント
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベントオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub frmCMFP020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The order matters: subInit prepares the grids, setDataGridView fills them, and only then
        ' is clsReportcommon initialised with the stored parameters. Exceptions are rethrown to
        ' whoever showed the form.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]frmCMFP020001_Load：開始", Nothing)

            ''初期処理を行う
            Call subInit()
            'リストの初期化
            Call setDataGridView()
            ' 帳票共通関数を設定する
            Call clsReportcommon.getinit(ptReportParam, ptDispFlg)

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]frmCMFP020001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' PDF出力ボタン処理
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベントオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnOutPDF_Click(sender As System.Object, e As System.EventArgs) Handles btnOutPDF.Click
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnOutPDF_Click：開始", Nothing)

            ' Mode 1 starts the busy state. The Finally block always calls mode 2, even after
            ' Cancel, the folder check failing or an exception.
            Call clsCommon.subScreenProgress(Me, 1)

            'ファイルタイトルとパス
            Dim strTitle As String = ""
            Dim strPath As String = ""
            Dim strRepoortId As String = ""
            Dim intKengen As Integer = 0
            Dim intCount As Integer = 0
            Dim bCheck As Boolean = False
            Dim bOkFile As Boolean = False
            Dim iBunkatsuSu As Integer = 0
            Dim strMessage As String = Nothing

            'メッセージ表示はい押下時処理
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]1", Nothing)

                '出力フォルダチェック
                If clsCommon.funcCheckFolder(clsDefine._strConfReportOutFolder) = False Then
                    Exit Sub
                End If
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]2", Nothing)

                ' Row index intCount is also the index into ptReportId, which holds because
                ' setDataGridView added rows in list order.
                For intCount = 0 To dgvFormList.Rows.Count - 1

                    ' CBool converts the checkbox cell value; rows left unchecked are skipped and
                    ' add nothing to the summary.
                    If CBool(dgvFormList.Rows(intCount).Cells("Column4").Value) Then
                        bCheck = True
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]3", Nothing)
                        strRepoortId = ptReportId(intCount)
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]4", Nothing)

                        ' The report kind decides how data is read and which object is exported:
                        ' page reports export clsReportcommon.pdReport, and all other kinds export
                        ' clsReportcommon.srReport.Document.
                        If clsReportcommon.getReportSyu(strRepoortId) = clsReportcommon.ReportSyu_PageReport Then
                            'ページ帳票の場合(ルコム帳票)
                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]5", Nothing)
                            Dim rpDs As DataSet
                            Dim strMainSql As String
                            Dim iCntMain As Integer

                            'ここでヘッダデータを取得する
                            rpDs = New DataSet
                            strMainSql = String.Empty               'SQL文
                            iCntMain = 0                            'KEY複数
                            ' The school database file name joins the three configured codes with
                            ' no separator and adds ".db", inside the configured database folder.
                            Dim strDB_Path As String = clsDefine._strConfDbFolder + "\" + String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

                            ''帳票46の場合
                            ''************************************************************
                            'データ取得処理追加区分(2011/07/08追加)
                            If Microsoft.VisualBasic.Right(strRepoortId, 3) = "460" Then
                                ' Only IDs whose last three characters are "460", "490" or "040"
                                ' get a header query. Any other page report keeps strMainSql
                                ' empty, gets an empty HEADER_TABLE and is produced exactly once.
                                strMainSql = clsReportcommon.getPrintSQL_46_Kyotu_Distinct().ToString
                                '帳票490の場合
                                '************************************************************    
                            ElseIf Microsoft.VisualBasic.Right(strRepoortId, 3) = "490" Then
                                strMainSql = clsRpt490.getPrintSQL_Distinct(clsReportcommon.param1, clsReportcommon.param2).ToString
                                '帳票040の場合（学校マスタ参照）
                            ElseIf Microsoft.VisualBasic.Right(strRepoortId, 3) = "040" Then
                                strMainSql = clsReportcommon.getPrintSQL_Header(strRepoortId, "", "")
                                ' '''古いRuncomファイルが生成されている場合参加者ヘッダー、認定資格ヘッダー以外ループさせない！！！
                            End If
                            ' Opens the school database and attaches the master database so one
                            ' SQL statement can read both. It fills HEADER_TABLE, then detaches
                            ' and closes. Using disposes the connection even if Fill throws. The
                            ' Else branch adds an empty table so the row checks below never meet a
                            ' missing table.
                            If strMainSql <> "" Then
                                Using cDC20 As New clsDBCommon
                                    'Runcomデータベース接続
                                    cDC20.Open(strDB_Path)
                                    'Master.dbデータベース添付
                                    cDC20.Attach(strDBFile)
                                    cDC20.Fill(strMainSql, rpDs, "HEADER_TABLE")
                                    'Master.dbデータベース解除
                                    cDC20.Detach()
                                    cDC20.Close()
                                End Using
                                If rpDs.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    ' The last row index becomes the loop bound. For example, 3
                                    ' header rows give iCntMain = 2 and three passes. 0 rows leave
                                    ' it at 0, giving one pass with an empty table.
                                    iCntMain = rpDs.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            Else
                                ' 帳票40で学校マスタが存在しないとDataSetにテーブルが生成されない
                                rpDs.Tables.Add("HEADER_TABLE")
                            End If

                            ' Each pass builds and exports one file, so a report can produce
                            ' several files and several summary lines.
                            For i As Integer = 0 To iCntMain
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] ループ： " & i.ToString, Nothing)
                                Dim prm1 As String = String.Empty
                                Dim prm2 As String = String.Empty

                                '印刷データの取得処理
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]7-1", Nothing)

                                ''''ヘッダーデータの期間区分をPDFのファイル名に追加する(2011/02/05)
                                If rpDs.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]7-2", Nothing)
                                    ' With a SETVALUE5 column, the row supplies both report
                                    ' parameters. KIKAN_KBN must then exist as well, and the file
                                    ' name carries the 1-based row number. With
                                    ' SHINSEI_SHINAI_FLG, only prm2 is set. An empty table falls
                                    ' to the Else with no parameters.
                                    If rpDs.Tables("HEADER_TABLE").Columns.Contains("SETVALUE5") = True Then
                                        prm1 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("SETVALUE5").ToString
                                        prm2 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("KIKAN_KBN").ToString
                                        ' The name is the report name, then the row number, an
                                        ' underscore, a second-resolution timestamp in
                                        ' yyyyMMdd_HHmmss form and ".pdf". The first row gets the
                                        ' number 1.
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + (i + 1).ToString + "_" + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                    ElseIf rpDs.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") = True Then
                                        prm1 = ""
                                        ' A flag value of exactly "1" inserts "申請なし_" in the name;
                                        ' any other value, including empty, gives the plain name.
                                        prm2 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("SHINSEI_SHINAI_FLG").ToString
                                        If prm2 = "1" Then
                                            strTitle = clsReportcommon.getReportName(strRepoortId) + "申請なし_" + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                        Else
                                            strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                        End If
                                    End If
                                Else
                                    '***修正***(2012/02/25)**************************************************************************
                                    strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                    '************************************************************************************************
                                End If
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] prm1: " & prm1, Nothing)
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] prm2: " & prm2, Nothing)
                                ' Builds the page report into clsReportcommon.pdReport and sets
                                ' intKengen, which is tested next. The export below depends on
                                ' this call running first in the same pass.
                                Call clsReportcommon.getPageReport(strRepoortId, strDBFile, intKengen, prm1, prm2)

                                ' Zero means no file is written for this pass; the summary records
                                ' MSG_002 for it instead of MSG_005.
                                If intKengen <> 0 Then

                                    'パスの設定
                                    strPath = Path.Combine(clsDefine._strConfReportOutFolder, strTitle)

                                    '出力したPDFファイルのコピー先のパスとファイル名を指定して、エクスポートする
                                    PdfExport1.Export(clsReportcommon.pdReport, strPath)
                                    bOkFile = True
                                    ' strMessage starts as Nothing, which VB concatenates as an
                                    ' empty string. Each pass appends "・", the converted report
                                    ' ID, the result text and "$n". This gives one entry per file
                                    ' for the MSG_003 summary.
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n"
                                Else
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n"
                                End If
                            Next i
                        Else
                            '帳票の場合
                            Dim dsHead As DataSet
                            Dim strHeaderSQL As String
                            Dim strAleadyDate As String
                            Dim intNumber As Integer
                            ' Non-page reports always run the header query from getPrintSQL_Header
                            ' and use START_YM and SHINSEI_SHINAI_FLG from each row instead of
                            ' fixed report-ID cases.
                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]15", Nothing)
                            ''''ヘッダーデータを取得する 2011/11/04 ''''************
                            dsHead = New DataSet
                            strHeaderSQL = String.Empty               'SQL文
                            intNumber = 0                            'KEY複数

                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]16", Nothing)
                            Dim strDB_Path As String = clsDefine._strConfDbFolder + "\" + String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]17", Nothing)

                            ' Empty and blank strings are passed for the two extra arguments. When
                            ' the returned SQL is empty, no query runs and intNumber stays 0.
                            strHeaderSQL = clsReportcommon.getPrintSQL_Header(strRepoortId, "", "")
                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]18", Nothing)
                            If strHeaderSQL <> "" Then
                                Using cDC20 As New clsDBCommon
                                    'Runcomデータベース接続
                                    cDC20.Open(strDB_Path)
                                    'Master.dbデータベース添付
                                    cDC20.Attach(strDBFile)
                                    cDC20.Fill(strHeaderSQL, dsHead, "HEADER_TABLE")
                                    'Master.dbデータベース解除
                                    cDC20.Detach()
                                    cDC20.Close()

                                End Using
                                If dsHead.Tables("HEADER_TABLE").Rows.Count <> 0 Then
                                    ' Same bound rule as the page branch: N header rows give N
                                    ' passes, and zero rows give a single pass.
                                    intNumber = dsHead.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            End If
                            ''''ヘッダーデータを取得する 2011/11/04 ''''************
                            Dim intDateCnt As Integer = 0
                            Dim strDateAfter As String = String.Empty

                            ' Each pass turns one header row into one section report and one
                            ' exported file.
                            For j As Integer = 0 To intNumber
                                Dim strDate As String = String.Empty
                                Dim strJoukyou As String = String.Empty
                                '期間を複数でまとめている出力様式に対して「申請対象あり」と「申請対象なし」
                                'のファイルを出力
                                'ヘッダーのデータの作成日時で「_申請なし_」の追加するどうか判定する
                                If dsHead.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    ' DBNull leaves strDate empty. Text that IsDate accepts is
                                    ' rewritten as yyyy-MM-dd. Any other non-empty text is kept as
                                    ' it was read and still goes to the report builder.
                                    If IsDBNull(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM")) = False Then
                                        strDate = dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString
                                        '初了予定日Null日付以外判定
                                        If Not String.IsNullOrEmpty(strDate) Then
                                            'Null日付以外に有効日付かの判定
                                            If IsDate(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString) = True Then
                                                '更新値に変換
                                                Dim dtKousin As Date = CDate(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString)
                                                ' The normalised text is compared with the previous
                                                ' row below and is also the date argument of
                                                ' getSectionReport.
                                                strDate = dtKousin.ToString("yyyy-MM-dd")

                                            End If
                                        End If
                                    End If

                                    '' '' 2011/11/04 追加 ''********************
                                    If strDateAfter <> strDate Then
                                        ' The counter goes up only when the date differs from the
                                        ' previous row, so same-date rows share a number. START_YM
                                        ' values A, A, B give 1, 1, 2, while A, B, A give 1, 2, 3.
                                        intDateCnt = intDateCnt + 1
                                        strDateAfter = strDate
                                    End If


                                    ' ''震災出力様式かを判定するために追加 ''2011/11/29
                                    If dsHead.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") = True Then
                                        ' The flag is read only if the column exists and the value
                                        ' is neither DBNull nor empty, so strJoukyou stays empty
                                        ' for reports without it.
                                        If IsDBNull(dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG")) = False Then
                                            If String.IsNullOrEmpty(dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG").ToString) = False Then
                                                strJoukyou = dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG").ToString
                                            End If
                                        End If
                                    End If
                                    ' ''震災出力様式かを判定するために追加 ''2011/11/29 
                                    'ヘッダーデータの状況フラグで「必要書類がありません」の場合
                                    If strJoukyou = "1" Then
                                        ' A flag of "1" adds "_ 申請なし_" after the date counter.
                                        ' Otherwise the counter is followed by "_" and the
                                        ' timestamp.
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + intDateCnt.ToString + "_ 申請なし_" + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                    Else
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + intDateCnt.ToString + "_" + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                    End If
                                Else
                                    ' With no header rows, the name carries neither counter nor
                                    ' flag, and strDate and strJoukyou stay empty for the builder.
                                    strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".pdf"
                                End If

                                ' Fills clsReportcommon.srReport for this date and flag, and sets
                                ' intKengen; the export below reads the report this call left
                                ' behind.
                                Call clsReportcommon.getSectionReport(strRepoortId, strDBFile, intKengen, strDate, strJoukyou)

                                If intKengen <> 0 Then

                                    'パスの設定
                                    strPath = Path.Combine(clsDefine._strConfReportOutFolder, strTitle)

                                    '出力したPDFファイルのコピー先のパスとファイル名を指定して、エクスポートする
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]25", Nothing)
                                    ' Section reports are exported through their Document
                                    ' property, unlike page reports, which pass the report object
                                    ' itself.
                                    PdfExport1.Export(clsReportcommon.srReport.Document, strPath)
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]26", Nothing)
                                    bOkFile = True
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]27", Nothing)
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n"
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]28", Nothing)
                                Else
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]29", Nothing)
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n"
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]30", Nothing)
                                End If
                            Next j
                        End If
                    End If
                Next intCount

                ' Every checked row and every header pass has been processed at this point. The
                ' summary reflects all of them, whether a file was written or not.
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]31", Nothing)
                '一件もチェックされてないの場合、メッセージを表示
                If bCheck = False Then
                    ' MSG_001 is shown only when no row was checked; in that case strMessage is
                    ' still Nothing.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    ' The collected per-file lines are passed as the first substitution argument
                    ' of MSG_003, so one dialog lists every result.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", strMessage, "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]32", Nothing)
            End If

        Catch ex As Exception
            ' Unlike the constructor, Load and subInit, which rethrow, this handler passes the
            ' error with the form to clsCommon.subException. Files already written stay in the
            ' output folder.
            Call clsCommon.subException(Me, ex)
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnOutPDF_Click：終了", Nothing)
            ' Ends the busy state started with mode 1. This runs on every exit path of the
            ' handler.
            Call clsCommon.subScreenProgress(Me, 2)
        End Try
    End Sub

    ''' <summary>
    ''' EXCEL出力ボタン処理
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベントオブジェクト</param>
    ''' <remarks></remarks>
    Private Sub btnOutExcel_Click(sender As System.Object, e As System.EventArgs) Handles btnOutExcel.Click
        ' Follows the PDF handler step for step: same confirmation, folder check, header queries
        ' and naming rules. Only the ".xls" extension, the XlsExport1 exporter and the path join
        ' in the section branch differ.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnOutExcel_Click：開始", Nothing)

            Call clsCommon.subScreenProgress(Me, 1)

            'ファイルタイトルとパス
            Dim strTitle As String = ""
            Dim strPath As String = ""
            Dim strRepoortId As String = ""
            Dim intKengen As Integer = 0
            Dim intCount As Integer = 0
            Dim bCheck As Boolean = False
            Dim bOkFile As Boolean = False
            Dim iBunkatsuSu As Integer = 0
            Dim strMessage As String = Nothing

            'メッセージ表示はい押下時処理
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '出力フォルダチェック
                If clsCommon.funcCheckFolder(clsDefine._strConfReportOutFolder) = False Then
                    Exit Sub
                End If

                ' As in the PDF handler, the grid row number selects the report ID from
                ' ptReportId.
                For intCount = 0 To dgvFormList.Rows.Count - 1
                    If CBool(dgvFormList.Rows(intCount).Cells("Column4").Value) Then
                        bCheck = True
                        strRepoortId = ptReportId(intCount)

                        'ページ帳票の場合
                        If clsReportcommon.getReportSyu(strRepoortId) = clsReportcommon.ReportSyu_PageReport Then
                            Dim rpDs As DataSet
                            Dim strMainSql As String
                            Dim iCntMain As Integer

                            'ここでヘッダデータを取得する
                            rpDs = New DataSet
                            strMainSql = String.Empty               'SQL文
                            iCntMain = 0                            'KEY複数
                            Dim strDB_Path As String = clsDefine._strConfDbFolder + "\" + String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

                            ''帳票46の場合
                            ''************************************************************   
                            'データ取得処理追加区分(2011/07/08追加)
                            If Microsoft.VisualBasic.Right(strRepoortId, 3) = "460" Then
                                ' Only IDs ending in "460", "490" or "040" get a header query.
                                ' Other page reports run once with an empty HEADER_TABLE.
                                strMainSql = clsReportcommon.getPrintSQL_46_Kyotu_Distinct().ToString
                                '帳票490の場合
                                '************************************************************    
                            ElseIf Microsoft.VisualBasic.Right(strRepoortId, 3) = "490" Then
                                strMainSql = clsRpt490.getPrintSQL_Distinct(clsReportcommon.param1, clsReportcommon.param2).ToString
                                '帳票040の場合（学校マスタ参照）
                            ElseIf Microsoft.VisualBasic.Right(strRepoortId, 3) = "040" Then
                                strMainSql = clsReportcommon.getPrintSQL_Header(strRepoortId, "", "")
                                ' '''古いRuncomファイルが生成されている場合参加者ヘッダー、認定資格ヘッダー以外ループさせない！！！
                            End If
                            If strMainSql <> "" Then
                                ' Same connection order as the PDF path: open the school database,
                                ' attach the master database, fill HEADER_TABLE, detach and close.
                                Using cDC20 As New clsDBCommon
                                    'Runcomデータベース接続
                                    cDC20.Open(strDB_Path)
                                    'Master.dbデータベース添付
                                    cDC20.Attach(strDBFile)
                                    cDC20.Fill(strMainSql, rpDs, "HEADER_TABLE")
                                    'Master.dbデータベース解除
                                    cDC20.Detach()
                                    cDC20.Close()

                                End Using
                                If rpDs.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    ' Three header rows give iCntMain = 2, so three workbook files
                                    ' are attempted. No rows still give one pass.
                                    iCntMain = rpDs.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            Else
                                ' 帳票40で学校マスタが存在しないとDataSetにテーブルが生成されない
                                rpDs.Tables.Add("HEADER_TABLE")
                            End If
                            For i As Integer = 0 To iCntMain

                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] ループ： " & i.ToString, Nothing)

                                Dim prm1 As String = String.Empty
                                Dim prm2 As String = String.Empty

                                '印刷データの取得処理
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]7-1", Nothing)

                                ''''ヘッダーデータの期間区分をファイル名に追加する(2011/02/05)
                                If rpDs.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]7-2", Nothing)
                                    If rpDs.Tables("HEADER_TABLE").Columns.Contains("SETVALUE5") = True Then
                                        prm1 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("SETVALUE5").ToString
                                        prm2 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("KIKAN_KBN").ToString
                                        ' The same name pattern as the PDF branch with ".xls":
                                        ' report name, 1-based row number, "_", the timestamp.
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + (i + 1).ToString + "_" + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                    ElseIf rpDs.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") = True Then
                                        prm1 = ""
                                        prm2 = rpDs.Tables("HEADER_TABLE").Rows(i).Item("SHINSEI_SHINAI_FLG").ToString
                                        If prm2 = "1" Then
                                            strTitle = clsReportcommon.getReportName(strRepoortId) + "申請なし_" + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                        Else
                                            strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                        End If
                                    End If
                                Else
                                    '***修正***(2012/02/25)**************************************************************************
                                    strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                    '************************************************************************************************
                                End If

                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] prm1: " & prm1, Nothing)
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "] prm2: " & prm2, Nothing)
                                '印刷データの取得処理
                                Call clsReportcommon.getPageReport(strRepoortId, strDBFile, intKengen, prm1, prm2)

                                ' A zero intKengen skips the export and records MSG_002 for this
                                ' pass.
                                If intKengen <> 0 Then

                                    'パスの設定
                                    strPath = Path.Combine(clsDefine._strConfReportOutFolder, strTitle)
                                    '出力したファイルのコピー先のパスとファイル名を指定して、エクスポートする
                                    XlsExport1.Export(clsReportcommon.pdReport, strPath)
                                    ' The page report object left by getPageReport is exported
                                    ' directly here, as in the PDF path.
                                    bOkFile = True
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n"
                                Else
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n"
                                End If
                            Next i
                        Else
                            Dim dsHead As DataSet
                            Dim strHeaderSQL As String
                            Dim strAleadyDate As String
                            Dim intNumber As Integer

                            ''''ヘッダーデータを取得する 2011/11/04 ''''************
                            dsHead = New DataSet
                            strHeaderSQL = String.Empty               'SQL文
                            strAleadyDate = String.Empty
                            intNumber = 0                            'KEY複数

                            Dim strDB_Path As String = clsDefine._strConfDbFolder + "\" + String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

                            ' Same header SQL source as the PDF section branch, with blank extra
                            ' arguments.
                            strHeaderSQL = clsReportcommon.getPrintSQL_Header(strRepoortId, "", "")
                            If strHeaderSQL <> "" Then
                                Using cDC20 As New clsDBCommon
                                    'Runcomデータベース接続
                                    cDC20.Open(strDB_Path)
                                    'Master.dbデータベース添付
                                    cDC20.Attach(strDBFile)
                                    cDC20.Fill(strHeaderSQL, dsHead, "HEADER_TABLE")
                                    'Master.dbデータベース解除
                                    cDC20.Detach()
                                    cDC20.Close()

                                End Using
                                If dsHead.Tables("HEADER_TABLE").Rows.Count <> 0 Then
                                    ' One pass per header row, or a single pass when the table is
                                    ' empty.
                                    intNumber = dsHead.Tables("HEADER_TABLE").Rows.Count - 1
                                End If
                            End If
                            Dim intDateCnt As Integer = 0
                            Dim strDateAfter As String = String.Empty

                            For j As Integer = 0 To intNumber
                                Dim strDate As String = String.Empty
                                Dim strJoukyou As String = String.Empty
                                ''''ヘッダーのデータの作成日時で「_申請なし_」の追加するどうか判定する　""" 2011/12/01
                                If dsHead.Tables("HEADER_TABLE").Rows.Count > 0 Then
                                    ' START_YM is normalised the same way as in the PDF handler.
                                    ' Only text that parses as a date becomes yyyy-MM-dd, and
                                    ' DBNull leaves it empty.
                                    If IsDBNull(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM")) = False Then
                                        strDate = dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString
                                        '初了予定日Null日付以外判定
                                        If Not String.IsNullOrEmpty(strDate) Then
                                            'Null日付以外に有効日付かの判定
                                            If IsDate(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString) = True Then
                                                '更新値に変換
                                                Dim dtKousin As Date = CDate(dsHead.Tables("HEADER_TABLE").Rows(j).Item("START_YM").ToString)
                                                strDate = dtKousin.ToString("yyyy-MM-dd")
                                            End If
                                        End If
                                    End If

                                    '' 2011/11/04 追加 ''********************
                                    If strDateAfter <> strDate Then
                                        ' The counter rises on each change of date from the
                                        ' previous row, so it numbers runs of equal dates rather
                                        ' than distinct dates.
                                        intDateCnt = intDateCnt + 1
                                        strDateAfter = strDate
                                    End If


                                    '2011/11/29 追加 ''震災出力様式かを判定するために追加 2011/11/29
                                    If dsHead.Tables("HEADER_TABLE").Columns.Contains("SHINSEI_SHINAI_FLG") = True Then
                                        If IsDBNull(dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG")) = False Then
                                            If String.IsNullOrEmpty(dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG").ToString) = False Then
                                                strJoukyou = dsHead.Tables("HEADER_TABLE").Rows(j).Item("SHINSEI_SHINAI_FLG").ToString
                                            End If
                                        End If
                                    End If

                                    ' Flag "1" adds "_ 申請なし_" to the workbook name, matching the
                                    ' PDF rule.
                                    If strJoukyou = "1" Then
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + intDateCnt.ToString + "_ 申請なし_" + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                    Else
                                        strTitle = clsReportcommon.getReportName(strRepoortId) + intDateCnt.ToString + "_" + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                    End If
                                Else
                                    strTitle = clsReportcommon.getReportName(strRepoortId) + Now().ToString("yyyyMMdd_HHmmss") + ".xls"
                                End If
                                ' getSectionReport must run before the export below, because the
                                ' export reads clsReportcommon.srReport afterwards.
                                Call clsReportcommon.getSectionReport(strRepoortId, strDBFile, intKengen, strDate, strJoukyou)

                                ' In this branch the output path is built by joining the folder
                                ' and the title with a backslash rather than through Path.Combine.
                                If intKengen <> 0 Then

                                    'パスの設定
                                    strPath = clsDefine._strConfReportOutFolder + "\" + strTitle

                                    '出力したファイルのコピー先のパスとファイル名を指定して、エクスポートする
                                    XlsExport1.Export(clsReportcommon.srReport.Document, strPath)
                                    ' Once the file is written, the entry appended to strMessage
                                    ' reports MSG_005 for this report.
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]31", Nothing)
                                    bOkFile = True
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]32", Nothing)
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", "") & "$n"
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]33", Nothing)
                                Else
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]34", Nothing)
                                    strMessage = strMessage + "・" + clsCommon.ConvReportId(ptReportId(intCount)) & " : " & clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", "") & "$n"
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" + FRM_ID + "][" + FRM_NAME + "]35", Nothing)
                                End If
                            Next j

                        End If
                    End If
                Next intCount

                '一件もチェックされてないの場合、メッセージを表示
                If bCheck = False Then
                    ' Shown only when no grid row was checked.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    ' One summary dialog lists every workbook result collected in strMessage.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", strMessage, "", ""), MessageBoxIcon.Asterisk, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If
        Catch ex As Exception
            ' Errors go to clsCommon.subException with the form instead of being rethrown, so the
            ' form stays open.
            Call clsCommon.subException(Me, ex)
        Finally
            ' Ends the busy state. Here it runs before the trace line, the reverse of the PDF
            ' handler's Finally order.
            Call clsCommon.subScreenProgress(Me, 2)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnOutExcel_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じるボタン処理
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト</param>
    ''' <param name="e">イベントオブジェクト</param>
    ''' <remarks> </remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnClose_Click：開始", Nothing)

        ' Closing the form writes nothing and clears no shared clsReportcommon state.
        Me.Close()

        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]btnClose_Click：終了", Nothing)
    End Sub

#End Region

#Region " 入力画面処理  "
    ''' <summary>
    ''' システム初期処理
    ''' </summary>
    ''' <remarks>システム初期処理
    ''' </remarks>
    Private Sub subInit()
        ' Errors here are rethrown to the Load handler, which rethrows them as well.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subInit：開始", Nothing)

            ' The common system setup runs before the title, icon and border are set, so these
            ' form-specific values are applied last.
            clsCommon.sysInitialize(Me)

            Me.Text = FRM_NAME

            Call clsCommon.getSystemIcon(Me)
            ' Disabling maximise and using a fixed single border keep the user from resizing the
            ' form.
            Me.MaximizeBox = False
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle

            'DataGridViewの初期化
            clsCommon.dgvInitialize(dgvFormList, 1)
            ' Both grids get the same common setup with argument 1 before any rows are added in
            ' setDataGridView.
            clsCommon.dgvInitialize(dgvSchoolList, 1)

            ' The report grid is made editable so its checkbox cells can be toggled. Column 1 is
            ' then locked again, leaving the report ID text read-only.
            clsCommon.dgvReadOnly(dgvFormList, False)
            dgvFormList.Columns(1).ReadOnly = True

        Catch ex As Exception
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' リスト初期化(データグリッドビュー）
    ''' </summary>
    ''' <remarks>Dbから１覧データを取得しＤａｔａｇridViewに設定する
    ''' <para>作成情報：2011/08/08 </para>
    ''' </remarks>
    Private Sub setDataGridView()
        Try
            ' The school grid always gets exactly one row: a True first value, then the configured
            ' school code and name.
            dgvSchoolList.Rows.Add(True, clsDefine._strSchoolCode, clsDefine._strSchoolName)

            ' One report row per ID in list order, each starting with True, so row i refers to
            ' ptReportId(i) for the export handlers.
            For i As Integer = 0 To ptReportId.Count - 1
                dgvFormList.Rows.Add(True, clsCommon.ConvReportId(ptReportId(i)))
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

End Class
