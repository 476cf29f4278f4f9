' Runs a Windows Forms screen that imports a decision-notice CSV for the current school and
' processing year. It shows the student count and amount figures next to the last decided grant,
' and writes the confirmed result back into the school's local database file. Form load builds
' empty DataSets from the database schemas. The import and display buttons clear those DataSets,
' refill them through DataSearch, overlay CSV values when importing, and pass the result to
' setDispData and DispParts. The decide button copies the inputs back with getDispData, then
' DataInsert deletes and reinserts the affected rows in one transaction and reloads the screen
' data before committing. g_dstData, g_dstDecide, g_iDispMode and the serial and modify numbers
' are shared between handlers, so the order is load, then import or display, then decide.
Imports GrapeCity.ActiveReports
Imports System.Text

''' <summary>
''' 支給実績確定通知確認
''' </summary>
''' <remarks></remarks>
Public Class frmSCPR020001

    '******************************************************************************
    'クラス概要       :支給実績確定通知確認
    '******************************************************************************

#Region "列挙体定義"
    ''' <summary>
    ''' 表示モード
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum enDispMode As Integer
        ''' <summary>
        ''' Screen state passed to DispParts and to DataSearch and the SQL builders. eCsvIn is set
        ''' after a successful import and is the only state that shows the decide button. eDecide is
        ''' set by DataInsert after a save. eDisp is set by the display button. DataSearch,
        ''' CreateSQL_SelectJksDaityo_Base and
        ''' CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes treat eDecide and eDisp the
        ''' same way.
        ''' </summary>
        eDefault = 0
        eCsvIn = 1
        eDecide = 2
        eDisp = 3
    End Enum
    ''' <summary>
    ''' Result codes returned by DataInsert. The shown code returns eNormal after a commit, eCancel
    ''' when the user declines to overwrite an already decided state, and eCsvDataError when the CSV
    ''' serial or modify number no longer matches the database. btnDecide_Click shows a message for
    ''' eCsvDataError and eAbnormal only.
    ''' </summary>
    Private Enum enEndCode As Integer
        eNormal = 0
        eAbnormal = 1
        eCancel = 2
        eDataNone = 3
        eCsvDataError = 4
    End Enum
#End Region

#Region "定数定義"
    '自身のフォームID
    Private Const FRM_ID As String = "frmSCPR020001"
    '自身のフォーム名
    Private Const FRM_NAME As String = "支給実績確定通知確認"
    'レポートID
    Private Const C_REPORT_ID As String = "支給実績通知書"
#End Region

#Region "変数定義"

    ''' <summary>
    ''' Holds one DataTable per database table created in InitMakeTable, each looked up by table
    ''' name. DataSearch fills it, the CSV import and getDispData edit it, and DataInsert reads
    ''' every row of it to rebuild the database rows. ClearDispData empties the rows but keeps the
    ''' schemas, so the tables are reused for every load.
    ''' </summary>
    Private g_dstData As System.Data.DataSet   '画面に展開するデータセット(一覧のデータに使用)
    ''' <summary>
    ''' Holds the decided grant data: T_KOUFUINFO, T_KOJINKOUFUINFO, T_KOJINKOUFUGOKEIINFO and
    ''' T_KANENDO_SIKYU_INFO for the latest confirmed apply count. Only setDispData reads it, and
    ''' only the two DECIDE_KINGAKU values are used, to build the decided total.
    ''' </summary>
    Private g_dstDecide As System.Data.DataSet '画面表示に使用する確定されているテーブルデータ
    ''' <summary>
    ''' Current screen state. It is read by setDispData to decide whether the document number and
    ''' date are loaded, and by btnDecide_Click when it calls DataInsert. DataInsert sets it to
    ''' eDecide on success.
    ''' </summary>
    Private g_iDispMode As Integer = enDispMode.eDefault

    '帳票関連---------------------------
    Private g_arReportID As New ArrayList 'レポート
    ''' <summary>
    ''' Report parameters added in form load: prefecture code, school type, school code, course, and
    ''' at index 4 the school serial number. DataSearch and DataInsert overwrite index 4 with
    ''' g_iSchoolSerialNo.
    ''' </summary>
    Private g_arReportsParam As New ArrayList '印刷パラメータ
    ''' <summary>
    ''' Path of the per-school database file inside the configured DB folder, named by concatenating
    ''' prefecture code, school type and school code plus ".db". For example, codes 13, 1 and 001
    ''' give 131001.db. Every DB open and schema lookup in this form uses this path.
    ''' </summary>
    Private g_strSchoolFile As String = IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''' <summary>
    ''' File name taken from the first CSV record during import. CreateSQL_UpdateStateManage writes
    ''' it to SHINSA_CSV_FILE_NAME, so it must be set by an import before a decision is saved.
    ''' </summary>
    Private g_strInCsvFileName As String = ""
    ''' <summary>
    ''' Latest T_STATE_MANAGE serial with SYORI_KBN '10' for this school and year, read by
    ''' DataSearch (0 when none exists). It is also used as SCHOOL_SERIAL_NUMBER in inserted
    ''' application rows and as the key of the state update.
    ''' </summary>
    Private g_iSchoolSerialNo As Integer = 0
    Private g_iCsvSchoolSerialNo As Integer = 0
    ''' <summary>
    ''' g_iModifyNo is the database maximum of MODIFY_TIMES, read inside DataInsert. g_iCsvModifyNo
    ''' and g_iCsvSchoolSerialNo come from the first CSV record. In eCsvIn mode DataInsert saves
    ''' only when both serial numbers and both modify numbers match.
    ''' </summary>
    Private g_iModifyNo As Integer = 0
    Private g_iCsvModifyNo As Integer = 0
    ''' <summary>
    ''' Decided total (general plus past-year) from g_dstDecide, computed in setDispData. It keeps
    ''' its previous value when the decided tables are empty, so ClearDispData resets it to zero
    ''' before each reload.
    ''' </summary>
    Private g_lKoufuDecideAmount As Long = 0
    ''' <summary>
    ''' Performance amount from T_JISSEIKIINFO. Like the decided total, it keeps its previous value
    ''' when the row has no parsable amount, and ClearDispData resets it.
    ''' </summary>
    Private g_lJissekiAmount As Long = 0

#End Region

#Region "フォームロード"

    ''' <summary>
    ''' Order matters here. InitMakeTable must create g_dstData and g_dstDecide before any button
    ''' handler calls ClearDispData or DataSearch, and DispParts runs last so the initial eDefault
    ''' state hides the decide button and disables the inputs.
    ''' </summary>
    Private Sub frmSCPR020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCPR020001_Load：開始")

            'クラス初期化
            SubInit()

            '起動時（画面非表示時）の初期表示は全てクリア
            g_iDispMode = enDispMode.eDefault

            'フォームの初期化(背景色や権限を設定)  各画面での個別処理を行うため
            Call clsCommon.sysInitialize(Me)

            'レポート関連設定---------------------------------
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID, clsDefine._strSchoolShu, "01"))
            ' The five entries must keep this order because later code addresses the serial number
            ' by index 4.
            g_arReportsParam.Add(clsDefine._strTDFKCode)
            g_arReportsParam.Add(clsDefine._strSchoolShu)
            g_arReportsParam.Add(clsDefine._strSchoolCode)
            g_arReportsParam.Add(clsDefine._strSchoolCource)
            ' Placeholder for the school serial number; DataSearch replaces it once the latest
            ' state row is read.
            g_arReportsParam.Add(0)

            'データセットの初期化
            Call InitMakeTable()

            '初期画面作成
            Call DispParts(g_iDispMode)

        Catch ex As Exception
            ' Errors during load are reported through subException instead of being rethrown, and
            ' the Finally still writes the end trace.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCPR020001_Load：終了")
        End Try
    End Sub

#End Region

#Region "保存処理"

#End Region

#Region "出力処理"

#End Region

#Region "画面操作"
    ''' <summary>
    ''' 閉じるボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始")
        Dim strMsg As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_001")

        ' Cancel is the default button, so pressing Enter on the prompt leaves the form open.
        Dim iReturn As DialogResult = clsMsgCommon.funcShowMsgQuestion(strMsg, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
        If iReturn = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了")
    End Sub


    '決定通知取込
    ''' <summary>
    ''' 決定通知取込
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(sender As System.Object, e As System.EventArgs) Handles btnCsvIn.Click
        ' Import flow: confirm, clear the screen, check both folders, pick the newest matching
        ' CSV, load the database rows in eCsvIn mode, parse the CSV, and check its serial and
        ' modify numbers against the database. Then it copies the CSV values into g_dstData,
        ' refreshes the display and moves the file away. Each failure branch returns the screen to
        ' eDefault, leaving it empty because ClearDispData has already run.
        Try
            Dim strCsvFileName As String = String.Empty
            Dim iRowCount As Integer = 0
            Dim strErrorMsg As String = String.Empty

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：開始")
            ' subProgress(Me) is paired with subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) in Finally. Exit Sub and Exit Try
            ' inside Try still run Finally, so the pair holds on every early return.
            clsCommon.subProgress(Me)

            'メモリ上のデータを全て破棄して、ＤＢより再取得する
            Dim strMsg As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_002")
            Dim iReturn As DialogResult = clsMsgCommon.funcShowMsgQuestion(strMsg, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)
            ' Exit Try skips the rest of the import but still reaches the Finally. Nothing has
            ' been cleared yet, so the current screen data stays as it was.
            If iReturn <> Windows.Forms.DialogResult.OK Then
                Exit Try
            End If
            ' Clearing happens before any folder or file check, so every early exit below leaves
            ' an empty screen rather than stale figures.
            ClearDispData()

            Dim bCheck As Boolean = False
            ' The import folder is a fixed subfolder of the configured CSV input folder. If
            ' funcCheckFolder reports false, the import stops without reading anything.
            Dim strTargetFolder As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "32_実績決定_県_学校")
            If Not clsCommon.funcCheckFolder(strTargetFolder) Then
                g_iDispMode = enDispMode.eDefault
                Call DispParts(g_iDispMode)
                Exit Sub
            End If

            '決定通知CSVファイルチェック
            If Not clsCommon.funcCheckFolder(System.IO.Path.Combine(strTargetFolder, "99_取込済みCSV")) Then
                g_iDispMode = enDispMode.eDefault
                Call DispParts(g_iDispMode)
                Exit Sub
            End If

            ' The generated name is cut to its first 15 characters and given the "*_Y-21.csv"
            ' suffix to form a wildcard pattern. For example, a generated name beginning
            ' "ABCDEFGHIJKLMNO" becomes "ABCDEFGHIJKLMNO*_Y-21.csv". getLatestFilePath then picks
            ' the newest match in the import folder. The generated name must be at least 15
            ' characters long for Substring to succeed.
            clsCsvCommon.funcMakeCSVFileName(strCsvFileName)
            strCsvFileName = strCsvFileName.Substring(0, 15) & "*_Y-21.csv"
            strCsvFileName = clsCommon.getLatestFilePath(strTargetFolder, strCsvFileName)

            '決定通知内容確認
            If Not System.IO.File.Exists(strCsvFileName) Then
                Dim strWarningMsg As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_003")
                clsMsgCommon.funcShowMsgWarning(strWarningMsg, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                g_iDispMode = enDispMode.eDefault
                Call DispParts(g_iDispMode)
                Exit Sub
            End If

            'ベースデータの読込
            Call DataSearch(g_dstData, enDispMode.eCsvIn)

            '支給実績報告書/通知書データがない場合処理終了
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                Dim iMsgId As String = "MSG_012"
                Dim strMsg2 As String = clsMsgCommon.GetMessage(Me.FRM_ID, iMsgId)
                clsMsgCommon.funcShowMsgInformation(strMsg2, MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                g_iDispMode = enDispMode.eDefault
                Call DispParts(g_iDispMode)

                Exit Sub

            End If

            Dim alCsvData As New ArrayList
            ' InputCSV fills alCsvData with csvInJissekiHoukoku records. On failure it returns
            ' False and reports the failing row count and an error text, which MSG_005 shows
            ' below.
            bCheck = clsCsvCommon.InputCSV(18, strCsvFileName, alCsvData, iRowCount, strErrorMsg)

            If bCheck = True Then
                ' The record layout the code relies on is: item 0 carries the file name, serial
                ' and modify numbers; item 3 the performance fields; item 4 the past-year fields;
                ' items 5 onward one record per student. More than five items means at least one
                ' student record. With five or fewer items nothing is copied, but the code below
                ' still switches to eCsvIn and moves the file.
                If alCsvData.Count > 5 Then
                    g_strInCsvFileName = alCsvData.Item(0).strCSVFileName
                    Dim lValue As Long = 0
                    Dim csvData As clsCsvCommon.csvInJissekiHoukoku
                    g_iCsvSchoolSerialNo = 0
                    ' An unparsable serial or modify number leaves the field at 0, which then has
                    ' to pass the two database checks below. The Long is narrowed into an Integer
                    ' field on assignment.
                    If Long.TryParse(alCsvData.Item(0).strSinSeiKai, lValue) Then
                        g_iCsvSchoolSerialNo = lValue
                    End If

                    g_iCsvModifyNo = 0
                    If Long.TryParse(alCsvData.Item(0).strSyuuseiKai, lValue) Then
                        g_iCsvModifyNo = lValue
                    End If

                    Dim blnCheckSerialNumberForDB As Boolean = False
                    ' If the serial-number check against the database fails, the import ends here
                    ' and the CSV stays in the import folder, so the next import finds it again.
                    blnCheckSerialNumberForDB = clsCsvCommon.CheckSerialNoForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, Nothing, False, True)
                    If blnCheckSerialNumberForDB = False Then
                        g_iDispMode = enDispMode.eDefault
                        Call DispParts(g_iDispMode)
                        Exit Sub
                    End If
                    'データベースのデータとが異なる場合
                    Dim blnCheckSerialNumber As Boolean = False
                    ' When the modify count differs from the database, the file is moved out of
                    ' the import folder before returning. Because getLatestFilePath looks only in
                    ' the import folder, that file is not picked up again.
                    blnCheckSerialNumber = clsCsvCommon.CheckModifyTimesForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)

                    If blnCheckSerialNumber = False Then
                        clsCsvCommon.funcRemoveFolderCSV(strCsvFileName)
                        g_iDispMode = enDispMode.eDefault
                        Call DispParts(g_iDispMode)
                        Exit Sub

                    End If

                    ' A row is added when the database had none, so the Rows(0) writes below
                    ' always have a target. Columns not set from the CSV stay null in that new
                    ' row.
                    If g_dstData.Tables("T_JISSEIKIINFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_JISSEIKIINFO").Rows.Add()
                    End If

                    csvData = CType(alCsvData.Item(3), clsCsvCommon.csvInJissekiHoukoku)
                    With g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
                        .Item("DECIDE_DAY") = csvData.strJissekiDecideDay '決定通知年月日
                        .Item("STATUS") = csvData.strJissekiStatus
                        ' The amount is written only when the CSV text parses as a Long. Otherwise
                        ' the value loaded from the database is kept.
                        If Long.TryParse(csvData.strJissekiAmount, lValue) Then
                            .Item("JISSEIKI_AMOUNT") = lValue
                        End If
                    End With

                    If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                        g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()
                    End If

                    ' The past-year decided amount is likewise updated only when it parses, while
                    ' BIKOU is copied as text in every case.
                    csvData = CType(alCsvData.Item(4), clsCsvCommon.csvInJissekiHoukoku)
                    With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                        If Long.TryParse(csvData.strKanendoDecideKingaku, lValue) Then
                            .Item("DECIDE_KINGAKU") = lValue
                        End If 'データタイプが違うものはこっち
                        .Item("BIKOU") = csvData.strKanendoBikou
                    End With

                    ' Each student record is matched to its application row and its grant row by
                    ' CERTIFICATION_ID. Single quotes are doubled for the DataTable filter
                    ' expression, so an ID of O'B becomes the filter value 'O''B'. The first match
                    ' in each table receives the CSV values.
                    For iRowConunt = 5 To alCsvData.Count - 1
                        Dim dtrSinsei() As DataRow = Nothing
                        Dim dtr() As DataRow = Nothing
                        csvData = CType(alCsvData.Item(iRowConunt), clsCsvCommon.csvInJissekiHoukoku)

                        dtrSinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" + Replace(csvData.strCertificationId, "'", "''") + "'")
                        '申請書データ
                        dtr = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID = '" + Replace(csvData.strCertificationId, "'", "''") + "'")

                        ' SETVALUE9 and SETVALUE10 hold the CSV values only until a decision is
                        ' saved, because getDispData overwrites both for every application row
                        ' with the chosen date and document number.
                        dtrSinsei(0).Item("SETVALUE9") = csvData.strShinseiSetValue9
                        dtrSinsei(0).Item("SETVALUE10") = csvData.strShinseiSetValue10
                        With dtr(0)

                            '文書番号
                            .Item("DECIDE_BUNSYO_NO") = csvData.strDecideBunsyoNo

                        End With
                    Next

                End If

                '正常に取り込みを行えた場合
                g_dstData.AcceptChanges()
                '計数の再計算
                g_iDispMode = enDispMode.eCsvIn
                ' setDispData runs with g_iDispMode already set to eCsvIn. In that state it does
                ' not load the document number or date from T_JISSEIKIINFO, so those inputs keep
                ' the empty text and today's date set by ClearDispData.
                Call setDispData()
                'データの入力が可能なのか判断するために行う

                Call DispParts(g_iDispMode)
                'データ取り込み対象ファイルを取込済みフォルダに移動
                clsCsvCommon.funcRemoveFolderCSV(strCsvFileName)
                ' The success message is shown only after the file has been moved and the screen
                ' refreshed.
                strMsg = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_004")
                clsMsgCommon.funcShowMsgInformation(strMsg, MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

            Else
                '正常に取り込みを行なえなかった場合
                strMsg = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_005", iRowCount.ToString, strErrorMsg)
                ' No state changes on this branch; the tables keep the database rows loaded above
                ' and the screen keeps its cleared state.
                clsMsgCommon.funcShowMsgWarning(strMsg, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 表示ボタン　押下時処理
    ''' </summary>
    ''' <param name="sender"></param> 
    ''' <param name="e"></param> 
    ''' <remarks></remarks>
    Private Sub btnDisp_Click(sender As System.Object, e As System.EventArgs) Handles btnDisp.Click
        ' Reloads the last saved state from the database without any CSV. Because DispParts hides
        ' the decide button in eDisp, values shown here cannot be saved from this screen.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：開始")
            clsCommon.subProgress(Me)
            Dim strMag As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_006")
            Dim iRes As System.Windows.Forms.DialogResult = clsMsgCommon.funcShowMsgQuestion(strMag, MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            If iRes = Windows.Forms.DialogResult.OK Then
                '全てのクリア
                ClearDispData()

                ' In eDisp mode, DataSearch loads nothing when the latest state serial is 0 or its
                ' status is '1', which leads to the MSG_007 branch below.
                Call DataSearch(g_dstData, enDispMode.eDisp)

                'データが無い場合、メッセージを表示
                '交付申請書データがある場合（支給実績報告書/通知書データがある場合も）に表示処理を行う
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                    g_iDispMode = enDispMode.eDisp
                    setDispData()
                Else
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_007"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                End If

                ' DispParts runs on both branches, so a failed display also returns the controls
                ' to the disabled eDefault state.
                Call DispParts(g_iDispMode)
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 確定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(sender As System.Object, e As System.EventArgs) Handles btnDecide.Click
        ' Save flow: confirm, require a document number, reject tab characters in text controls,
        ' copy the inputs into g_dstData, and run DataInsert. Whatever code comes back, the screen
        ' is then recalculated with setDispData and redrawn with DispParts for the resulting mode.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：開始")
            clsCommon.subProgress(Me)

            Dim strMsg As String
            Dim iRes As DialogResult

            '不整合確認メッセージ
            strMsg = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_008")
            iRes = clsMsgCommon.funcShowMsgQuestion(strMsg, _
                                                  MessageBoxIcon.Question, _
                                                  MessageBoxButtons.OKCancel, _
                                                  MessageBoxDefaultButton.Button2)

            ' A cancelled confirmation leaves both the data and the mode unchanged.
            If iRes = Windows.Forms.DialogResult.OK Then

                '確定処理チェック
                If CheckDispData() Then

                    'タブ文字が無いかフォーム中のテキストボックス全体をサーチする
                    If clsCommon.ContainsVbTabInTextControl(Me, False) Then Exit Sub
                    ' The panel is searched separately from the form. Either hit leaves through
                    ' Exit Sub before getDispData, so g_dstData is not touched, and the Finally
                    ' still hides the progress display.
                    If clsCommon.ContainsVbTabInTextControl(pnlKanendo, False) Then Exit Sub
                    '画面から入力された値を反映
                    Call getDispData()

                    '画面入力値の登録
                    Dim iResult As Integer = DataInsert(g_iDispMode)
                    ' eCancel shows nothing here, and eNormal has already shown MSG_009 inside
                    ' DataInsert. After eNormal the mode is eDecide, so the following DispParts
                    ' hides the decide button and disables the inputs. After eCsvDataError the
                    ' mode stays eCsvIn, so the decide button stays visible.
                    If iResult = enEndCode.eCsvDataError Then
                        'メッセージ(対象データは更新されました。  更新後のデータを表示します。)
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_016"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ElseIf iResult = enEndCode.eAbnormal Then
                        'メッセージ(登録処理に失敗しました。  システム管理者にご連絡ください。)
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_010"), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If

                    '{ 900131 --start-- }
                    setDispData()
                    '{ 900131 --end-- }
                    Call DispParts(g_iDispMode)
                End If
            End If
        Catch ex As Exception
            clsCommon.subException(Me, ex)

        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：終了")
        End Try
    End Sub
#End Region

#Region "内部処理"

    ''' <summary>
    ''' クラス初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubInit()
        ' Sets up the window once during load. Exceptions are rethrown to the load handler, which
        ' reports them.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]SubInit：開始")
            ' The target year and school name labels are filled from the shared definitions and
            ' are not changed again by this form.
            Me.WindowState = FormWindowState.Maximized

            '処理対象年度等を表示
            Me.lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            Me.lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

            ' The inputs start disabled; only DispParts enables them, for eCsvIn and eDisp.
            txtBunsyoNo.Enabled = False
            dtpNotifyDay.Enabled = False
            dtpNotifyDay.Enabled = False
            pnlKanendo.Enabled = False
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]SubInit：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 表示の状態により、ボタンとコントロールの制御を行う
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DispParts(Optional ByVal iDispMode As Integer = enDispMode.eDefault)
        ' Every mode sets the decide button and the three inputs explicitly, so the result never
        ' depends on the previous mode. The import, display and close buttons are shown in every
        ' mode.
        Try
            '全てのボタンとかを隠して、モードにより表示
            Select Case iDispMode
                ' eDefault: nothing is loaded, so saving and editing are both blocked.
                Case enDispMode.eDefault
                    Me.btnDecide.Hide()

                    '入力不可にする
                    Me.txtBunsyoNo.Enabled = False
                    Me.dtpNotifyDay.Enabled = False
                    Me.pnlKanendo.Enabled = False

                ' eCsvIn: the only mode where a decision can be saved, and the past-year panel is
                ' editable.
                Case enDispMode.eCsvIn
                    Me.btnDecide.Show()

                    '入力可能にする
                    Me.txtBunsyoNo.Enabled = True
                    Me.dtpNotifyDay.Enabled = True
                    Me.pnlKanendo.Enabled = True


                ' eDecide: set after a successful save, and read-only until the next import or
                ' display.
                Case enDispMode.eDecide

                    Me.btnDecide.Hide()


                    '入力不可にする
                    Me.txtBunsyoNo.Enabled = False
                    Me.dtpNotifyDay.Enabled = False
                    Me.pnlKanendo.Enabled = False

                ' eDisp: the document number and date can be edited, but the decide button is
                ' hidden and the past-year panel stays disabled.
                Case enDispMode.eDisp
                    Me.btnDecide.Hide()

                    '入力可能にする
                    Me.txtBunsyoNo.Enabled = True
                    Me.dtpNotifyDay.Enabled = True
                    Me.pnlKanendo.Enabled = False


            End Select

            Me.btnCsvIn.Show()
            Me.btnDisp.Show()
            Me.btnClose.Show()

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' 画面に生徒数・申請金額を反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDispData()
        '変数定義
        Dim lKanendoKingaku As Long = 0
        ' Locals for the two amounts. lKanendoKingaku stays 0 when the past-year row is missing or
        ' unparsable, so the sums below treat it as zero.
        Dim lJissekiKingaku As Long = 0

        ' Displays g_dstData and g_dstDecide. Amounts use the format "\\#,0;\\-#,0", which prints
        ' a literal backslash before the grouped number. For example, 1200000 prints as \1,200,000
        ' and -100000 as \-100,000.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDispData：開始")

            '[実績情報]　生徒数　　　
            If g_dstData.Tables("T_JISSEIKIINFO").Rows.Count > 0 Then
                With g_dstData.Tables("T_JISSEIKIINFO").Rows(0)

                    ' The document number and decision date are loaded from the row only in
                    ' eDecide and eDisp. In eCsvIn they keep what ClearDispData set.
                    If g_iDispMode = enDispMode.eDecide OrElse g_iDispMode = enDispMode.eDisp Then

                        If clsCommon.CheckSetValue(.Item("BUNSYO_NO")) Then
                            Me.txtBunsyoNo.Text = .Item("BUNSYO_NO")
                        Else
                            Me.txtBunsyoNo.Text = String.Empty
                        End If


                        ' The date picker is set only when DECIDE_DAY has a value; otherwise it
                        ' keeps its current date.
                        If clsCommon.CheckSetValue(.Item("DECIDE_DAY").ToString) Then
                            Me.dtpNotifyDay.Value = CDate(.Item("DECIDE_DAY").ToString)
                        End If
                    End If

                    ' The student count is shown with the "人" suffix appended to the raw value.
                    If clsCommon.CheckSetValue(.Item("STUDENT_CNT")) Then
                        Me.txtStudentNum.Text = .Item("STUDENT_CNT") & "人"
                    Else
                        Me.txtStudentNum.Text = String.Empty
                    End If


                    '[実績情報]　実績額
                    If clsCommon.CheckSetValue(.Item("JISSEIKI_AMOUNT")) AndAlso Long.TryParse(.Item("JISSEIKI_AMOUNT").ToString, lJissekiKingaku) Then
                        ' The field is updated only on a successful parse. Otherwise the box shows
                        ' 0 while g_lJissekiAmount keeps its earlier value, which is 0 after
                        ' ClearDispData.
                        g_lJissekiAmount = lJissekiKingaku
                        Me.txtApplyAmount.Text = g_lJissekiAmount.ToString("\\#,0;\\-#,0")
                    Else
                        Me.txtApplyAmount.Text = CInt(0).ToString("\\#,0;\\-#,0")
                    End If
                End With
            End If

            '[過年度支給]　決定額
            If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                    If clsCommon.CheckSetValue(.Item("DECIDE_KINGAKU")) Then

                        ' A past-year amount that fails to parse leaves both the box and the local
                        ' amount unchanged, so the sums treat it as 0.
                        If Long.TryParse(.Item("DECIDE_KINGAKU").ToString, lKanendoKingaku) Then
                            Me.txtKanendoSum.Text = lKanendoKingaku.ToString("\\#,0;\\-#,0")
                        End If

                    End If

                    '[過年度支給]　備考
                    If clsCommon.CheckSetValue(.Item("BIKOU")) Then
                        Me.txtBikou.Text = .Item("BIKOU")
                    End If
                End With
            End If

            ' Applied total equals the performance amount plus the past-year amount. For example,
            ' 1,200,000 plus 300,000 shows \1,500,000.
            Me.txtApplySum.Text = (g_lJissekiAmount + lKanendoKingaku).ToString("\\#,0;\\-#,0")

            Dim lDecideGeneralSum As Long = 0
            Dim lDecideKanendoSum As Long = 0

            'データが存在する場合、交付決定額を取得する
            If g_dstDecide.Tables("T_KOUFUINFO").Rows.Count > 0 AndAlso g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                ' The decided total is taken only when both decided tables have rows. Nulls become
                ' 0 through convNullToZero.
                lDecideGeneralSum = clsCommon.convNullToZero(g_dstDecide.Tables("T_KOUFUINFO").Rows(0).Item("DECIDE_KINGAKU"))
                lDecideKanendoSum = clsCommon.convNullToZero(g_dstDecide.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("DECIDE_KINGAKU"))
                g_lKoufuDecideAmount = lDecideGeneralSum + lDecideKanendoSum

            End If
            ' The last figure is the applied total minus the decided total. For example, with a
            ' general decision of 1,000,000 and a past-year decision of 400,000, the decided total
            ' is 1,400,000, and an applied total of 1,500,000 gives \100,000. A larger decided
            ' total gives a negative value shown as \-….
            Me.txtDecideSum.Text = g_lKoufuDecideAmount.ToString("\\#,0;\\-#,0")

            '不足額/不要額(合計)
            Me.txtShortSum.Text = (g_lJissekiAmount + lKanendoKingaku - g_lKoufuDecideAmount).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDispData：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 画面から受渡データ(g_dstData)に戻す
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDispData()
        ' Copies the document number and notification date from the screen into g_dstData before
        ' DataInsert builds its SQL from those rows.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getDispData：開始")

            ' Precondition: T_JISSEIKIINFO and T_KANENDO_SIKYU_INFO each need at least one row.
            ' The CSV import adds one to each when the database had none.
            Dim dtrJisseiki As DataRow = g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
            Dim dtrKanendo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            With dtrJisseiki
                '文書番号
                .Item("BUNSYO_NO") = Me.txtBunsyoNo.Text


                Dim dr As DataRow = Nothing
                For Each dr In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                    ' Every individual grant row receives the same document number, so the value
                    ' typed on the screen replaces any per-student number from the CSV.
                    dr.Item("DECIDE_BUNSYO_NO") = Me.txtBunsyoNo.Text
                Next

                '決定年月日
                .Item("DECIDE_DAY") = Format(CDate(Me.dtpNotifyDay.Text), "yyyy/MM/dd")

            End With

            'データセット内の申請金額等を更新
            For Each dr As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                '決定年月日
                dr.Item("DECIDE_DAY") = dtrJisseiki.Item("DECIDE_DAY")

                ' Each application row gets the decision date in three places: DECIDE_DAY from the
                ' performance row, SETVALUE9 reformatted as yyyy/MM/dd from the picker text, and
                ' SETVALUE10 as the document number. CreateSQL_InsertShinseiInfo later writes
                ' SETVALUE9 and SETVALUE10.
                dr.Item("SETVALUE9") = Format(CDate(Me.dtpNotifyDay.Text), "yyyy/MM/dd")

                dr.Item("SETVALUE10") = dtrJisseiki.Item("BUNSYO_NO")
            Next

            ' Marking the rows unchanged has no effect on saving, because DataInsert deletes and
            ' reinserts from every row regardless of RowState.
            g_dstData.AcceptChanges()
            '{ 900131 --end-- }
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]getDispData：終了")

        End Try
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="g_dstData">取得データ格納先</param> 
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef g_dstData As System.Data.DataSet, ByVal iDispMode As Integer)
        ' Opens the school database and delegates to the overload that takes an open connection.
        ' The parameter shadows the field of the same name; callers pass the field itself, so the
        ' fills land in g_dstData. The overload writes g_dstDecide directly.
        Try
            Using cl_DB As New clsDBCommon
                Try


                    ' The connection is opened without a transaction here. DataInsert calls the
                    ' other overload inside its own transaction instead.
                    cl_DB.Open(g_strSchoolFile)
                    '外部メソッドコール
                    Call DataSearch(cl_DB, g_dstData, iDispMode)


                Catch exDB As Exception
                    ' On failure the connection is rolled back and the exception is passed up. The
                    ' Finally closes the connection in every case.
                    cl_DB.Rollback()
                    Throw exDB
                Finally
                    cl_DB.Close()
                End Try
            End Using

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="pDbAcr">DBオブジェクト</param>
    ''' <param name="g_dstData">取得データ格納先</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef pDbAcr As clsDBCommon, ByRef g_dstData As System.Data.DataSet, ByVal iDispMode As Integer)

        '最新の学校シリアル格納用

        Dim iSchoolSerialNo As Integer = 0

        Dim dtWork As New DataTable


        ' Load order: first the latest state row, which sets g_iSchoolSerialNo; then the mode
        ' checks that may stop early; then the rows tied to that serial; then the decided data for
        ' the latest confirmed apply count. Fill adds rows to the tables passed in, so callers
        ' clear the DataSets first through ClearDispData.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始")

            '学校最新シリアル数を取得
            Dim dtGetSerialNo As New DataTable
            ' The query returns the T_STATE_MANAGE row holding the highest SYORI_KBN '10' serial.
            ' When there is none, the serial and status fall back to 0 and an empty status.
            pDbAcr.Fill(CreateSQL_SelectStateManage_GetJissekiHoukoku(), dtGetSerialNo)

            Dim strStatus As String
            If dtGetSerialNo.Rows.Count > 0 Then
                g_iSchoolSerialNo = dtGetSerialNo.Rows(0).Item("SERIAL_NUMBER")
                strStatus = dtGetSerialNo.Rows(0).Item("STATUS")
            Else
                g_iSchoolSerialNo = 0
                strStatus = ""
            End If

            ' Keeps the report parameter at index 4 in step with the serial just read.
            g_arReportsParam(4) = g_iSchoolSerialNo

            ' In eCsvIn, status '3' (the value CreateSQL_UpdateStateManage writes) only shows
            ' MSG_015 and the load continues, while serial 0 stops with empty tables. In eDisp and
            ' eDecide, the load stops when the serial is 0 or the status is '1'.
            If iDispMode = enDispMode.eCsvIn Then

                If g_iSchoolSerialNo > 0 AndAlso strStatus = "3" Then
                    Dim strmsg2 As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_015")
                    clsMsgCommon.funcShowMsgInformation(strmsg2, MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                ElseIf g_iSchoolSerialNo = 0 Then
                    '字伸したことがない
                    Exit Sub


                End If

            ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                '新規支給実績報告書/通知書の出力がない場合
                If g_iSchoolSerialNo = 0 OrElse strStatus = "1" Then Exit Sub

            End If

            '交付申請書データ
            pDbAcr.Fill(CreateSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), g_dstData.Tables("T_JKSDAITYO_BASE"))

            ' The related tables are filled only when base rows exist, so an empty base table
            ' leaves every other table empty too. The performance and past-year queries are keyed
            ' by school and year only, not by serial.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                '申請情報データ
                pDbAcr.Fill(CreateSQL_SelectShinseiInfo_BySchoolSerialNo(g_iSchoolSerialNo), g_dstData.Tables("T_SHINSEIINFO"))

                '個人交付金テーブル
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), g_dstData.Tables("T_KOJINKOUFUINFO"))
                '個人交付金計テーブル
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), g_dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                '実績状況テーブルの開始(過年度支給テーブル、過年度支給申請書を除く)
                '実績状況テーブル
                pDbAcr.Fill(CreateSQL_SelectJissekiInfo(), g_dstData.Tables("T_JISSEIKIINFO"))
                '過年度支給テーブル
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo(), g_dstData.Tables("T_KANENDO_SIKYU_INFO"))

                ' The helper query returns exactly one aggregate row, and MAX_APPLY_TIMES falls
                ' back to 1 when no confirmation record matches, so Rows(0) is safe to read. That
                ' apply count selects which decided T_KOUFUINFO set, with STATUS '1', fills the
                ' four tables of g_dstDecide.
                dtWork = New DataTable
                '学校最新シリアル数を取得
                pDbAcr.Fill(CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(iDispMode, g_iSchoolSerialNo), dtWork)

                'どの学校シリアルで悩むのかが入っている
                Dim strKakuteiApplyTimes As Integer = dtWork.Rows(0)("MAX_APPLY_TIMES")


                'クエリに画面で使用している確定されたテーブルをマージする--------------------------------------------
                pDbAcr.Fill(CreateSQL_SelectKoufuInfo_Decide(strKakuteiApplyTimes), g_dstDecide.Tables("T_KOUFUINFO"))
                'T_KOJINKOUFUINFOの修正
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuInfo_Decide(strKakuteiApplyTimes), g_dstDecide.Tables("T_KOJINKOUFUINFO"))
                'T_KOJINKOUFUGOKEIINFOの修正
                pDbAcr.Fill(CreateSQL_SelectKojinKoufuGokeiInfo_Decide(strKakuteiApplyTimes), g_dstDecide.Tables("T_KOJINKOUFUGOKEIINFO"))
                'T_KANENDO_SIKYU_INFOの修正
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo_Decide(strKakuteiApplyTimes), g_dstDecide.Tables("T_KANENDO_SIKYU_INFO"))
            End If


        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：終了")
        End Try

    End Sub

    ''' <summary>
    ''' データテーブル生成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        ' Builds both DataSets from the schemas in the school database file. Every later lookup
        ' such as Tables("T_JISSEIKIINFO") relies on the table names set here.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：開始")

            'データセット用
            g_dstData = New DataSet
            'テーブル定義(空)の取得
            Dim tbl_T_STATE_MANAGE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' Each schema is read from g_strSchoolFile, so the form depends on that file existing
            ' at load time.
            Dim tbl_T_SHINSEIINFO As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")

            ''交付申請書データ
            Dim tbl_T_JKSDAITYO_BASE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' A decimal STATUS column is added to the base table that is not part of the
            ' T_JKSDAITYO_BASE schema.
            tbl_T_JKSDAITYO_BASE.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))


            ''個人交付金テーブル
            Dim tbl_T_KOJINKOUFUINFO As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            ''個人交付金合計テーブル
            Dim tbl_T_KOJINKOUFUGOKEIINFO As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            ''実績状況記録テーブル
            Dim tbl_T_JISSEIKIINFO As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JISSEIKIINFO")
            ''過年度支給テーブル
            Dim tbl_T_KANENDO_SIKYU_INFO As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")

            'データセットテーブルへのテーブル追加
            g_dstData.Tables.Add(tbl_T_STATE_MANAGE)
            ' The order in which tables are added has no effect, because all access is by table
            ' name.
            g_dstData.Tables.Add(tbl_T_SHINSEIINFO)

            ''交付申請書データ
            g_dstData.Tables.Add(tbl_T_JKSDAITYO_BASE)

            ''個人交付金テーブル
            g_dstData.Tables.Add(tbl_T_KOJINKOUFUINFO)
            ''個人交付金合計テーブル
            g_dstData.Tables.Add(tbl_T_KOJINKOUFUGOKEIINFO)
            ''実績状況記録テーブル
            g_dstData.Tables.Add(tbl_T_JISSEIKIINFO)
            ''過年度支給テーブル
            g_dstData.Tables.Add(tbl_T_KANENDO_SIKYU_INFO)


            'データセット用
            g_dstDecide = New DataSet

            ' Separate schema calls give g_dstDecide its own table objects. A DataTable can belong
            ' to only one DataSet, so the tables already added to g_dstData cannot be reused.
            Dim tbl_T_KOUFUINFO_FOR_DECIDE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")
            Dim tbl_T_KOJINKOUFUINFO_FOR_DECIDE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")
            Dim tbl_T_KOJINKOUFUGOKEIINFO_FOR_DECIDE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")
            Dim tbl_T_KANENDO_SIKYU_INFO_FOR_DECIDE As System.Data.DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")

            ' These four tables are filled only by the decided-data queries at the end of
            ' DataSearch.
            g_dstDecide.Tables.Add(tbl_T_KOUFUINFO_FOR_DECIDE)
            g_dstDecide.Tables.Add(tbl_T_KOJINKOUFUINFO_FOR_DECIDE)
            g_dstDecide.Tables.Add(tbl_T_KOJINKOUFUGOKEIINFO_FOR_DECIDE)
            g_dstDecide.Tables.Add(tbl_T_KANENDO_SIKYU_INFO_FOR_DECIDE)

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 表示状態をもとに戻す
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearDispData()
        ' Resets the screen and both DataSets before every reload. This matters because Fill
        ' appends rows and setDispData keeps earlier amounts when data is missing.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]ClearDispData：開始")

            Me.txtBunsyoNo.Text = String.Empty '文書番号
            ' The notification date defaults to today, which is the value an import keeps, since
            ' eCsvIn does not load DECIDE_DAY into the picker.
            Dim dtnow As Date = Date.Today
            Me.dtpNotifyDay.Value = dtnow      '年月日

            ' Clear removes rows but keeps columns, so the tables from InitMakeTable stay usable.
            g_dstData.Clear()
            g_dstDecide.Clear()

            g_dstData.AcceptChanges()

            Me.txtStudentNum.Text = String.Empty
            Me.txtApplyAmount.Text = String.Empty
            Me.txtKanendoSum.Text = String.Empty
            Me.txtApplySum.Text = String.Empty
            Me.txtBikou.Text = String.Empty
            Me.txtDecideSum.Text = String.Empty
            Me.txtShortSum.Text = String.Empty
            ' Resetting the two amounts is required because setDispData keeps them when it finds
            ' no usable value.
            g_lKoufuDecideAmount = 0
            g_lJissekiAmount = 0

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]ClearDispData：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 画面入力値の登録
    ''' </summary>
    ''' <remarks></remarks>
    ''' <returns>終了コード</returns>
    Private Function DataInsert(ByVal iDispMode As Integer) As Integer
        ' Saves the current g_dstData in one transaction. It re-reads the state row, asks before
        ' overwriting a state already at '3', checks the CSV numbers in eCsvIn mode, deletes and
        ' reinserts the affected rows, and reloads the data in eDecide mode. It commits only after
        ' all of that succeeds.
        Dim iReturnCode As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataInsert：開始")

            Using cl_DB As New clsDBCommon
                Try
                    Dim dtWork As New System.Data.DataTable
                    Dim iLatestSerialNo As Integer
                    Dim strLatestStatus As String

                    cl_DB.Open(g_strSchoolFile)
                    ' Every delete, insert, state update and the reload below run inside this
                    ' transaction, so an exception anywhere rolls all of them back.
                    cl_DB.BeginTransaction()
                    '********************************************************
                    'データの有無チェック
                    '********************************************************
                    dtWork.Clear()
                    ' The state row is read again inside the transaction instead of trusting the
                    ' values loaded at import time.
                    cl_DB.Fill(CreateSQL_SelectStateManage_GetJissekiHoukoku(), dtWork)

                    If dtWork.Rows.Count > 0 Then
                        iLatestSerialNo = dtWork.Rows(0)("SERIAL_NUMBER")
                        strLatestStatus = dtWork.Rows(0)("STATUS")
                    Else
                        iLatestSerialNo = 0
                        strLatestStatus = ""
                    End If

                    ' Status '3' is what CreateSQL_UpdateStateManage writes, so an existing '3'
                    ' means this serial was already decided. MSG_011 asks whether to overwrite it.
                    If iLatestSerialNo > 0 AndAlso strLatestStatus = "3" Then
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_011"), _
                                                         MessageBoxIcon.Question, _
                                                         MessageBoxButtons.OKCancel, _
                                                         MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                            ' A cancel rolls back and returns eCancel. The Return still runs the
                            ' Finally blocks, so the connection is closed.
                            cl_DB.Rollback()
                            iReturnCode = enEndCode.eCancel
                            Return iReturnCode
                        End If


                    End If

                    'データの有無チェックのため
                    dtWork = New DataTable

                    cl_DB.Fill(CreateSQL_SelectStateManage_GetMaxModify, dtWork)

                    ' The aggregate query always returns a single row, with 0 when no SYORI_KBN
                    ' '10' rows exist.
                    g_iModifyNo = dtWork.Rows(0).Item("MDFY_MAX")

                    If iDispMode = enDispMode.eCsvIn Then
                        ' For example, a CSV with serial 5 and modify 2 against a database with
                        ' serial 5 and maximum modify 3 returns eCsvDataError without writing
                        ' anything. The check runs only in eCsvIn mode; in other modes the data is
                        ' saved without it.
                        If g_iSchoolSerialNo <> g_iCsvSchoolSerialNo OrElse g_iCsvModifyNo <> g_iModifyNo Then
                            cl_DB.Rollback()
                            iReturnCode = enEndCode.eCsvDataError
                            Return iReturnCode
                        End If

                    End If


                    Dim dtrKoufuGokeiInfo() As DataRow
                    Dim dtrKoufuInfo() As DataRow
                    Dim drRowShinsei As DataRow
                    Dim strCerId As String

                    Dim iSerialNumber As Integer
                    Dim dtWkKakutei As DataTable
                    Dim iSeq As Integer

                    ' The school-and-year performance row and the past-year row with APPLY_TIMES 0
                    ' are removed before the inserts below, so each key set ends up with the
                    ' single row written here. The state row for g_iSchoolSerialNo is then marked
                    ' '3'.
                    cl_DB.Execute(CreateSQL_DeleteJissekiInfo())
                    cl_DB.Execute(CreateSQL_DeleteKanendoSikyuInfo())
                    cl_DB.Execute(CreateSQL_UpdateStateManage())

                    ' Each application row is rebuilt under its own SERIAL_NUMBER. That number is
                    ' also used as APPLY_TIMES for the two grant tables, matching the APPLY_TIMES
                    ' = SERIAL_NUMBER join used when loading them.
                    For Each drRowShinsei In g_dstData.Tables("T_SHINSEIINFO").Rows
                        strCerId = drRowShinsei("CERTIFICATION_ID")
                        iSerialNumber = drRowShinsei("SERIAL_NUMBER")

                        ' Deleting before inserting makes a repeated decision replace the rows
                        ' instead of duplicating them.
                        cl_DB.Execute(CreateSQL_DeleteShinseiInfo(strCerId, iSerialNumber))
                        cl_DB.Execute(CreateSQL_DeleteKojinKoufuInfo(strCerId, iSerialNumber))
                        cl_DB.Execute(CreateSQL_DeleteKojinKoufuGokeiInfo(strCerId, iSerialNumber))

                        ' Confirmation records for this certification and serial are removed
                        ' first, so the new record below is the only one for that pair.
                        cl_DB.Execute(CreateSQL_DeleteKakuteiRecord(strCerId, iSerialNumber))

                        cl_DB.Execute(CreateSQL_InsertShinseiInfo(drRowShinsei, iSerialNumber))

                        ' The first grant row and the first total row with the same
                        ' CERTIFICATION_ID supply the values to insert. Quotes are doubled as in
                        ' the import.
                        dtrKoufuInfo = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" + Replace(strCerId, "'", "''") + "'")
                        cl_DB.Execute(CreateSQL_InsertKojinKoufuInfo(dtrKoufuInfo(0), iSerialNumber))

                        dtrKoufuGokeiInfo = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" + Replace(strCerId, "'", "''") + "'")
                        cl_DB.Execute(CreateSQL_InsertKojinKoufuGokeiInfo(dtrKoufuGokeiInfo(0), iSerialNumber))

                        dtWkKakutei = New DataTable()
                        ' SEQ is the table-wide maximum plus one, read inside the same
                        ' transaction, so consecutive inserts in this loop get consecutive
                        ' numbers. For example, a maximum of 41 gives 42, then 43.
                        cl_DB.Fill(CreateSQL_KakuteiRecord_GetMaxSeq, dtWkKakutei)

                        iSeq = dtWkKakutei.Rows(0)("SEQ_MAX") + 1

                        cl_DB.Execute(CreateSQL_InsertKakuteiRecord(iSeq, strCerId, iSerialNumber))
                    Next

                    ' Both single rows are inserted from Rows(0), the rows that getDispData and
                    ' the import updated.
                    cl_DB.Execute(CreateSQL_InsertJissekiInfo(g_dstData.Tables("T_JISSEIKIINFO").Rows(0)))
                    cl_DB.Execute(CreateSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)))

                    ' MSG_009 is shown before the reload and the commit. An exception after this
                    ' point still rolls back the whole save.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_009"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    '取得モードを支給実績報告書/通知書とする。
                    g_iDispMode = enDispMode.eDecide
                    ' Switching to eDecide before the reload makes DataSearch and the SQL builders
                    ' use the eDecide queries.
                    g_arReportsParam(4) = g_iSchoolSerialNo
                    '{ 900131 --start-- }
                    Call ClearDispData()
                    ' The reload runs on the same connection inside the transaction, so it reads
                    ' the rows just written before they are committed.
                    g_dstData.AcceptChanges()
                    Call DataSearch(cl_DB, g_dstData, g_iDispMode)
                    '{ 900131 --end-- }

                    cl_DB.Commit()
                    ' eNormal is set only after a successful commit. The error path rethrows
                    ' instead of returning a code.
                    iReturnCode = enEndCode.eNormal

                Catch exDB As Exception
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", exDB)
                    cl_DB.Rollback()
                    Throw exDB
                Finally
                    cl_DB.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataInsert：終了")

        End Try

        Return iReturnCode
    End Function

    ''' <summary>
    ''' 画面に入っている値が適切かチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckDispData() As Boolean


        ' Only the document number is required. The date always has a value from the picker.
        Try

            ' An empty or unset document number shows MSG_014, and the save stops before
            ' getDispData changes any data.
            If clsCommon.CheckSetValue(Me.txtBunsyoNo.Text) = False Then
                Dim strmsg2 As String = clsMsgCommon.GetMessage(Me.FRM_ID, "MSG_014")
                clsMsgCommon.funcShowMsgWarning(strmsg2, MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                Return False
            End If

            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 支給申請書データ抽出時のSQL文
    ''' </summary>
    ''' <param name="iDispMode"></param>
    ''' <param name="iSchoolSerialNo"></param> 
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String
        ' Builds the base-table query for the two loading modes. Any other mode returns an empty
        ' string, and DataSearch never passes one.
        Dim string_Result As String
        string_Result = ""
        Try

            Dim stb As New StringBuilder

            ' eCsvIn selects students of this school, course and year whose state record has any
            ' of the twelve JUKYU_STATE_n columns set to '2', '11', '21' or '22'. The school
            ' serial parameter is not used in this branch.
            If iDispMode = enDispMode.eCsvIn Then
                '支給申請書データ抽出時のSQL文
                stb.AppendLine("SELECT ")
                stb.AppendLine("  T_JKSDAITYO_BASE.* ")
                stb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stb.AppendLine("FROM ")
                stb.AppendLine("  ( ")
                stb.AppendLine("    ( ")
                stb.AppendLine("        T_JKSDAITYO_BASE")
                stb.AppendLine("      INNER JOIN ")
                stb.AppendLine("        T_JKSDAITYO_STATE")
                stb.AppendLine("      ON ")
                stb.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                stb.AppendLine("    ) ")
                stb.AppendLine("  ) ")
                stb.AppendLine("WHERE ")
                stb.AppendLine("  ( ")
                stb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                stb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                stb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                stb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")

                ' Each of the twelve groups uses the same four codes, and the final closing
                ' parentheses end the OR chain inside the WHERE clause.
                stb.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                stb.AppendLine("      '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22')) ") '22:対象外
                stb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                stb.AppendLine("       '2' ") '2:実績報告書出力
                stb.AppendLine("      ,'11' ") '11:遅延
                stb.AppendLine("      ,'21' ") '21:免除
                stb.AppendLine("      ,'22'))) ") '22:対象外

                stb.AppendLine("  ) ")
                stb.AppendLine("ORDER BY ")
                stb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '決定通知情報抽出時のSQL文
                stb.AppendLine("SELECT ")
                ' eDecide and eDisp select students through their application rows, grant rows and
                ' state row, so only students saved under the given school serial appear.
                stb.AppendLine("  T_JKSDAITYO_BASE.* ")
                stb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                stb.AppendLine("FROM ")
                stb.AppendLine("  ( ")
                stb.AppendLine("    ( ")

                stb.AppendLine("        ( ")
                stb.AppendLine("          T_JKSDAITYO_BASE")
                stb.AppendLine("            INNER JOIN ")
                stb.AppendLine("              T_SHINSEIINFO")
                stb.AppendLine("            ON ")
                stb.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                stb.AppendLine("        ) ")

                stb.AppendLine("        INNER JOIN ")
                stb.AppendLine("          T_KOJINKOUFUINFO ")
                stb.AppendLine("        ON ")
                stb.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                stb.AppendLine("    ) ")

                stb.AppendLine("    INNER JOIN ")
                stb.AppendLine("        T_STATE_MANAGE")
                stb.AppendLine("      ON ")
                stb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                stb.AppendLine("  ) ")
                stb.AppendLine("WHERE ")
                stb.AppendLine("  ( ")
                stb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                stb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                stb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                stb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                stb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                ' The application SERIAL_NUMBER must equal the grant row's APPLY_TIMES, the same
                ' pairing DataInsert uses when it reinserts both rows.
                stb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")

                stb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '10') ")
                ' APPLY_KUBUN '10' is the value CreateSQL_InsertShinseiInfo writes. The serial is
                ' compared as quoted text.
                stb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
                stb.AppendLine("  ) ")
                stb.AppendLine("ORDER BY ")
                stb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function


    ''' <summary>
    ''' 支給実績報告書/通知書を読込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectStateManage_GetJissekiHoukoku() As String

        ' Returns the T_STATE_MANAGE row whose serial equals the highest SYORI_KBN '10' serial for
        ' this school, course and year. With no such row the subquery yields 0, no row is
        ' returned, and callers fall back to serial 0.
        Dim string_Result As String
        string_Result = ""

        Try

            Dim stb As New StringBuilder


            stb.AppendLine("SELECT ")
            stb.AppendLine("    * ")
            stb.AppendLine("FROM ")
            stb.AppendLine("  T_STATE_MANAGE")
            stb.AppendLine("WHERE  ")
            stb.AppendLine("  SERIAL_NUMBER = ( ")
            stb.AppendLine("  SELECT ")
            ' IFNULL turns an empty MAX into 0, so the subquery always produces a value for the
            ' comparison.
            stb.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            stb.AppendLine("  FROM ")
            stb.AppendLine("    T_STATE_MANAGE")
            stb.AppendLine("  WHERE  ")
            stb.AppendLine("        TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stb.AppendLine("    AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine("    AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine("    AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine("    AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            stb.AppendLine("    AND SYORI_KBN   = '10' ")
            stb.AppendLine(") ")

            string_Result = stb.ToString
        Catch ex As Exception
            Throw ex
        End Try

        '支給実績報告書/通知書を読込
        Return string_Result
    End Function

    ''' <summary>
    ''' 最新の支給決定をかく年度取得を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SearchLatestKoufu_StateSerialAndKakuteiApplyTimes(ByVal iDispMode As Integer, ByVal iSchoolSerialNo As Integer) As String

        ' Finds the apply count of the latest confirmed grant. It takes the newest SYORI_KBN '08'
        ' or '09' state serial, joins that serial's application rows to their confirmation
        ' records, and returns the highest APPLY_TIMES. Without a match the query still returns
        ' one row with MAX_APPLY_TIMES equal to 1.
        Dim string_Result As String
        string_Result = ""

        Try

            Dim stb As New StringBuilder

            ' MAX without GROUP BY makes the query a single-row aggregate, so DataSearch can read
            ' Rows(0) directly.
            stb.AppendLine(" SELECT IFNULL(T_STATE_MANAGE.SERIAL_NUMBER, 0) AS MAX_SERIAL_NUMBER , IFNULL(  MAX( T_KAKUTEIRECORD.APPLY_TIMES ) , 1 ) AS MAX_APPLY_TIMES")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_STATE_MANAGE")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_SHINSEIINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            stb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER = ( ")
            stb.AppendLine("         SELECT ")
            stb.AppendLine("             IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            stb.AppendLine("         FROM ")
            stb.AppendLine("             T_STATE_MANAGE")
            stb.AppendLine("         WHERE  ")
            stb.AppendLine("             TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            stb.AppendLine("         AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine("         AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine("         AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine("         AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' Only states with SYORI_KBN '08' or '09' count here, not the '10' states this screen
            ' writes.
            stb.AppendLine("         AND SYORI_KBN   IN (")
            stb.AppendLine("                               '08', ")
            stb.AppendLine("                               '09' ")
            stb.AppendLine("         )")

            ' In eDisp and eDecide the serial must be lower than the current one. For example,
            ' with a current serial of 7 and earlier '08'/'09' serials 3 and 5, serial 5 is
            ' chosen. In eCsvIn there is no upper bound.
            If iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                stb.AppendLine("     AND SERIAL_NUMBER   <  " & iSchoolSerialNo)

            End If
            stb.AppendLine(" ) ")

            ' Only confirmation records with APPLY_KUBUN '08' or '09' are considered. Records
            ' written by CreateSQL_InsertKakuteiRecord carry '10', so they never affect this
            ' result.
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KAKUTEIRECORD")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_SHINSEIINFO.SERIAL_NUMBER     = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            stb.AppendLine(" AND T_SHINSEIINFO.CERTIFICATION_ID  = T_KAKUTEIRECORD.CERTIFICATION_ID  ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.APPLY_KUBUN   IN (")
            stb.AppendLine("                                         '08', ")
            stb.AppendLine("                                         '09' ")
            stb.AppendLine(" )")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 支給実績報告書/通知書作成中の処理回数最大値を読込
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectStateManage_GetMaxModify() As String

        ' Returns the highest MODIFY_TIMES among this school's SYORI_KBN '10' states, or 0.
        ' DataInsert compares it with the CSV modify number.
        Dim string_Result As String
        string_Result = ""

        Try

            Dim stb As New StringBuilder

            ' IFNULL ensures exactly one row with a number, even when no state exists.
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_STATE_MANAGE")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     TDFK_ID     = '" & clsDBCommon.RpKg((clsDefine._strTDFKCode)) & "' ")
            stb.AppendLine(" AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine(" AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            stb.AppendLine(" AND SYORI_KBN   = '10' ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 状態記録テーブルの更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateStateManage() As String

        ' Marks the state row being decided: STATUS '3', the imported CSV file name, and the
        ' update time and user. DataInsert checks for that same '3' on the next decision.
        Dim string_Result As String
        string_Result = ""

        Try

            Dim stb As New StringBuilder

            ' UPDATE_DATE uses datetime('now','localtime'), so the timestamp comes from the
            ' database clock in local time.
            stb.AppendLine(" UPDATE T_STATE_MANAGE ")
            stb.AppendLine(" SET ")
            stb.AppendLine("     STATUS                  = '3'")
            stb.AppendLine("   , SHINSA_CSV_FILE_NAME    = '" & clsDBCommon.RpKg(g_strInCsvFileName) & "'")
            stb.AppendLine("   , UPDATE_DATE             =   datetime('now' , 'localtime') ")
            stb.AppendLine("   , UPDATE_USER_ID          = '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     TDFK_ID         = '" & clsDBCommon.RpKg((clsDefine._strTDFKCode)) & "' ")
            stb.AppendLine(" AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            stb.AppendLine(" AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' The row is chosen by g_iSchoolSerialNo, the serial read when the data was loaded.
            stb.AppendLine(" AND SERIAL_NUMBER   = " & g_iSchoolSerialNo.ToString)

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 申請情報抽出時のSQL文
    ''' </summary>
    ''' <param name="iSchoolSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_BySchoolSerialNo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects the non-deleted application rows with APPLY_KUBUN '10' for one school serial,
        ' ordered by certification ID. These rows drive the per-student loop in DataInsert.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '決定通知情報抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_SHINSEIINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_SHINSEIINFO AS T_SHINSEIINFO ")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER  = '" & iSchoolSerialNo.ToString & "'")
            stb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN           = '10'")
            ' DELETE_FLG 0 excludes rows flagged as deleted; the rows DataInsert reinserts always
            ' carry 0.
            stb.AppendLine(" AND T_SHINSEIINFO.DELETE_FLG            = 0")
            stb.AppendLine(" ORDER BY ")
            stb.AppendLine("     T_SHINSEIINFO.CERTIFICATION_ID ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        '申請情報抽出時のSQL文
        Return string_Result
    End Function

    ''' <summary>
    ''' 申請情報INSERTのSQL文作成
    ''' </summary>
    ''' <param name="drRow"></param>
    ''' <param name="iSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertShinseiInfo(ByVal drRow As DataRow, ByVal iSerialNo As Integer) As String
        ' Builds the reinsert of one application row. Fixed values replace several columns:
        ' creation and update time become now, DELETE_FLG 0, APPLY_KUBUN '10', STATUS '3', and
        ' SCHOOL_SERIAL_NUMBER comes from g_iSchoolSerialNo rather than from the row.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder
            '申請情報へのINSERT ▼▼▼▼▼▼▼▼▼▼▼

            stb.AppendLine(" INSERT INTO T_SHINSEIINFO")
            stb.AppendLine("(")
            stb.AppendLine("   CERTIFICATION_ID ")
            stb.AppendLine(" , SERIAL_NUMBER ")
            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            stb.AppendLine(" , APPLY_DAY ")
            stb.AppendLine(" , APPLY_KUBUN ")
            stb.AppendLine(" , START_YM ")
            stb.AppendLine(" , SETVALUE9 ")
            stb.AppendLine(" , SETVALUE10 ")
            stb.AppendLine(" , STATUS ")
            stb.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            stb.AppendLine(" , BIKOU ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            ' The certification ID is passed through RpKg before quoting, unlike the delete
            ' builders, which double quotes with Replace.
            stb.AppendLine("  '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ") ' CERTIFICATION_ID
            stb.AppendLine(" , " & iSerialNo) ' SERIAL_NUMBER
            stb.AppendLine(" ,  datetime('now' , 'localtime') ") ' CREATE_DATE
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ") ' CREATE_USER_ID
            stb.AppendLine(" ,  datetime('now' , 'localtime') ") ' UPDATE_DATE
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ") ' UPDATE_USER_ID
            stb.AppendLine(" ,0 ") ' DELETE_FLG
            ' APPLY_DAY is converted from the row's text by funcCnvDateToDBDate, which supplies
            ' its own quoting or NULL, so no quotes are added here.
            stb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(drRow("APPLY_DAY").ToString)) ' APPLY_DAY
            stb.AppendLine(" , '10' ") ' APPLY_KUBUN
            ' START_YM is rebuilt from funcStartDay for the processing year, formatted as yyyy/MM,
            ' instead of being copied from the row.
            stb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM"))) ' START_YM
            stb.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE9").ToString) & "' ") ' SETVALUE9
            stb.AppendLine(" , '" & clsDBCommon.RpKg(drRow("SETVALUE10").ToString) & "' ") ' SETVALUE10
            stb.AppendLine(" , '3' ") 'STATUS
            ' Because SCHOOL_SERIAL_NUMBER is set from the current serial, every reinserted row
            ' matches the serial filter used on the next load.
            stb.AppendLine(" ,  " & g_iSchoolSerialNo.ToString) ' SCHOOL_SERIAL_NUMBER
            stb.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString) & "' ") 'BIKOU
            stb.AppendLine(" ) ")
            '申請情報へのINSERT ▲▲▲▲▲▲▲▲▲▲▲

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function
    ''' <summary>
    ''' 申請情報DELETEのSQL文作成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteShinseiInfo(ByVal strCerId As String, ByVal iSerialNo As Integer) As String
        ' Deletes one application row by certification ID and serial number; DataInsert runs it
        ' before the matching insert.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("     T_SHINSEIINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     CERTIFICATION_ID    = '" & Replace(strCerId, "'", "''") & "'")
            stb.AppendLine(" AND SERIAL_NUMBER       = " & iSerialNo)

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function
    ''' <summary>
    ''' 個人交付金情報抽出時のSQL文
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects grant rows that belong to application rows of the given school serial, joined on
        ' APPLY_TIMES = SERIAL_NUMBER. They are filtered by year, school, course and DELETE_FLG 0
        ' and ordered by certification ID.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '個人交付金情報抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KOJINKOUFUINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_SHINSEIINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID")
            ' This join defines the pairing that DataInsert keeps when it passes the application
            ' SERIAL_NUMBER as APPLY_TIMES.
            stb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.DELETE_FLG        = 0")

            stb.AppendLine(" AND T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "'")

            stb.AppendLine(" ORDER BY ")
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        '個人交付金情報抽出時のSQL文
        Return string_Result
    End Function
    ''' <summary>
    ''' 個人交付金情報抽出時のSQL文(確定用)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        ' Selects the decided grant rows. Each row is linked to a confirmation record by
        ' certification ID, year and serial, and that record is linked to a T_KOUFUINFO row with
        ' STATUS '1' and the given apply count.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '個人交付金情報抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KOJINKOUFUINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KAKUTEIRECORD")
            stb.AppendLine(" ON ")
            ' T_KAKUTEIRECORD.SERIAL_NUMBER is matched against the grant row's APPLY_TIMES, the
            ' same pairing the confirmation insert uses.
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            stb.AppendLine(" ")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KOUFUINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")
            stb.AppendLine(" ")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            stb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)


            stb.AppendLine(" ORDER BY ")
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        '個人交付金情報抽出時のSQL文
        Return string_Result
    End Function


    ''' <summary>
    ''' 個人交付金情報INSERTのSQL文作成
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKojinKoufuInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        ' Builds the reinsert of one grant row. Only the apply count comes from the caller; the
        ' other values are copied from the row, with fixed timestamps, user and DELETE_FLG.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder
            Dim i As Integer

            ''個人交付金情報へのINSERT ▼▼▼▼▼▼▼▼▼▼▼
            ' INSERT T_KOJINKOUFUINFO
            stb.AppendLine(" INSERT INTO ")
            stb.AppendLine("     T_KOJINKOUFUINFO")
            stb.AppendLine("(")
            stb.AppendLine("   CERTIFICATION_ID ")
            stb.AppendLine(" , TARGET_YEAR ")
            stb.AppendLine(" , APPLY_TIMES ")
            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            stb.AppendLine(" , SCHOOL_SYU ")
            stb.AppendLine(" , SCHOOL_ID ")
            stb.AppendLine(" , COURSE ")
            stb.AppendLine(" , APPLY_BUNSYO_NO ")
            stb.AppendLine(" , DECIDE_BUNSYO_NO ")
            stb.AppendLine(" , APPLY_KINGAKU ")
            ' The column loop emits BASE_1, ADDA_1, ADDB_1, ADDC_1, BASE_2 and so on up to
            ' ADDC_12, which is 48 columns. The value loop below uses the same order, so columns
            ' and values stay aligned.
            For i = 1 To 12
                stb.AppendLine(" , BASE_" & i.ToString)
                stb.AppendLine(" , ADDA_" & i.ToString)
                stb.AppendLine(" , ADDB_" & i.ToString)
                stb.AppendLine(" , ADDC_" & i.ToString)

            Next
            stb.AppendLine(" , DECIDE_BASE_SUM ")
            stb.AppendLine(" , DECIDE_ADDA_SUM ")
            stb.AppendLine(" , DECIDE_ADDB_SUM ")
            stb.AppendLine(" , DECIDE_ADDC_SUM ")
            stb.AppendLine(" , DECIDE_SUM ")
            stb.AppendLine(" , BIKOU ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            ' These identity and amount fields are quoted as copied, without RpKg; only the two
            ' document numbers and BIKOU go through RpKg.
            stb.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString & "' ")
            stb.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString & "' ")
            stb.AppendLine(" , " & iApplyTimes)
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" , '0' ")
            stb.AppendLine(" , '" & dtRow("SCHOOL_SYU").ToString & "' ")
            stb.AppendLine(" , '" & dtRow("SCHOOL_ID").ToString & "' ")
            stb.AppendLine(" , '" & dtRow("COURSE").ToString & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("DECIDE_BUNSYO_NO").ToString) & "' ")
            stb.AppendLine(" , '" & dtRow("APPLY_KINGAKU").ToString & "' ")
            ' funcCnvToDBData renders each monthly value as SQL text, so no quotes are added
            ' around it.
            For i = 1 To 12
                stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & i.ToString)))
                stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & i.ToString)))
                stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & i.ToString)))
                stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & i.ToString)))
            Next

            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            stb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")
            stb.AppendLine(" ) ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 個人交付金情報DELETEのSQL文作成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKojinKoufuInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        ' Deletes one grant row by certification ID, processing year and apply count, matching the
        ' key of the insert that follows it in DataInsert.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("     T_KOJINKOUFUINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     CERTIFICATION_ID    = '" & Replace(strCerId, "'", "''") & "'")
            stb.AppendLine(" AND TARGET_YEAR         = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND APPLY_TIMES         =  " & iApplyTimes)

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function
    ''' <summary>
    ''' 個人交付金計情報抽出時のSQL文
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuGokeiInfo(ByVal iSchoolSerialNo As Integer) As String
        ' Selects the total rows for the application rows of one school serial. There is no school
        ' filter on the totals table itself; the school scope comes through the application rows'
        ' school serial.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '個人交付金計情報抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_SHINSEIINFO")
            stb.AppendLine(" ON ")
            ' Joined on APPLY_TIMES = SERIAL_NUMBER, the same pairing as the grant query.
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID  = T_SHINSEIINFO.CERTIFICATION_ID")
            stb.AppendLine(" AND T_KOJINKOUFUGOKEIINFO.APPLY_TIMES       = T_SHINSEIINFO.SERIAL_NUMBER")

            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND T_KOJINKOUFUGOKEIINFO.DELETE_FLG        = 0")
            stb.AppendLine(" AND T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER      = '" & iSchoolSerialNo.ToString & "'")

            stb.AppendLine("ORDER BY ")
            stb.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        '個人交付金計情報抽出時のSQL文
        Return string_Result
    End Function

    ''' <summary>
    ''' 個人交付金計情報抽出時のSQL文(確定用)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKojinKoufuGokeiInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        ' Selects the decided total rows through the same grant, confirmation and T_KOUFUINFO
        ' chain as the decided grant query, returning only the total table's columns.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '個人交付金計情報抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KAKUTEIRECORD")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR      = T_KAKUTEIRECORD.TARGET_YEAR ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES      = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            stb.AppendLine(" ")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KOUFUINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KAKUTEIRECORD.SCHOOL_SYU      = T_KOUFUINFO.SCHOOL_SYU ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.SCHOOL_ID       = T_KOUFUINFO.SCHOOL_ID ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.COURSE          = T_KOUFUINFO.COURSE ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.TARGET_YEAR     = T_KOUFUINFO.TARGET_YEAR ")
            stb.AppendLine(" AND T_KAKUTEIRECORD.APPLY_TIMES     = T_KOUFUINFO.APPLY_TIMES ")
            stb.AppendLine(" ")
            ' The total row must match the grant row on certification ID, year and apply count.
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KOJINKOUFUINFO.CERTIFICATION_ID   = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.TARGET_YEAR        = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR ")
            stb.AppendLine(" AND T_KOJINKOUFUINFO.APPLY_TIMES        = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES ")
            stb.AppendLine(" ")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            stb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)

            stb.AppendLine(" ORDER BY ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        '個人交付金計情報抽出時のSQL文
        Return string_Result
    End Function

    ''' <summary>
    ''' 個人交付金合計情報INSERTのSQL文作成
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKojinKoufuGokeiInfo(ByVal dtRow As DataRow, ByVal iApplyTimes As Integer) As String
        ' Builds the reinsert of one total row, copying SUM_1 to SUM_12 and DECIDE_SUM from the
        ' row and using the caller's apply count.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine("INSERT INTO ")
            stb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            stb.AppendLine("(")
            stb.AppendLine("   CERTIFICATION_ID ")
            stb.AppendLine(" , TARGET_YEAR ")
            stb.AppendLine(" , APPLY_TIMES ")
            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            ' The column loop and the value loop both run 1 to 12 in the same order, so SUM_n
            ' lines up with its value.
            For Index = 1 To 12
                stb.AppendLine(" , SUM_" & Index & " ")
            Next
            stb.AppendLine(" , DECIDE_SUM ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & dtRow("CERTIFICATION_ID").ToString & "' ")
            stb.AppendLine(" , '" & dtRow("TARGET_YEAR").ToString & "' ")
            stb.AppendLine(" , " & iApplyTimes)
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,  datetime('now' , 'localtime') ")
            stb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" , '0' ")
            For Index = 1 To 12
                stb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_" & Index)))
            Next
            stb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            stb.AppendLine(" ) ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 個人交付金合計情報DELETEのSQL文作成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKojinKoufuGokeiInfo(ByVal strCerId As String, ByVal iApplyTimes As Integer) As String
        ' Deletes one total row by certification ID, processing year and apply count before it is
        ' reinserted.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("     T_KOJINKOUFUGOKEIINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     CERTIFICATION_ID    = '" & Replace(strCerId, "'", "''") & "'")
            stb.AppendLine(" AND TARGET_YEAR         = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND APPLY_TIMES         =  " & iApplyTimes)

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 交付決定額記録最大シーケンス数取得のSQL文作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_KakuteiRecord_GetMaxSeq() As String
        ' Reads the highest SEQ across the whole confirmation table, with no school filter. An
        ' empty table gives 0, so the first record gets SEQ 1.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine(" SELECT ")
            stb.AppendLine("     IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KAKUTEIRECORD")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function
    ''' <summary>
    ''' 交付決定額記録INSERTのSQL文作成
    ''' </summary>
    ''' <param name="iSeq"></param>
    ''' <param name="strCerId"></param>
    ''' <param name="iSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKakuteiRecord(ByVal iSeq As Integer, ByVal strCerId As String, ByVal iSerialNo As Integer) As String
        ' Builds the confirmation record for one student of the current school, course and year.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine("INSERT INTO ")
            stb.AppendLine("  T_KAKUTEIRECORD")
            stb.AppendLine("(")
            stb.AppendLine("   SEQ ")
            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            stb.AppendLine(" , DECIDE_KUBUN ")
            stb.AppendLine(" , SCHOOL_SYU ")
            stb.AppendLine(" , SCHOOL_ID ")
            stb.AppendLine(" , COURSE ")
            stb.AppendLine(" , CERTIFICATION_ID ")
            stb.AppendLine(" , SERIAL_NUMBER ")
            stb.AppendLine(" , APPLY_KUBUN ")
            stb.AppendLine(" , TARGET_YEAR ")
            stb.AppendLine(" , APPLY_TIMES ")
            stb.AppendLine(" , DECIDE_FLAG ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            ' SEQ is passed in already incremented by DataInsert.
            stb.AppendLine("    " & iSeq)
            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" , 0 ")
            ' DECIDE_KUBUN and APPLY_KUBUN are both '10', APPLY_TIMES 0 and DECIDE_FLAG '1'.
            ' Because APPLY_KUBUN is '10', the latest-apply-count query, which reads only '08' and
            ' '09', ignores these records.
            stb.AppendLine(" , '10' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" , '" & Replace(strCerId, "'", "''") & "' ")
            stb.AppendLine(" ,  " & iSerialNo)
            stb.AppendLine(" , '10' ")
            stb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            stb.AppendLine(" , 0 ")
            stb.AppendLine(" , '1' ")
            stb.AppendLine(" ) ")

            string_Result = stb.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 交付決定額記録DELETEのSQL文作成
    ''' </summary>
    ''' <param name="strCerId"></param>
    ''' <param name="iSerial"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKakuteiRecord(ByVal strCerId As String, ByVal iSerial As Integer) As String

        ' Deletes the confirmation records for one certification and serial within this school,
        ' course and year, so the new record written afterwards is the only one for that pair.
        Dim string_Result As String
        string_Result = ""

        Try

            Dim stb As New StringBuilder

            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("  T_KAKUTEIRECORD")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     CERTIFICATION_ID    = '" & Replace(strCerId, "'", "''") & "'")
            stb.AppendLine(" AND SERIAL_NUMBER       = " & iSerial)
            stb.AppendLine(" AND SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND SCHOOL_ID           = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND COURSE              = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND TARGET_YEAR         = '" & clsDefine._intShoriNendo.ToString & "'")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        '交付決定額記録DELETEのSQL文作成
        Return string_Result
    End Function

    ''' <summary>
    ''' 交付決定データ(確定用)抽出時のSQL文
    ''' </summary>
    ''' <param name="p_intApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKoufuInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        ' Selects the decided T_KOUFUINFO rows (STATUS '1') for this school and year at the given
        ' apply count. setDispData reads DECIDE_KINGAKU from the first of them.
        Dim string_Result As String

        string_Result = ""

        Try
            Dim stb As New StringBuilder

            '交付決定データ抽出時のSQL文
            stb.AppendLine(" SELECT * ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("  T_KOUFUINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            ' Both STATUS '1' and the apply count must match, the same filter the other
            ' decided-data queries apply to T_KOUFUINFO.
            stb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            stb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)


            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 実績状況抽出時のSQL文
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJissekiInfo() As String

        ' Selects the performance rows for this school, course and year with no serial filter.
        ' DataInsert deletes and inserts by the same key, so after a decision the set holds the
        ' one row it wrote.
        Dim string_Result As String

        string_Result = ""


        Try
            Dim stb As New StringBuilder

            '実績状況データの抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_JISSEIKIINFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine(" T_JISSEIKIINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_JISSEIKIINFO.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_JISSEIKIINFO.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_JISSEIKIINFO.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_JISSEIKIINFO.COURSE       = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_JISSEIKIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "'")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        Return string_Result
    End Function

    ''' <summary>
    ''' 実績状況INSERTのSQL文作成
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJissekiInfo(ByVal drData As DataRow) As String
        ' Builds the performance row insert. The document number, student count and amount come
        ' from the row, and STATUS is fixed at '1'.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine("INSERT INTO ")
            stb.AppendLine("  T_JISSEIKIINFO")
            stb.AppendLine("(")
            stb.AppendLine("   TDFK_ID ")
            stb.AppendLine(" , SCHOOL_SYU ")
            stb.AppendLine(" , SCHOOL_ID ")
            stb.AppendLine(" , COURSE ")
            stb.AppendLine(" , TARGET_YEAR ")

            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            stb.AppendLine(" , BUNSYO_NO ")
            stb.AppendLine(" , DECIDE_DAY ")
            stb.AppendLine(" , STATUS ")
            stb.AppendLine(" , STUDENT_CNT ")
            stb.AppendLine(" , JISSEIKI_AMOUNT ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" , 0 ")
            stb.AppendLine(" , '" & clsDBCommon.RpKg(drData("BUNSYO_NO").ToString) & "' ")
            ' DECIDE_DAY is taken directly from the date picker's value rather than from the row,
            ' so it always matches the date shown on screen.
            stb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(Me.dtpNotifyDay.Value, "yyyy/MM/dd")))
            stb.AppendLine(" , '1' ")
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("STUDENT_CNT")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("JISSEIKI_AMOUNT")))
            stb.AppendLine(" ) ")
            string_Result = stb.ToString
        Catch ex As Exception
            Throw ex
        End Try
        Return string_Result
    End Function

    ''' <summary>
    ''' 実績状況DELETEのSQL文作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteJissekiInfo() As String
        ' Deletes every performance row for this school, course and year, the same key the select
        ' uses.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("     T_JISSEIKIINFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     TDFK_ID     = '" & clsDefine._strTDFKCode & "' ")
            stb.AppendLine(" AND SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "' ")
            stb.AppendLine(" AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function


    ''' <summary>
    ''' 過年度支給情報抽出時のSQL文
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKanendoSikyuInfo() As String
        ' Selects the working past-year row, the one with APPLY_TIMES 0. The insert and delete
        ' below use the same key.
        Dim string_Result As String
        string_Result = ""
        Try

            Dim stb As New StringBuilder

            '過年度支給データの抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO")
            stb.AppendLine("WHERE ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID        = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU     = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID      = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE         = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR    = '" & clsDefine._intShoriNendo & "'")
            ' APPLY_TIMES 0 keeps this row apart from decided past-year rows, which carry a
            ' T_KOUFUINFO apply count.
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES    = 0")
            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try
        Return string_Result
    End Function

    ''' <summary>
    ''' 過年度支給抽出時のSQL文(確定用)
    ''' </summary>
    ''' <param name="p_intApplyTimes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectKanendoSikyuInfo_Decide(ByVal p_intApplyTimes As Integer) As String
        ' Selects the decided past-year rows whose key matches a T_KOUFUINFO row with STATUS '1'
        ' at the given apply count.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '過年度支給データの抽出時のSQL文
            stb.AppendLine(" SELECT ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO.* ")
            stb.AppendLine(" FROM ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO")
            stb.AppendLine(" INNER JOIN ")
            stb.AppendLine("     T_KOUFUINFO")
            stb.AppendLine(" ON ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO.TDFK_ID        = T_KOUFUINFO.TDFK_ID ")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_SYU     = T_KOUFUINFO.SCHOOL_SYU ")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.SCHOOL_ID      = T_KOUFUINFO.SCHOOL_ID ")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.COURSE         = T_KOUFUINFO.COURSE ")
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.TARGET_YEAR    = T_KOUFUINFO.TARGET_YEAR ")
            ' The apply count is part of the join, so only past-year rows saved under the decided
            ' apply count are returned.
            stb.AppendLine(" AND T_KANENDO_SIKYU_INFO.APPLY_TIMES    = T_KOUFUINFO.APPLY_TIMES ")
            stb.AppendLine(" ")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     T_KOUFUINFO.TDFK_ID     = '" & clsDefine._strTDFKCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "'")
            stb.AppendLine(" AND T_KOUFUINFO.SCHOOL_ID   = '" & clsDefine._strSchoolCode & "'")
            stb.AppendLine(" AND T_KOUFUINFO.COURSE      = '" & clsDefine._strSchoolCource & "'")
            stb.AppendLine(" AND T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "'")
            stb.AppendLine(" AND T_KOUFUINFO.STATUS      = '1'")
            stb.AppendLine(" AND T_KOUFUINFO.APPLY_TIMES =  " & p_intApplyTimes)

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 過年度支給INSERTのSQL文作成
    ''' </summary>
    ''' <param name="drData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertKanendoSikyuInfo(ByVal drData As DataRow) As String
        ' Builds the past-year row insert from the row's applied and decided amounts and BIKOU,
        ' under the fixed apply count 0.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            stb.AppendLine("INSERT INTO ")
            stb.AppendLine("  T_KANENDO_SIKYU_INFO")
            stb.AppendLine("(")
            stb.AppendLine("   TDFK_ID ")
            stb.AppendLine(" , SCHOOL_SYU ")
            stb.AppendLine(" , SCHOOL_ID ")
            stb.AppendLine(" , COURSE ")
            stb.AppendLine(" , TARGET_YEAR ")
            stb.AppendLine(" , APPLY_TIMES ")

            stb.AppendLine(" , CREATE_DATE ")
            stb.AppendLine(" , CREATE_USER_ID ")
            stb.AppendLine(" , UPDATE_DATE ")
            stb.AppendLine(" , UPDATE_USER_ID ")
            stb.AppendLine(" , DELETE_FLG ")
            stb.AppendLine(" , APPLY_KINGAKU ")
            stb.AppendLine(" , DECIDE_KINGAKU ")
            stb.AppendLine(" , BIKOU ")
            stb.AppendLine(" ) ")
            stb.AppendLine("VALUES ")
            stb.AppendLine(" ( ")
            stb.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            ' Apply count 0 matches the key of the select and delete builders, so a reload after
            ' saving finds this row.
            stb.AppendLine(" , 0 ")

            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" ,      datetime('now' , 'localtime') ")
            stb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            stb.AppendLine(" , 0 ")
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            stb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            stb.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")
            stb.AppendLine(" ) ")

            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

    ''' <summary>
    ''' 過年度支給DELETEのSQL文作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_DeleteKanendoSikyuInfo() As String
        ' Deletes the working past-year row with APPLY_TIMES 0 for this school, course and year;
        ' decided rows with other apply counts are left in place.
        Dim string_Result As String
        string_Result = ""
        Try
            Dim stb As New StringBuilder

            '過年度支給データのDELETE時のSQL文
            stb.AppendLine(" DELETE FROM ")
            stb.AppendLine("     T_KANENDO_SIKYU_INFO")
            stb.AppendLine(" WHERE ")
            stb.AppendLine("     TDFK_ID     = '" & clsDefine._strTDFKCode & "' ")
            stb.AppendLine(" AND SCHOOL_SYU  = '" & clsDefine._strSchoolShu & "' ")
            stb.AppendLine(" AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            stb.AppendLine(" AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            stb.AppendLine(" AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            stb.AppendLine(" AND APPLY_TIMES = 0")
            string_Result = stb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return string_Result
    End Function

#End Region

End Class
