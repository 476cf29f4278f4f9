' Imports a change-grant decision CSV for the school set in clsDefine, shows its totals, and
' writes it into the school database when the user confirms. Load builds an empty DataSet from the
' database table schemas. The import and display buttons clear that DataSet, refill it through
' dataSearch and render it with setDispData, while dispParts shows the confirm button only after
' an import. dataSearch stores the latest state-manage serial in a form field, so a search must
' run before dataInsert. dataInsert checks that serial and the modify count against the CSV
' values, then deletes and re-inserts the affected rows in one transaction, using the SQL text
' builders further down.
Option Explicit On

Imports System.Text
''' <summary>
''' 変更交付決定通知確認
''' </summary>
Public Class frmSCGD040001

    'フォームID
    Private Const FRM_ID As String = "frmSCGD040001"

    'フォーム名
    Private Const FRM_NAME As String = "変更交付決定通知確認 "

    '取得したデータ
    Private g_dstData As DataSet
    '表示モード(enDispMode)
    Private g_iDispMode As Integer = enDispMode.eDefault
    '学校DB
    Private g_strSchoolFile As String = System.IO.Path.Combine(clsDefine._strConfDbFolder, _
       String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    'CSVファイル名
    Private g_strCsvFileName As String = Nothing
    'DBを参照したシリアル番号
    Private g_iSchoolSerialNo As Integer = 0
    'CSVファイルのシリアル番号
    Private g_iCsvSchoolSerialNo As Integer = 0
    '取得した修正回数
    Private g_iModifyNo As Integer = 0
    'CSVファイルの修正回数
    Private g_iCsvModifyNo As Integer = 0

#Region " フォームイベント "

    ''' <summary>
    ''' 画面の初期表示時処理
    ''' </summary>
    Private Sub frmSCGD040001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order of these steps matters. subInit sets the window and labels, and
        ' clsCommon.sysInitialize applies the shared form setup. initMakeTable then creates
        ' g_dstData, which every button handler clears and refills, and dispParts hides the
        ' confirm button for the default mode. Any exception from these steps goes to
        ' clsCommon.subException instead of escaping the Load event, and the trace line in Finally
        ' is written either way.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]frmSCGD040001_Load：開始")

            '初期処理
            Call subInit()

            '初期表示モード(0:初期状態)
            g_iDispMode = enDispMode.eDefault

            'フォーム共通処理
            Call clsCommon.sysInitialize(Me)

            'テーブルの初期化
            Call initMakeTable()
            'パーツの表示
            Call dispParts(g_iDispMode)

        Catch ex As Exception
            '例外処理
            Call clsCommon.subException(Me, ex)
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]frmSCGD040001_Load：終了")
        End Try
    End Sub

#End Region

#Region " コントロールイベント "

    ''' <summary>
    ''' 閉じるボタンイベント
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        'Log
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnClose_Click：開始")


        ' The dialog's default is its second button, Cancel, so pressing Enter keeps the form open
        ' and only an explicit OK closes it. Nothing is saved or discarded here, so imported rows
        ' that were never confirmed go away with the form.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If


        'Log
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnClose_Click：終了")

    End Sub

    ''' <summary>
    ''' 変更交付決定通知取込ボタンイベント
    ''' </summary>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click
        ' Import flow: confirm, clear the screen, check the input folders and find a matching CSV.
        ' The database is then searched for this school, the CSV is read, and its serial and
        ' modify count are checked. Its values are copied into the DataSet, shown, and the file is
        ' moved aside. Every Exit Sub below still runs the Finally block, so the progress bar is
        ' hidden on each early return as well.
        Dim strCsvFile As String = String.Empty
        Dim iErrNo As Integer = 0
        Dim strErrInfo As String = String.Empty
        ' One Long is reused for several TryParse calls, so each field is read from it right after
        ' its own TryParse succeeds and before the next call overwrites it.
        Dim lngDummy As Long = 0
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnCsvIn_Click：開始")

            'プログレス開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The progress bar is shown before this question, so it stays visible while the dialog
            ' waits. Choosing Cancel skips the whole import and falls through to Finally, which
            ' hides the bar again.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'これまで表示したデータを削除
                Call clearDispData()

                Dim blnRet As Boolean = False

                ' Both this folder and its 99_取込済みCSV subfolder must pass
                ' clsCommon.funcCheckFolder. A failure on either one resets the mode to eDefault
                ' and returns, and this method itself shows no message for it.
                Dim strCsvFld As String = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "15_変更交付決定_県_学校")
                'フォルダチェック
                If clsCommon.funcCheckFolder(strCsvFld) = False Then
                    g_iDispMode = enDispMode.eDefault
                    Call dispParts(g_iDispMode)
                    Exit Sub
                End If
                If clsCommon.funcCheckFolder(System.IO.Path.Combine(strCsvFld, "99_取込済みCSV")) = False Then
                    g_iDispMode = enDispMode.eDefault
                    Call dispParts(g_iDispMode)
                    Exit Sub
                End If

                'CSVファイル名の組み立て
                Call clsCsvCommon.funcMakeCSVFileName(strCsvFile)

                ' Only the first 15 characters of the name built by funcMakeCSVFileName are kept,
                ' followed by a wildcard and a fixed suffix, so the result is a search pattern,
                ' not one file name. For a 40-character built name, characters 16 to 40 are
                ' replaced by "*_B-20.csv". A built name shorter than 15 characters makes
                ' Substring throw, and the Catch below reports it.
                strCsvFile = strCsvFile.Substring(0, 15) & "*_B-20.csv"

                '存在するCSVファイルを返す
                strCsvFile = clsCommon.getLatestFilePath(strCsvFld, strCsvFile)

                ' The path returned by getLatestFilePath is checked on disk. Any result that does
                ' not name an existing file ends here with warning MSG_003 and the default mode.
                If Not System.IO.File.Exists(strCsvFile) Then
                    'メッセージ表示 CSVファイル取込対象がない場合
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                    Call dispParts(g_iDispMode)
                    Exit Sub
                End If

                ' The search runs before the file is read, so a school
                ' with no matching students stops at MSG_012 and the file is neither opened nor
                ' set aside.
                Call dataSearch(g_dstData, enDispMode.eCsvIn)

                'データ対象なしの場合
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' Zero base rows covers two cases. In one, the school has no state-manage
                    ' serial, so dataSearch returns before querying and the tables stay as
                    ' clearDispData left them. In the other, the student query simply finds
                    ' nothing. In both cases the CSV stays in its folder untouched.
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_012"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                    Call dispParts(g_iDispMode)
                    Exit Sub
                End If

                ' clsCsvCommon.InputCSV fills this list with record objects. Their fields, such as
                ' strCSVFileName or strApplyDay, are read late-bound on Object below. The code
                ' uses entries 0, 2, 3, 4 and 5 and never reads entry 1.
                Dim arrResData As New ArrayList

                ' The first argument, 14, is passed to InputCSV as it stands. When the call fails,
                ' iErrNo and strErrInfo carry the details that MSG_005 shows in the Else branch at
                ' the end of this handler.
                blnRet = clsCsvCommon.InputCSV(14, strCsvFile, arrResData, iErrNo, strErrInfo)

                If blnRet = True Then
                    ' The CSV values are copied into the DataSet only when the list holds exactly
                    ' six entries. With any other count, the rows loaded by dataSearch stay as
                    ' they are and the steps after End If run on them.
                    If arrResData.Count = 6 Then
                        ' Kept in a field because CreateSQL_UpdateSt writes it into
                        ' SHINSA_CSV_FILE_NAME when the import is later confirmed.
                        g_strCsvFileName = arrResData(0).strCSVFileName
                        'シリアル番号を設定
                        g_iCsvSchoolSerialNo = 0
                        ' A serial that does not parse as Long leaves g_iCsvSchoolSerialNo at 0. A
                        ' parsed value above Integer.MaxValue, such as 3000000000, makes CInt
                        ' throw OverflowException, which the outer Catch reports.
                        If Long.TryParse(arrResData(0).strSinSeiKai, lngDummy) Then
                            g_iCsvSchoolSerialNo = CInt(lngDummy)
                        End If

                        '修正回数を設定
                        g_iCsvModifyNo = 0
                        ' The modify count follows the same rule: "2" gives 2, and "abc" leaves 0.
                        ' dataInsert later compares this number with MAX(MODIFY_TIMES) from the
                        ' database.
                        If Long.TryParse(arrResData(0).strSyuuseiKai, lngDummy) Then
                            g_iCsvModifyNo = CInt(lngDummy)
                        End If
                        Dim bolRet As Boolean = False
                        'シリアル番号を照合
                        bolRet = clsCsvCommon.CheckSerialNoForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, Nothing, False, True)
                        ' CheckSerialNoForSC receives the school database path and the CSV serial.
                        ' When it returns False the import stops and the file stays where it is.
                        ' This differs from the modify-count failure below, which sets the file
                        ' aside first.
                        If bolRet = False Then
                            'パーツの表示
                            g_iDispMode = enDispMode.eDefault
                            Call dispParts(g_iDispMode)
                            Exit Sub
                        End If
                        Dim argbolRet As Boolean = False
                        '修正回数を照合
                        argbolRet = clsCsvCommon.CheckModifyTimesForSC(g_strSchoolFile, g_iCsvSchoolSerialNo, g_iCsvModifyNo)
                        ' A modify count rejected by CheckModifyTimesForSC still passes the file
                        ' to funcRemoveFolderCSV before the return, unlike a rejected serial.
                        If argbolRet = False Then
                            'CSVファイル退避処理
                            Call clsCsvCommon.funcRemoveFolderCSV(strCsvFile)
                            'パーツの表示
                            g_iDispMode = enDispMode.eDefault
                            Call dispParts(g_iDispMode)
                            Exit Sub
                        End If

                        ' T_KOUFUINFO is empty when the database holds no grant row for the apply
                        ' count that dataSearch found. In that case one blank row is added to hold
                        ' the CSV values. Rows(0) here, in setDispData and in dataInsert all
                        ' depend on this row existing.
                        If g_dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                            g_dstData.Tables("T_KOUFUINFO").Rows.Add()
                        End If

                        ' The school keys come from CSV record 2, the target year from record 0,
                        ' and the application and decision figures from record 3. They overwrite
                        ' whatever dataSearch loaded into this row.
                        With g_dstData.Tables("T_KOUFUINFO").Rows(0)
                            .Item("TDFK_ID") = arrResData(2).strSchoolTdkfId
                            .Item("SCHOOL_SYU") = arrResData(2).strSchoolSyu
                            .Item("SCHOOL_ID") = arrResData(2).strSchoolId
                            .Item("COURSE") = arrResData(2).strSchoolCourse
                            .Item("TARGET_YEAR") = arrResData(0).strTargetYear
                            ' The APPLY_TIMES written here becomes the key that dataInsert uses to
                            ' delete and re-insert T_KOUFUINFO and T_KANENDO_SIKYU_INFO. The CSV,
                            ' not the earlier search, therefore decides which apply count gets
                            ' replaced.
                            .Item("APPLY_TIMES") = arrResData(3).strApplyTimes
                            .Item("APPLY_BUNSYO_NO") = arrResData(3).strApplyBunsyoNo
                            .Item("DECIDE_BUNSYO_NO") = arrResData(3).strDecideBunsyoNo
                            ' CType from String to Date parses with the current culture. Text that
                            ' does not parse throws InvalidCastException, which aborts the import
                            ' through the outer Catch before anything is shown or moved.
                            .Item("APPLY_DAY") = CType(arrResData(3).strApplyDay, Date)
                            .Item("DECIDE_DAY") = CType(arrResData(3).strDecideDay, Date)
                            .Item("TARGET_STUDENT_CNT") = arrResData(3).strStudentNum
                            .Item("APPLY_KINGAKU") = arrResData(3).strApplyAmount
                            .Item("DECIDE_KINGAKU") = arrResData(3).strDecideAmount

                        End With
                        ' Same rule as for T_KOUFUINFO: a blank row is added when the search found
                        ' none, so dataInsert can read Rows(0) for this table's delete and insert.
                        If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                            g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Add()
                        End If
                        With g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                            .Item("TDFK_ID") = arrResData(2).strSchoolTdkfId
                            .Item("SCHOOL_SYU") = arrResData(2).strSchoolSyu
                            .Item("SCHOOL_ID") = arrResData(2).strSchoolId
                            .Item("COURSE") = arrResData(2).strSchoolCourse
                            .Item("TARGET_YEAR") = arrResData(0).strTargetYear
                            .Item("APPLY_TIMES") = arrResData(3).strApplyTimes
                            ' The two sums are parsed with Long.TryParse. Text that fails, such as
                            ' "1,000" with a group separator, leaves the column as it was, which
                            ' is DBNull in a freshly added row, instead of throwing.
                            If Long.TryParse(arrResData(4).strApplyAmountSum, lngDummy) Then .Item("APPLY_KINGAKU") = lngDummy
                            If Long.TryParse(arrResData(4).strDecideAmountSum, lngDummy) Then .Item("DECIDE_KINGAKU") = lngDummy
                            .Item("BIKOU") = arrResData(4).strBikou

                        End With
                        ' Record 5 supplies SETVALUE9 and SETVALUE10 for every application row
                        ' loaded by the search. If no application rows were loaded, the loop does
                        ' nothing and the two values are not kept.
                        For Each drRow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                            drRow("SETVALUE9") = arrResData(5).strSetValue9
                            drRow("SETVALUE10") = arrResData(5).strSetValue10
                        Next


                    End If
                    ' AcceptChanges marks every row, including rows added above, as unchanged.
                    ' dataInsert builds its SQL from column values and does not look at row
                    ' states.
                    g_dstData.AcceptChanges()

                    ' eCsvIn is the only mode in which dispParts shows btnDecide and enables
                    ' pnlKanendo, so confirmation becomes possible only after a successful read.
                    g_iDispMode = enDispMode.eCsvIn
                    'データを画面に表示
                    Call setDispData()
                    'パーツの表示
                    Call dispParts(g_iDispMode)
                    'CSVファイル退避処理
                    Call clsCsvCommon.funcRemoveFolderCSV(strCsvFile)

                    'メッセージ表示 取込完了
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    'エラー処理
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", iErrNo.ToString, strErrInfo), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If
            End If

        Catch ex As Exception
            '例外処理
            Call clsCommon.subException(Me, ex)
        Finally
            'プログレス終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnCsvIn_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 表示ボタンイベント
    ''' </summary>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        ' Display flow: after confirmation the screen is cleared and the database is searched in
        ' eDisp mode. The data is shown only if both base rows and personal-grant rows came back;
        ' otherwise MSG_007 appears and the mode returns to eDefault. Either way dispParts runs,
        ' and it hides btnDecide in both of those modes.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnDisp_Click：開始")

            'プログレス開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                'これまで表示したデータを削除
                Call clearDispData()

                Call dataSearch(g_dstData, enDispMode.eDisp)

                ' Both tables must have rows. The eDisp base query already joins T_KOJINKOUFUINFO,
                ' but the personal-grant table is filled by a separate query with its own filters.
                ' Both stay empty when dataSearch returns early on a serial of 0 or a status of
                ' "1".
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 AndAlso g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Count > 0 Then
                    g_iDispMode = enDispMode.eDisp
                    Call setDispData()
                Else
                    'メッセージ表示
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_007"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_iDispMode = enDispMode.eDefault
                End If
                'パーツの表示
                Call dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            '例外処理
            Call clsCommon.subException(Me, ex)
        Finally
            'プログレス終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnDisp_Click：終了")
        End Try
    End Sub
    ''' <summary>
    ''' 確定ボタンイベント
    ''' </summary>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' dataInsert returns one of the enEndCode values. Only eDataNone, eCsvDataError and
        ' eAbnormal show a message here; eNormal and eCancel show nothing. That is because
        ' dataInsert has already shown MSG_009 in the one case and the user has just cancelled
        ' MSG_011 in the other.
        Dim iRet As Integer

        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnDecide_Click：開始")

            'プログレス開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' g_iDispMode is passed in as it stands, normally eCsvIn, since btnDecide is only
            ' visible in that mode. dataInsert changes it to eDecide only after a commit. So the
            ' dispParts call below hides the button after success but leaves it visible after a
            ' cancel or a CSV mismatch.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_008"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
                'データ登録
                iRet = dataInsert(g_iDispMode)

                If iRet = enEndCode.eDataNone Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_013"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf iRet = enEndCode.eCsvDataError Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf iRet = enEndCode.eAbnormal Then
                    'データ登録異常終了
                    Call clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010"), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

                'パーツの表示
                Call dispParts(g_iDispMode)
            End If

        Catch ex As Exception
            '例外処理
            Call clsCommon.subException(Me, ex)
        Finally
            'プログレス終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]btnDecide_Click：終了")

        End Try
    End Sub

#End Region

#Region " 初期処理 "

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    Private Sub subInit()
        ' Runs first in Load. It maximizes the window and builds the two header labels from fixed
        ' captions plus the processing year and school name held in clsDefine.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]subInit：開始")

            Me.WindowState = FormWindowState.Maximized

            'タイトル
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]subInit：終了")
        End Try

    End Sub

    ''' <summary>
    ''' パーツの表示設定
    ''' </summary>
    ''' <param name="iDispMode">表示モード(enDispMode)</param>
    Private Sub dispParts(Optional ByVal iDispMode As Integer = enDispMode.eDefault)

        ' Maps a display mode to control states. Only eCsvIn shows btnDecide and enables
        ' pnlKanendo; eDefault, eDecide and eDisp all hide the button and disable the panel. A
        ' value that matches no Case leaves both controls as they were. The import, display and
        ' close buttons are shown after the Select whatever the mode.
        Try
            Select Case iDispMode

                Case enDispMode.eDefault
                    '通常モード
                    btnDecide.Hide()
                    pnlKanendo.Enabled = False
                Case enDispMode.eCsvIn
                    '変更交付決定通知取込
                    btnDecide.Show()
                    pnlKanendo.Enabled = True

                Case enDispMode.eDecide
                    '確定
                    btnDecide.Hide()
                    pnlKanendo.Enabled = False

                Case enDispMode.eDisp
                    '表示
                    btnDecide.Hide()
                    pnlKanendo.Enabled = False

            End Select

            btnCsvIn.Show()
            btnDisp.Show()
            btnClose.Show()

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

#End Region

#Region " データを設定"

    ''' <summary>
    ''' データを設定
    ''' </summary>
    Private Sub setDispData()
        '金額
        Dim lngApplyKingaku As Long = 0
        ' Both amounts start at 0 and keep that value when their row is missing or its
        ' DECIDE_KINGAKU is empty or not a whole number. The combined total at the end therefore
        ' always has two numbers to add.
        Dim lngKanendoKingaku As Long = 0

        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]setDispData：開始")

            Dim drRow As DataRow

            ' The row count is checked because btnDisp can reach this method with T_KOUFUINFO
            ' empty. In that case the student-count and amount boxes keep the empty text that
            ' clearDispData set.
            If g_dstData.Tables("T_KOUFUINFO").Rows.Count > 0 Then
                drRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)

                '生徒数
                If clsCommon.CheckSetValue(drRow("TARGET_STUDENT_CNT")) Then
                    ' CheckSetValue decides whether the cell holds a usable value. The count is
                    ' shown with the 人 suffix, so 25 becomes "25人".
                    txtStudentNum.Text = drRow("TARGET_STUDENT_CNT") & "人"
                Else
                    txtStudentNum.Text = String.Empty
                End If
                '申請金額
                If clsCommon.CheckSetValue(drRow("DECIDE_KINGAKU")) AndAlso Long.TryParse(drRow("DECIDE_KINGAKU").ToString, lngApplyKingaku) Then
                    ' This box shows DECIDE_KINGAKU. The custom format writes a literal backslash
                    ' before the digits and groups thousands, so 1234567 becomes "\1,234,567". The
                    ' second section handles negatives, turning -5000 into "\-5,000". A missing or
                    ' unparseable amount falls back to 0 and shows "\0".
                    txtApplyAmount.Text = lngApplyKingaku.ToString("\\#,0;\\-#,0")
                Else
                    txtApplyAmount.Text = (0).ToString("\\#,0;\\-#,0")
                End If
            End If
            ' The past-year row is handled next, and then the total. For example, DECIDE_KINGAKU
            ' of 1200000 in T_KOUFUINFO and 300000 here makes the total box show "\1,500,000". The
            ' addition is done in Long, so large sums do not overflow an Integer.
            If g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count > 0 Then
                drRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
                '過年度金額
                If clsCommon.CheckSetValue(drRow("DECIDE_KINGAKU")) AndAlso Long.TryParse(drRow("DECIDE_KINGAKU").ToString, lngKanendoKingaku) Then
                    ' There is no Else here. When the past-year amount is missing, the box keeps
                    ' the empty text from clearDispData while lngKanendoKingaku stays 0 for the
                    ' total.
                    txtKanendoSum.Text = lngKanendoKingaku.ToString("\\#,0;\\-#,0")
                End If
                '備考
                If clsCommon.CheckSetValue(drRow("BIKOU")) Then
                    ' CheckSetValue is tested first, so an unusable BIKOU cell leaves the remarks
                    ' box with the empty text from clearDispData.
                    txtBikou.Text = CStr(drRow("BIKOU"))
                End If
            End If
            '申請金額(合計)
            txtApplySum.Text = (lngApplyKingaku + lngKanendoKingaku).ToString("\\#,0;\\-#,0")

        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]setDispData：終了")

        End Try
    End Sub

#End Region

#Region " データの検索処理 "

    ''' <summary>
    ''' データの検索処理
    ''' </summary>
    ''' <param name="g_dstData">取得したデータを設定するデータセット</param>
    ''' <param name="iDispMode">表示モード(enDispMode)</param>
    Private Sub dataSearch(ByRef g_dstData As DataSet, iDispMode As Integer)

        ' Opens a connection of its own to the school database and hands it to the overload that
        ' takes a connection. dataInsert calls that overload directly so that its reload runs
        ' inside its open transaction. The parameter named g_dstData hides the field of the same
        ' name, so the tables filled are those of the DataSet passed in; every caller passes the
        ' field itself.
        Try

            Using pDbAcr As New clsDBCommon

                Try
                    'データベースのオープン
                    pDbAcr.Open(g_strSchoolFile)

                    '検索
                    dataSearch(pDbAcr, g_dstData, iDispMode)

                Catch ex As Exception
                    pDbAcr.Rollback()
                    Throw ex
                Finally
                    pDbAcr.Close()
                End Try

            End Using

        Catch ex As Exception
            '例外処理
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' データの検索処理
    ''' </summary>
    ''' <param name="pDbAcr">データベースアクセスのインスタンス</param>
    ''' <param name="g_dstData">取得したデータを設定するデータセット</param>
    ''' <param name="iDispMode">表示モード(enDispMode)</param>
    Private Sub dataSearch(ByRef pDbAcr As clsDBCommon, ByRef g_dstData As DataSet, iDispMode As Integer)
        ' Runs up to eight queries: the latest state-manage row, an early exit chosen by mode and
        ' status, the apply count, then the base rows and, only if there are any, five dependent
        ' tables. It also sets the field g_iSchoolSerialNo. dataInsert, CreateSQL_UpdateSt and
        ' CreateSQL_InsertShinseiInfo read that field later, so a search must come before any
        ' confirmation.
        Dim iApplyTimes As Integer = 0
        Dim dtTarget As New DataTable
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]dataSearch：開始")

            Dim strStatus As String
            Dim dtStateManage As New DataTable
            ' Only Rows(0) is read. The query returns the state-manage rows that carry the highest
            ' serial for this school, year and SYORI_KBN "09".
            pDbAcr.Fill(createSQL_JksStateGetHenkouKoufu, dtStateManage)
            If dtStateManage.Rows.Count > 0 Then
                '対象のシリアル番号
                g_iSchoolSerialNo = CType(dtStateManage.Rows(0).Item("SERIAL_NUMBER"), Integer)
                'ステータス
                strStatus = CType(dtStateManage.Rows(0).Item("STATUS"), String)
            Else
                ' With no row, the serial is 0 and the status is empty, and the mode checks below
                ' treat that as nothing to load.
                g_iSchoolSerialNo = 0
                strStatus = ""
            End If

            '検索条件の設定
            If iDispMode = enDispMode.eCsvIn Then
                '取込
                If g_iSchoolSerialNo > 0 AndAlso strStatus = "3" Then
                    'メッセージ表示
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_015"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                ElseIf g_iSchoolSerialNo = 0 Then
                    ' In import mode, a status of "3" only shows the information message MSG_015,
                    ' and the search continues. A serial of 0 stops here with every table still
                    ' empty, and btnCsvIn then reports that as MSG_012.
                    Exit Sub
                End If

            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then '確定

                ' For confirmation and display, a serial of 0 or a status of "1" returns with
                ' nothing loaded, which makes btnDisp show MSG_007.
                If g_iSchoolSerialNo = 0 OrElse strStatus = "1" Then
                    Exit Sub
                End If
            End If

            pDbAcr.Fill(createSQL_KakuteiRecordHenkouKoufuGet(g_iSchoolSerialNo), dtTarget)
            ' The query aggregates with IFNULL(MAX(...), 0), so it always yields exactly one row
            ' and Rows(0) can be read without a count check. A result of 0 means no decision
            ' record is linked to this serial, and 0 is then used as the apply count for the grant
            ' and past-year queries.
            iApplyTimes = CType(dtTarget.Rows(0).Item("APPLY_TIMES"), Integer)


            'T_JKSDAITYO_BASEの検索
            pDbAcr.Fill(createSQL_SelectJksDaityo_Base(iDispMode, g_iSchoolSerialNo), g_dstData.Tables("T_JKSDAITYO_BASE"))

            ' The five dependent tables are filled only when base rows exist, so an empty base
            ' result leaves them all empty. The application, personal and totals tables are keyed
            ' by the school serial. The grant and past-year tables are keyed by the apply count
            ' found above.
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then
                '   申請情報テーブル
                pDbAcr.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(iDispMode, g_iSchoolSerialNo), g_dstData.Tables("T_SHINSEIINFO"))
                '   個人交付情報テーブル
                pDbAcr.Fill(createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), g_dstData.Tables("T_KOJINKOUFUINFO"))

                '   個人交付合計情報テーブル
                pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), g_dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                '   交付情報テーブル
                pDbAcr.Fill(CreateSQL_SelectKoufuInfo(iApplyTimes), g_dstData.Tables("T_KOUFUINFO"))

                '   過年度支給情報テーブル
                pDbAcr.Fill(CreateSQL_SelectKanendoSikyuInfo(iApplyTimes), g_dstData.Tables("T_KANENDO_SIKYU_INFO"))
            End If

        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]dataSearch：終了")

        End Try
    End Sub

#End Region

#Region " データの更新処理 "

    ''' <summary>
    ''' テーブルのフォーマットを作成します。
    ''' </summary>
    ''' <remarks>作成するデータセットを（グローバル変数）g_dstDataにセットします。</remarks>
    Private Sub initMakeTable()

        ' Builds the DataSet once, from the schemas in the school database, so the in-memory
        ' columns match the columns that the insert builders read by name. clearDispData reuses
        ' this same DataSet: it removes the rows but keeps these tables and columns.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]initMakeTable：開始")

            g_dstData = New DataSet

            '状態管理のデータテーブルを作成
            Dim dtStateManage As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")

            '申請情報テーブル
            Dim dtShinseiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")

            'T_JKSDAITYO_BASE
            Dim dtJksDaityoBase As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            ' STATUS is added only to the in-memory table. No SQL built in this form writes
            ' T_JKSDAITYO_BASE, so this column is never written back to the database.
            dtJksDaityoBase.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

            '個人交付情報テーブル
            Dim dtKojinKoufuInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUINFO")

            '個人交付合計情報テーブル
            Dim dtKojinKoufuGokeiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOJINKOUFUGOKEIINFO")

            '交付情報
            Dim dtKoufuInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KOUFUINFO")

            '過年度支給情報
            Dim dtKnedSkshInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_KANENDO_SIKYU_INFO")

            'データセットに追加
            g_dstData.Tables.Add(dtStateManage)
            ' Every later access uses a table name, such as Tables("T_KOUFUINFO"). The tables
            ' returned by funcGetDBTableSchema must carry those names, because a lookup for a
            ' missing name returns Nothing.
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtJksDaityoBase)
            g_dstData.Tables.Add(dtKojinKoufuInfo)
            g_dstData.Tables.Add(dtKojinKoufuGokeiInfo)
            g_dstData.Tables.Add(dtKoufuInfo)
            g_dstData.Tables.Add(dtKnedSkshInfo)


        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]initMakeTable：終了")

        End Try
    End Sub

    ''' <summary>
    ''' 画面表示データをクリアする
    ''' </summary>
    Private Sub clearDispData()
        ' DataSet.Clear empties every table but keeps the schema built by initMakeTable, so the
        ' next Fill starts from zero rows. The text boxes are reset so that values from an earlier
        ' search do not stay on screen when a new search finds less.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]clearDispData：開始")

            'データソースをクリア
            g_dstData.Clear()
            g_dstData.AcceptChanges()

            '-- 画面表示項目
            txtStudentNum.Text = String.Empty
            txtApplyAmount.Text = String.Empty
            txtKanendoSum.Text = String.Empty
            txtApplySum.Text = String.Empty
            txtBikou.Text = String.Empty

        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]clearDispData：終了")

        End Try
    End Sub

#End Region

#Region " データ登録処理"

    ''' <summary>
    ''' データ登録処理
    ''' </summary>
    ''' <param name="iDispMode">表示モード(enDispMode)</param>
    Private Function dataInsert(ByVal iDispMode As Integer) As Integer
        'DB更新確定フラグ
        Dim iIsDBUpdate As Integer = enEndCode.eNormal
        ' Runs the whole confirmation in one transaction on a new connection. It re-reads the
        ' state-manage row and asks before overwriting a status of "3", then checks the CSV serial
        ' and modify count. Next it deletes and re-inserts the grant, past-year and per-student
        ' rows and marks the state row, then reloads the screen and commits. Any exception is
        ' logged, rolled back and rethrown to btnDecide.
        Try
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]dataInsert：開始")

            Using pDbAcr As New clsDBCommon

                Try
                    Dim dtTarget As New DataTable

                    'DBのオープン
                    pDbAcr.Open(g_strSchoolFile)

                    'トランザクション開始
                    pDbAcr.BeginTransaction()
                    ' This is read before anything else. The grant row must already exist in the
                    ' DataSet; the import adds a blank one when needed. In import mode the value
                    ' is the APPLY_TIMES copied from CSV record 3.
                    Dim iApplyTimes As Integer = CType(g_dstData.Tables("T_KOUFUINFO").Rows(0).Item("APPLY_TIMES"), Integer)
                    '****************************************************
                    'T_KAKUTEIRECORDより変更交付決定のシリアル番号を取得
                    '****************************************************
                    dtTarget.Clear()
                    ' The latest state-manage row is read again inside the transaction instead of
                    ' relying on the earlier search, so the status check below sees the current
                    ' database.
                    pDbAcr.Fill(createSQL_JksStateGetHenkouKoufu(), dtTarget)
                    Dim iDBSchoolSerialNo As Integer '（DBの）対象となるシリアル番号
                    Dim strStatus As String
                    If dtTarget.Rows.Count > 0 Then
                        '対象のシリアル番号
                        iDBSchoolSerialNo = CType(dtTarget.Rows(0).Item("SERIAL_NUMBER"), Integer)
                        'ステータス
                        strStatus = CType(dtTarget.Rows(0).Item("STATUS"), String)
                    Else
                        iDBSchoolSerialNo = 0
                        strStatus = ""
                    End If
                    ' A status of "3" asks MSG_011 first. Cancel rolls back and returns eCancel,
                    ' for which btnDecide shows nothing more. Any other status, including the
                    ' empty one used when no row exists, goes ahead without asking.
                    If iDBSchoolSerialNo > 0 AndAlso strStatus = "3" Then
                        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Cancel Then
                            'キャンセルされた場合
                            'ロールバック
                            pDbAcr.Rollback()
                            iIsDBUpdate = enEndCode.eCancel
                            Return iIsDBUpdate
                        End If
                    End If
                    '-- 修正回数をT_STATE_MANAGE より取得する
                    Dim dtModifyMax As New DataTable
                    ' The IFNULL(MAX(...)) aggregate always gives one row, so Rows(0) exists. For
                    ' stored MODIFY_TIMES of 0, 1 and 2 the result is 2, and with no matching row
                    ' it is 0. The serial used is g_iSchoolSerialNo from the last search, not
                    ' iDBSchoolSerialNo read just above.
                    pDbAcr.Fill(CreateSQL_ModifyMaxGet(g_iSchoolSerialNo), dtModifyMax)
                    g_iModifyNo = CType(dtModifyMax.Rows(0).Item("MDFY_MAX"), Integer)
                    ' Only import mode compares the CSV with the database, and both the serial and
                    ' the modify count must match exactly. For example, a database serial of 5
                    ' with modify count 2, against a CSV with serial 5 and count 1, rolls back and
                    ' returns eCsvDataError. btnDecide reports that as MSG_016.
                    If iDispMode = enDispMode.eCsvIn Then
                        '取込
                        If g_iSchoolSerialNo <> g_iCsvSchoolSerialNo OrElse g_iCsvModifyNo <> g_iModifyNo Then
                            'ロールバック
                            pDbAcr.Rollback()
                            'CSVデータエラー
                            iIsDBUpdate = enEndCode.eCsvDataError
                            Return iIsDBUpdate
                        End If
                    End If
                    '****************************************************
                    'ここから各種テーブルの更新処理を実行
                    '****************************************************

                    '***********************************
                    'T_KOUFUINFO,T_KANENDO_SIKYU_INFOの削除
                    '***********************************
                    pDbAcr.Execute(createSQL_DeleteKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTimes))
                    ' The grant and past-year rows for this apply count are removed first so the
                    ' inserts at the end of this method replace them. The key values come from
                    ' clsDefine and iApplyTimes.
                    pDbAcr.Execute(createSQL_DeleteKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTimes))


                    '***********************************
                    'T_STATE_MANAGEの更新
                    '***********************************
                    pDbAcr.Execute(CreateSQL_UpdateSt())


                    '***********************************
                    'T_SHINSEIINFO,T_KOJINKOUFUINFO,T_KOJINKOUFUGOKEIINFOのデータ削除
                    '***********************************
                    Dim strCerId As String '交付決定ID
                    Dim iSerialNo As Integer 'シリアル番号
                    Dim drShinseiInfo As DataRow 'T_SHINSEIINFOより取得する行
                    Dim drKjnKoufuInfos As DataRow() 'T_KOJINKOUFUINFOより取得する行
                    Dim drKjnKoufuGkInfos As DataRow() 'T_KOJINKOUFUGOKEIINFOより取得する行
                    Dim iSeq As Integer 'T_KAKUTEIRECORDのシリアル番号
                    Dim dtKakTeiRecord As DataTable 'T_KAKUTEIRECORDを操作するためのデータテーブル
                    ' Each loaded application row is replaced in four tables under its
                    ' certification ID and serial. For each ID the deletes run before the inserts,
                    ' so confirming again replaces what an earlier confirmation wrote instead of
                    ' adding to it.
                    For Each drShinseiInfo In g_dstData.Tables("T_SHINSEIINFO").Rows
                        ' CType to String throws on a DBNull certification ID, and the Catch below
                        ' then rolls back the whole transaction.
                        strCerId = CType(drShinseiInfo("CERTIFICATION_ID"), String)
                        iSerialNo = CType(drShinseiInfo("SERIAL_NUMBER"), Integer)

                        pDbAcr.Execute(createSQL_DeleteShinseiInfo(strCerId, iSerialNo))
                        ' The personal and totals rows are deleted using the application serial as
                        ' their APPLY_TIMES. This matches the join APPLY_TIMES = SERIAL_NUMBER in
                        ' the select queries, so the rows removed are the ones those queries load.
                        pDbAcr.Execute(createSQL_DeleteKojinKoufuInfo(strCerId, iSerialNo))
                        pDbAcr.Execute(createSQL_DeleteKojinKoufuGokeiInfo(strCerId, iSerialNo))
                        pDbAcr.Execute(createSQL_DeleteKakuteiRecord(strCerId, iSerialNo))


                        '***********************************
                        'T_SHINSEIINFO,T_KOJINKOUFUINFO,T_KOJINKOUFUGOKEIINFOのデータ追加
                        '***********************************

                        pDbAcr.Execute(CreateSQL_InsertShinseiInfo(drShinseiInfo, iSerialNo))

                        ' Quotes in the ID are doubled because DataTable.Select parses the filter
                        ' as an expression with single-quoted literals; an ID AB'C becomes
                        ' 'AB''C'. Only the first match is used. No match makes index 0 throw
                        ' IndexOutOfRangeException, which rolls back the transaction.
                        drKjnKoufuInfos = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId.Replace("'", "''") & "'")
                        ' iSerialNo, not iApplyTimes, is passed as the APPLY_TIMES argument here.
                        ' That keeps the personal row paired with its application row by serial,
                        ' the same way the delete above and the select queries pair them.
                        pDbAcr.Execute(CreateSQL_InsertKojinKoufuInfo(drKjnKoufuInfos(0), iSerialNo))

                        drKjnKoufuGkInfos = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Select("CERTIFICATION_ID='" & strCerId.Replace("'", "''") & "'")
                        pDbAcr.Execute(CreateSQL_InsertKojinKoufuGokeiInfo(drKjnKoufuGkInfos(0), iSerialNo))
                        '-- T_KAKUTEIRECORD.SEQの最大値+1を求める
                        dtKakTeiRecord = New DataTable
                        ' The next SEQ is read again for every application row. The previous
                        ' insert in this loop is visible within the same transaction, so with a
                        ' stored maximum of 40 the rows get 41, 42 and so on. The maximum is taken
                        ' over the whole T_KAKUTEIRECORD table, not per school.
                        pDbAcr.Fill(createSQL_KakuteiRecordMaxSeqGet(), dtKakTeiRecord)
                        ' On an empty table IFNULL gives 0, so the first record gets SEQ 1. The +
                        ' 1 is applied to the cell value before the conversion to Integer.
                        iSeq = CType(dtKakTeiRecord.Rows(0).Item("SEQ_MAX") + 1, Integer)

                        ' The decision record stores both the application serial and the
                        ' grant-level apply count. createSQL_KakuteiRecordHenkouKoufuGet later
                        ' follows this pair to find the apply count from a school serial.
                        pDbAcr.Execute(CreateSQL_InsertKakuteiRecord(iSeq, strCerId, iSerialNo, iApplyTimes))
                    Next

                    '-- T_KOUFUINFO
                    pDbAcr.Execute(CreateSQL_InsertKoufuInfo(g_dstData.Tables("T_KOUFUINFO").Rows(0), iApplyTimes))

                    '-- T_KANENDO_SIKYU_INFO
                    pDbAcr.Execute(CreateSQL_InsertKanendoSikyuInfo(g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0), iApplyTimes))

                    'メッセージ表示 確定完了
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009"), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    ' Set before the reload so that dataSearch takes its eDecide branch, which
                    ' reads back through T_SHINSEIINFO and T_STATE_MANAGE. The dispParts call in
                    ' btnDecide then hides the confirm button for this mode.
                    g_iDispMode = enDispMode.eDecide

                    'データソースをクリア
                    Call clearDispData()
                    ' The reload below runs on pDbAcr, so it sees the rows just written in the
                    ' uncommitted transaction. A failure during the reload also rolls back every
                    ' change made above.
                    g_dstData.AcceptChanges()
                    'データを再表示
                    Call dataSearch(pDbAcr, g_dstData, g_iDispMode)
                    Call setDispData()

                    ' Commit comes last, after the screen has been refilled. Until this line the
                    ' database still holds the data as it was before the confirmation.
                    pDbAcr.Commit()

                    iIsDBUpdate = enEndCode.eNormal

                Catch ex As Exception
                    ' The exception is logged before the rollback and rethrow. btnDecide's Catch
                    ' then reports it through subException and does not reach its dispParts call.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)
                    'ロールバック
                    pDbAcr.Rollback()
                    Throw ex
                Finally
                    pDbAcr.Close()
                End Try

            End Using

            ' Reached only on success, with eNormal. The cancel and mismatch paths have already
            ' returned inside the Using block, and its Finally still closed the connection for
            ' them.
            Return iIsDBUpdate

        Catch ex As Exception
            Throw ex
        Finally
            'Log
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD040001][変更交付決定通知確認 ]dataInsert：終了")

        End Try
    End Function

#End Region

#Region "SQL文：Select"

    ''' <summary>
    ''' SQL文の組み立て：T_JKSDAITYO_BASE,T_JKSDAITYO_STATE
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function createSQL_SelectJksDaityo_Base(iDispMode As Integer, iSchoolSerialNo As Integer) As String
        ' Builds one of two base-row queries. Import mode joins T_JKSDAITYO_STATE and keeps
        ' students of this school, course and year whose value in any of JUKYU_STATE_1 to
        ' JUKYU_STATE_12 is one of the listed codes. Confirmation and display modes instead join
        ' the application, personal-grant and state-manage tables for the given school serial. For
        ' eDefault neither branch runs and the empty string is returned.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            If iDispMode = enDispMode.eCsvIn Then
                'SELECT
                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_BASE.* ")
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                '基礎データ(Common)をテーブル結合
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("        T_JKSDAITYO_BASE")
                sb.AppendLine("      INNER JOIN ")
                sb.AppendLine("        T_JKSDAITYO_STATE")
                sb.AppendLine("      ON ")
                sb.AppendLine("        (T_JKSDAITYO_BASE.CERTIFICATION_ID  = T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                '県コードのチェック
                sb.AppendLine("    (T_JKSDAITYO_BASE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
                '学校コードのチェック
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
                'コースのチェック
                sb.AppendLine("    AND (T_JKSDAITYO_BASE.COURSE = '" & clsDefine._strSchoolCource & "')")
                '抽出対象年度
                sb.AppendLine("    AND (T_JKSDAITYO_STATE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
                '抽出条件
                sb.AppendLine("    AND ((T_JKSDAITYO_STATE.JUKYU_STATE_1 IN ( ")
                ' A row qualifies if any one of the twelve state columns matches. The same four
                ' codes are repeated for each column, so changing the set means editing all twelve
                ' lists.
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_2 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_3 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_4 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_5 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_6 IN ( ")
                sb.AppendLine("      '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_7 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_8 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_9 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_10 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_11 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22')) ")
                sb.AppendLine("      OR (T_JKSDAITYO_STATE.JUKYU_STATE_12 IN ( ")
                sb.AppendLine("       '2' ")
                sb.AppendLine("      ,'11' ")
                sb.AppendLine("      ,'21' ")
                sb.AppendLine("      ,'22'))) ")

                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID")
            ElseIf iDispMode = enDispMode.eDecide OrElse iDispMode = enDispMode.eDisp Then
                '変更交付決定通知確認
                'SELECT
                sb.AppendLine("SELECT ")
                sb.AppendLine("  T_JKSDAITYO_BASE.* ")
                sb.AppendLine("  ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                '申請情報テーブル・個人交付情報テーブルをテーブル結合
                sb.AppendLine("FROM ")
                sb.AppendLine("  ( ")
                sb.AppendLine("    ( ")
                sb.AppendLine("        ( ")
                sb.AppendLine("          T_JKSDAITYO_BASE")
                sb.AppendLine("            INNER JOIN ")
                sb.AppendLine("              T_SHINSEIINFO")
                sb.AppendLine("            ON ")
                sb.AppendLine("              T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                sb.AppendLine("        ) ")
                sb.AppendLine("        INNER JOIN ")
                sb.AppendLine("          T_KOJINKOUFUINFO ")
                sb.AppendLine("        ON ")
                sb.AppendLine("          (T_SHINSEIINFO.CERTIFICATION_ID  = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
                sb.AppendLine("    ) ")
                sb.AppendLine("    INNER JOIN ")
                sb.AppendLine("        T_STATE_MANAGE")
                sb.AppendLine("      ON ")
                ' State-manage is joined on the application's school serial, so the WHERE
                ' conditions on TDFK_ID, school, course and year apply to the state row. The
                ' serial equality in WHERE pairs each application with the personal-grant row
                ' whose APPLY_TIMES equals its SERIAL_NUMBER.
                sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sb.AppendLine("  ) ")
                sb.AppendLine("WHERE ")
                sb.AppendLine("  ( ")
                '都道府県コードのチェック
                sb.AppendLine("        (T_STATE_MANAGE.TDFK_ID             = '" & clsDefine._strTDFKCode & "')")
                '県コードのチェック
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_SYU          = '" & clsDefine._strSchoolShu & "')")
                '学校コードのチェック
                sb.AppendLine("    AND (T_STATE_MANAGE.SCHOOL_ID           = '" & clsDefine._strSchoolCode & "')")
                'コースのチェック
                sb.AppendLine("    AND (T_STATE_MANAGE.COURSE              = '" & clsDefine._strSchoolCource & "')")
                '対象年度のチェック
                sb.AppendLine("    AND (T_STATE_MANAGE.TARGET_YEAR         = '" & clsDefine._intShoriNendo & "')")
                '申請回数の指定
                sb.AppendLine("    AND (T_SHINSEIINFO.SERIAL_NUMBER        = T_KOJINKOUFUINFO.APPLY_TIMES) ")
                '申請区分のチェック
                sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN          = '09') ")
                '学校シリアルチェック
                sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")

                sb.AppendLine("  ) ")
                sb.AppendLine("ORDER BY ")
                sb.AppendLine("    T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            End If
            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql

    End Function

    ''' <summary>
    ''' Builds the query for the state-manage rows whose SERIAL_NUMBER is the highest one for this
    ''' TDFK_ID, school, course and year among rows with SYORI_KBN "09". When no row qualifies, the
    ''' subquery yields 0 and the outer query looks for rows with serial 0. dataSearch and
    ''' dataInsert read only the first returned row.
    ''' </summary>
    Private Function createSQL_JksStateGetHenkouKoufu() As String
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("    * ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("WHERE  ")
            sb.AppendLine("  SERIAL_NUMBER = ( ")
            sb.AppendLine("  SELECT ")
            ' IFNULL turns the MAX over no rows into 0, so the outer comparison always has a value
            ' to compare with.
            sb.AppendLine("      IFNULL( MAX( SERIAL_NUMBER ), 0 ) AS SERIAL_NUMBER ")
            sb.AppendLine("  FROM ")
            sb.AppendLine("    T_STATE_MANAGE")
            sb.AppendLine("  WHERE  ")
            sb.AppendLine("        TDFK_ID     = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine("    AND SCHOOL_SYU  = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine("    AND SCHOOL_ID   = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("    AND COURSE      = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("    AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sb.AppendLine("    AND SYORI_KBN   = '09' ")
            sb.AppendLine(") ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
#End Region

#Region "SQL文：UPDATE"

    ''' <summary>
    ''' T_STATE_MANAGEの最終修正回数を取得する
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校シリアル番号</param>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_ModifyMaxGet(iSchoolSerialNo As Integer) As String

        ' Returns a one-row query for the highest MODIFY_TIMES stored for this school, year,
        ' serial and SYORI_KBN "09"; with no match IFNULL gives 0. dataInsert compares the result
        ' with the modify count read from the CSV.
        Dim strSql As String

        Try

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  IFNULL(  MAX( MODIFY_TIMES ) , 0 ) AS MDFY_MAX ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_STATE_MANAGE")
            sb.AppendLine("WHERE ")
            sb.AppendLine("( ")
            sb.AppendLine("  TDFK_ID = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine("  AND SCHOOL_SYU = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine("  AND SCHOOL_ID  = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("  AND COURSE  = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("  AND TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "' ")
            sb.AppendLine("  AND SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "' ")
            sb.AppendLine("  AND SYORI_KBN = '09' ")
            sb.AppendLine(") ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' Builds the update that sets status "3" on the state-manage row of the current serial,
    ''' records the imported CSV file name, and stamps the local time and the user. dataSearch and
    ''' dataInsert test that status: it makes them show MSG_015 and ask MSG_011 before a later
    ''' confirmation overwrites the data.
    ''' </summary>
    Private Function CreateSQL_UpdateSt() As String

        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("UPDATE T_STATE_MANAGE ")
            sb.AppendLine(" SET ")
            sb.AppendLine("     STATUS                  = '3'")
            sb.AppendLine("   , SHINSA_CSV_FILE_NAME    = '" & clsDBCommon.RpKg(g_strCsvFileName) & "'")
            ' datetime('now', 'localtime') is evaluated by the database engine when the statement
            ' runs, not by the form.
            sb.AppendLine("   , UPDATE_DATE             =   datetime('now' , 'localtime') ")
            sb.AppendLine("   , UPDATE_USER_ID          = '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ")
            sb.AppendLine(" WHERE ")
            sb.AppendLine("     TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sb.AppendLine(" AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sb.AppendLine(" AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is compared as an unquoted number taken from g_iSchoolSerialNo, so the
            ' row updated is the serial found by the last search.
            sb.AppendLine(" AND SERIAL_NUMBER   = " & g_iSchoolSerialNo.ToString)


            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
#End Region

#Region "SQL文：INSERT、DELETE"

    ''' <summary>
    ''' SQL文の組み立て：T_SHINSEIINFO
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校シリアル番号</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_SelectShinseiInfoBySchoolSerialNo(iDispMode As Integer, iSchoolSerialNo As Integer) As String
        ' Loads the application rows of one school serial that have APPLY_KUBUN "09" and are not
        ' flagged deleted, sorted by certification ID. These rows drive the per-student loop in
        ' dataInsert and receive SETVALUE9 and SETVALUE10 during import.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            'SELECT
            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_SHINSEIINFO.* ")
            'T_SHINSEIINFOテーブル
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_SHINSEIINFO AS T_SHINSEIINFO ")

            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            '学校シリアルチェック
            sb.AppendLine("        (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            '申請区分
            sb.AppendLine("    AND (T_SHINSEIINFO.APPLY_KUBUN = '09') ")
            '削除フラグのチェック
            sb.AppendLine("    AND (T_SHINSEIINFO.DELETE_FLG = 0) ")
            sb.AppendLine("  ) ")

            '証明書IDでソート
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("    T_SHINSEIINFO.CERTIFICATION_ID ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function


    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_SHINSEIINFO...
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertShinseiInfo(drRow As DataRow, iSerialNo As Integer) As String
        ' Re-creates an application row under its original certification ID and SERIAL_NUMBER,
        ' with new create and update stamps, DELETE_FLG 0, APPLY_KUBUN "09" and STATUS "3".
        ' APPLY_DAY and BIKOU come from the loaded row. START_YM comes from the start of the
        ' processing year, and SCHOOL_SERIAL_NUMBER comes from the form field instead of the row.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO T_SHINSEIINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , APPLY_DAY ")
            sb.AppendLine(" , APPLY_KUBUN ")

            sb.AppendLine(" , START_YM ")
            sb.AppendLine(" , STATUS ")
            sb.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")

            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("  '" & clsDBCommon.RpKg(drRow("CERTIFICATION_ID")) & "' ")
            sb.AppendLine(" , " & iSerialNo)
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,0 ")
            ' The converted date is appended without surrounding quotes, so the text that
            ' funcCnvDateToDBDate returns goes into the statement exactly as it is.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(drRow("APPLY_DAY").ToString))
            sb.AppendLine(" , '09' ")

            ' Format keeps only the year and month of funcStartDay's result before conversion, so
            ' START_YM receives a year/month value.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(clsCommon.funcStartDay(clsDefine._intShoriNendo), "yyyy/MM")))
            sb.AppendLine(" , '3' ")
            sb.AppendLine(" ,  " & g_iSchoolSerialNo)
            sb.AppendLine(" , '" & clsDBCommon.RpKg(drRow("BIKOU").ToString) & "' ")


            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_SHINSEIINFO...
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerialNo">シリアル番号</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteShinseiInfo(strCerId As String, iSerialNo As Integer) As String
        ' Deletes one application row by certification ID and numeric serial. In the dataInsert
        ' loop it runs just before CreateSQL_InsertShinseiInfo writes the same key again.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_SHINSEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (SERIAL_NUMBER = " & iSerialNo & ") ")
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' SQL文の組み立て：T_KOJINKOUFUINFO
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校シリアル番号</param>
    ''' <returns>SQL文</returns>
    ''' <remarks>【変更交付決定通知ダウンロード】</remarks>
    Private Function createSQL_SelectKojinKoufuInfo(iSchoolSerialNo As Integer) As String
        ' Loads personal-grant rows joined to their application rows on certification ID and on
        ' APPLY_TIMES = SERIAL_NUMBER. The rows are limited to the processing year, this school
        ' and course, non-deleted rows, and applications of the given school serial. The join ties
        ' each personal row to the application whose serial equals its APPLY_TIMES.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            'SELECT
            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUINFO.* ")
            'T_KOJINKOUFUINFO
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO AS T_KOJINKOUFUINFO ")
            '申請情報テーブルをテーブル結合
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_KOJINKOUFUINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")

            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("        (T_KOJINKOUFUINFO.TARGET_YEAR       = '" & clsDefine._intShoriNendo & "') ")
            '県コードのチェック
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_SYU        = '" & clsDefine._strSchoolShu & "') ")
            '学校コードのチェック
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.SCHOOL_ID         = '" & clsDefine._strSchoolCode & "') ")
            'コースのチェック
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.COURSE            = '" & clsDefine._strSchoolCource & "') ")
            '削除フラグのチェック
            sb.AppendLine("    AND (T_KOJINKOUFUINFO.DELETE_FLG        = 0 ) ")
            '学校シリアルチェック
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sb.AppendLine("  ) ")

            '証明書IDでソート
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUINFO.CERTIFICATION_ID ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_KOJINKOUFUINFO...
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKojinKoufuInfo(dtRow As DataRow, iApplyTimes As Integer) As String
        ' Copies a personal-grant row into an insert, replacing APPLY_TIMES with the argument and
        ' resetting the stamps and DELETE_FLG. The loops write 48 columns, BASE, ADDA, ADDB and
        ' ADDC for indexes 1 to 12, in the same order in the column list and in VALUES. Both loops
        ' must therefore change together.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KOJINKOUFUINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , APPLY_BUNSYO_NO ")
            sb.AppendLine(" , APPLY_KINGAKU ")
            For iCnt As Integer = 1 To 12
                sb.AppendLine(" , BASE_" & iCnt.ToString)
                sb.AppendLine(" , ADDA_" & iCnt.ToString)
                sb.AppendLine(" , ADDB_" & iCnt.ToString)
                sb.AppendLine(" , ADDC_" & iCnt.ToString)
            Next
            sb.AppendLine(" , DECIDE_BASE_SUM ")
            sb.AppendLine(" , DECIDE_ADDA_SUM ")
            sb.AppendLine(" , DECIDE_ADDB_SUM ")
            sb.AppendLine(" , DECIDE_ADDC_SUM ")
            sb.AppendLine(" , DECIDE_SUM ")

            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            sb.AppendLine(" , " & iApplyTimes)
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" , '0' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_SYU").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("SCHOOL_ID").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("COURSE").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_BUNSYO_NO").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("APPLY_KINGAKU").ToString) & "' ")

            For iCnt As Integer = 1 To 12
                ' Each numeric cell is rendered by funcCnvToDBData and appended without quotes,
                ' unlike the text columns above, which are passed through RpKg and wrapped in
                ' quotes.
                sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("BASE_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDA_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDB_" & iCnt.ToString)))
                sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("ADDC_" & iCnt.ToString)))
            Next
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_BASE_SUM")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDA_SUM")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDB_SUM")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_ADDC_SUM")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))

            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("BIKOU").ToString) & "' ")
            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_KOJINKOUFUINFO...
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iApplyTimes">回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKojinKoufuInfo(strCerId As String, iApplyTimes As Integer) As String
        ' Deletes a student's personal-grant row for the processing year and the given
        ' APPLY_TIMES; dataInsert passes the application serial as that value.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' SQL文の組み立て：T_KOJINKOUFUGOKEIINFO
    ''' </summary>
    ''' <param name="iSchoolSerialNo">学校シリアル番号</param>
    ''' <returns>SQL文</returns>
    ''' <remarks>【変更交付決定通知ダウンロード】</remarks>
    Private Function createSQL_SelectKojinKoufuGokeiInfo(iSchoolSerialNo As Integer) As String
        ' Same shape as the personal-grant select: totals rows are joined to applications on
        ' certification ID and on APPLY_TIMES = SERIAL_NUMBER, then filtered by year, DELETE_FLG 0
        ' and school serial. It has no school or course filter of its own.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            'SELECT
            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.* ")
            'T_KOJINKOUFUGOKEIINFO
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO AS T_KOJINKOUFUGOKEIINFO ")
            '申請情報テーブルをテーブル結合
            sb.AppendLine("    INNER JOIN ")
            sb.AppendLine("      T_SHINSEIINFO")
            sb.AppendLine("      ON ")
            sb.AppendLine("            (T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("        AND (T_KOJINKOUFUGOKEIINFO.APPLY_TIMES      = T_SHINSEIINFO.SERIAL_NUMBER) ")
            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("        (T_KOJINKOUFUGOKEIINFO.TARGET_YEAR  = '" & clsDefine._intShoriNendo & "') ")
            '削除フラグのチェック
            sb.AppendLine("    AND (T_KOJINKOUFUGOKEIINFO.DELETE_FLG   = 0 ) ")
            '学校シリアルチェック
            sb.AppendLine("    AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = '" & iSchoolSerialNo.ToString & "') ")
            sb.AppendLine("  ) ")

            '証明書IDでソート
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_KOJINKOUFUGOKEIINFO...
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKojinKoufuGokeiInfo(dtRow As DataRow, iApplyTimes As Integer) As String
        ' Inserts one totals row. SUM_1 to SUM_12 and DECIDE_SUM are copied from the loaded row
        ' through funcCnvToDBData, and APPLY_TIMES takes the value passed in.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , SUM_1 ")
            sb.AppendLine(" , SUM_2 ")
            sb.AppendLine(" , SUM_3 ")
            sb.AppendLine(" , SUM_4 ")
            sb.AppendLine(" , SUM_5 ")
            sb.AppendLine(" , SUM_6 ")
            sb.AppendLine(" , SUM_7 ")
            sb.AppendLine(" , SUM_8 ")
            sb.AppendLine(" , SUM_9 ")
            sb.AppendLine(" , SUM_10 ")
            sb.AppendLine(" , SUM_11 ")
            sb.AppendLine(" , SUM_12 ")
            sb.AppendLine(" , DECIDE_SUM ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            sb.AppendLine(" , " & iApplyTimes)
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" , '0' ")
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("SUM_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("DECIDE_SUM")))
            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_KOJINKOUFUGOKEIINFO...
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iApplyTimes">回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKojinKoufuGokeiInfo(strCerId As String, iApplyTimes As Integer) As String
        ' Removes the totals row for one certification ID, year and APPLY_TIMES, so the insert
        ' that follows it in the dataInsert loop replaces that row.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOJINKOUFUGOKEIINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine("     AND (APPLY_TIMES = " & iApplyTimes & ") ")
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' SQL文の組み立て：T_KAKUTEIRECORDの最大シリアル番号を求める
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function createSQL_KakuteiRecordMaxSeqGet() As String
        ' Returns one row holding the highest SEQ in the whole table, or 0 when the table is
        ' empty, so the caller's + 1 gives 1 for the first record.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  IFNULL(  MAX( SEQ ) , 0 ) AS SEQ_MAX ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KAKUTEIRECORD")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' 【変更交付決定通知ダウンロード】確定対象となる回数を求めるためのSQLの作成
    ''' </summary>
    ''' <param name="pIntSchoolSerialNo">SchoolSerialNo</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_KakuteiRecordHenkouKoufuGet(pIntSchoolSerialNo As Integer) As String
        ' Finds the apply count to load. It takes the highest APPLY_TIMES among decision records
        ' whose certification ID and serial match an application row of the given school serial,
        ' for this school, course and year. With no such record the result is a single row holding
        ' 0.
        Dim strSql As String
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("SELECT ")
            sb.AppendLine("  ifnull ( max( T_KAKUTEIRECORD.APPLY_TIMES ) , 0 ) as APPLY_TIMES ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KAKUTEIRECORD ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("  T_SHINSEIINFO ")
            sb.AppendLine("ON ")
            sb.AppendLine("      T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID ")
            sb.AppendLine("  AND T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("  T_STATE_MANAGE ")
            sb.AppendLine("ON ")
            sb.AppendLine("    T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sb.AppendLine("WHERE")
            sb.AppendLine("      T_STATE_MANAGE.TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine("  AND T_STATE_MANAGE.SERIAL_NUMBER = '" & pIntSchoolSerialNo & "' ")
            strSql = sb.ToString
        Catch ex As Exception
            Throw ex
        End Try
        Return strSql
    End Function

    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_KAKUTEIRECORD...
    ''' </summary>
    ''' <param name="iSeq">取得したシリアル番号</param>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKakuteiRecord(iSeq As Integer, strCerId As String, iSerialNo As Integer, iApplyTimes As Integer) As String
        ' Writes one decision record with the SEQ given by the caller, DELETE_FLG 0, DECIDE_KUBUN
        ' and APPLY_KUBUN both "09", and DECIDE_FLAG "1". It stores both the application serial
        ' and the apply count, the pair that createSQL_KakuteiRecordHenkouKoufuGet joins back on.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KAKUTEIRECORD")
            sb.AppendLine("(")
            sb.AppendLine("   SEQ ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , DECIDE_KUBUN ")


            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")

            sb.AppendLine(" , APPLY_KUBUN ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")

            sb.AppendLine(" , DECIDE_FLAG ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("    " & iSeq)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" , 0 ")
            sb.AppendLine(" , '09' ")

            sb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(strCerId) & "' ")
            sb.AppendLine(" ,  " & iSerialNo)

            sb.AppendLine(" , '09' ")
            sb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine(" ,  " & iApplyTimes)

            sb.AppendLine(" , '1' ")

            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_KAKUTEIRECORD...
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerial">シリアル番号</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKakuteiRecord(strCerId As String, iSerial As Integer) As String
        ' Removes the decision records of one certification ID and serial for this school, course
        ' and year. The loop then writes a new record with a new SEQ, so repeated confirmations
        ' replace these records instead of adding more.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KAKUTEIRECORD")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("         (CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCerId) & "') ")
            sb.AppendLine("     AND (SERIAL_NUMBER = " & iSerial & ")")
            sb.AppendLine("     AND (SCHOOL_SYU = '" & clsDefine._strSchoolShu & "') ")
            sb.AppendLine("     AND (SCHOOL_ID = '" & clsDefine._strSchoolCode & "') ")
            sb.AppendLine("     AND (COURSE = '" & clsDefine._strSchoolCource & "') ")
            sb.AppendLine("     AND (TARGET_YEAR = '" & clsDefine._intShoriNendo.ToString & "') ")
            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' SQL文の組み立て：T_KOUFUINFO
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectKoufuInfo(iApplyTimes As Integer) As String
        ' Selects the grant rows of this school, course and year for one apply count. APPLY_TIMES
        ' is compared as a number, so an apply count of 0 matches only rows stored with 0.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            'SELECT
            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KOUFUINFO.* ")
            'T_KOUFUINFO
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KOUFUINFO")

            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            '都道府県コードのチェック
            sb.AppendLine("    (T_KOUFUINFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            '県コード
            sb.AppendLine("    AND (T_KOUFUINFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            '学校コードのチェック
            sb.AppendLine("    AND (T_KOUFUINFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            'コースのチェック
            sb.AppendLine("    AND (T_KOUFUINFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            '対象年度のチェック
            sb.AppendLine("    AND (T_KOUFUINFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            ' 申請回数のチェック
            sb.AppendLine("    AND (T_KOUFUINFO.APPLY_TIMES = " & iApplyTimes & ")")
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_KOUFUINFO...
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKoufuInfo(drData As DataRow, iApplyTimes As Integer) As String
        ' Writes the grant row with STATUS "1" and the KIKAN_START to KIKAN_END period from
        ' funcStartDay and funcEndDay of the processing year. The application number, day, student
        ' count and amounts come from the DataSet row. The school keys come from clsDefine, not
        ' from the row.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KOUFUINFO")
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , APPLY_BUNSYO_NO ")
            sb.AppendLine(" , STATUS ")
            sb.AppendLine(" , APPLY_DAY ")
            sb.AppendLine(" , KIKAN_START ")
            sb.AppendLine(" , KIKAN_END ")
            sb.AppendLine(" , TARGET_STUDENT_CNT ")
            sb.AppendLine(" , APPLY_KINGAKU ")
            sb.AppendLine(" , DECIDE_KINGAKU ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine(" ,  " & iApplyTimes)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" , 0 ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(drData("APPLY_BUNSYO_NO").ToString) & "' ")
            sb.AppendLine(" , '1' ")
            ' After the import's CType, APPLY_DAY holds a Date, and Format renders it as
            ' yyyy/MM/dd before the conversion.
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(Format(drData("APPLY_DAY"), "yyyy/MM/dd")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)))
            sb.AppendLine(" ,  " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("TARGET_STUDENT_CNT")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function


    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_KOUFUINFO...
    ''' </summary>
    ''' <param name="drData">T_KOUFUINFOより取得する行</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKoufuInfo(drData As DataRow, iApplyTimes As Integer) As String
        ' Deletes the grant row for this school, course, year and apply count, so the insert at
        ' the end of dataInsert replaces it.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KOUFUINFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function
    ''' <summary>
    ''' SQL文の組み立て：T_KANENDO_SIKYU_INFO
    ''' </summary>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_SelectKanendoSikyuInfo(iApplyTimes As Integer) As String
        ' Past-year payment rows are selected by the same keys as the grant rows: school, course,
        ' year and apply count.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            'SELECT
            sb.AppendLine("SELECT ")
            sb.AppendLine("  T_KANENDO_SIKYU_INFO.* ")
            'T_KANENDO_SIKYU_INFO
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_KANENDO_SIKYU_INFO")

            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            '都道府県コードのチェック
            sb.AppendLine("    (T_KANENDO_SIKYU_INFO.TDFK_ID = '" & clsDefine._strTDFKCode & "') ")
            '県コード
            sb.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_SYU = '" & clsDefine._strSchoolShu & "')")
            '学校コードのチェック
            sb.AppendLine("    AND (T_KANENDO_SIKYU_INFO.SCHOOL_ID = '" & clsDefine._strSchoolCode & "')")
            'コースのチェック
            sb.AppendLine("    AND (T_KANENDO_SIKYU_INFO.COURSE = '" & clsDefine._strSchoolCource & "')")
            '対象年度のチェック
            sb.AppendLine("    AND (T_KANENDO_SIKYU_INFO.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')")
            ' 申請回数のチェック
            sb.AppendLine("    AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = " & iApplyTimes & ")")
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' INSERT文の組み立て：INSERT INTO T_KANENDO_SIKYU_INFO...
    ''' </summary>
    ''' <returns>SQL文</returns>
    Private Function CreateSQL_InsertKanendoSikyuInfo(drData As DataRow, iApplyTimes As Integer) As String
        ' Writes the past-year row with its two amounts and BIKOU taken from the DataSet row. The
        ' school keys, year and apply count come from clsDefine and the argument.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("INSERT INTO ")
            sb.AppendLine("  T_KANENDO_SIKYU_INFO")
            sb.AppendLine("(")
            sb.AppendLine("   TDFK_ID ")
            sb.AppendLine(" , SCHOOL_SYU ")
            sb.AppendLine(" , SCHOOL_ID ")
            sb.AppendLine(" , COURSE ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , APPLY_TIMES ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , APPLY_KINGAKU ")
            sb.AppendLine(" , DECIDE_KINGAKU ")
            sb.AppendLine(" , BIKOU ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            sb.AppendLine("   '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine(" , '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine(" , '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine(" ,  " & iApplyTimes)
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,      datetime('now' , 'localtime') ")
            sb.AppendLine(" , '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" , 0 ")
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("APPLY_KINGAKU")))
            sb.AppendLine(" ,  " & clsCommon.funcCnvToDBData(drData("DECIDE_KINGAKU")))
            sb.AppendLine(" , '" & clsDBCommon.RpKg(drData("BIKOU").ToString) & "' ")
            sb.AppendLine(" ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

    ''' <summary>
    ''' DELETE文の組み立て：DELETE FROM T_KANENDO_SIKYU_INFO...
    ''' </summary>
    ''' <param name="drData">T_KANENDO_SIKYU_INFOより取得する行</param>
    ''' <param name="iApplyTimes">申請回数</param>
    ''' <returns>SQL文</returns>
    Private Function createSQL_DeleteKanendoSikyuInfo(drData As DataRow, iApplyTimes As Integer) As String
        ' Deletes the past-year row for this school, course, year and apply count, ahead of the
        ' matching insert in dataInsert.
        Dim strSql As String

        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE FROM ")
            sb.AppendLine("  T_KANENDO_SIKYU_INFO")
            sb.AppendLine("WHERE ")
            sb.AppendLine("  ( ")
            sb.AppendLine("     TDFK_ID = '" & clsDefine._strTDFKCode & "' ")
            sb.AppendLine("     AND SCHOOL_SYU = '" & clsDefine._strSchoolShu & "' ")
            sb.AppendLine("     AND SCHOOL_ID = '" & clsDefine._strSchoolCode & "' ")
            sb.AppendLine("     AND COURSE = '" & clsDefine._strSchoolCource & "' ")
            sb.AppendLine("     AND TARGET_YEAR = '" & clsDefine._intShoriNendo & "' ")
            sb.AppendLine("     AND APPLY_TIMES = " & iApplyTimes)
            sb.AppendLine("  ) ")

            strSql = sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return strSql
    End Function

#End Region

#Region " 列挙体 "
    ''' <summary>
    ''' The members count up from 0 in this order.
    ''' </summary>
    Private Enum enDispMode
        ''' <summary>
        ''' The values are kept in the Integer field g_iDispMode and compared in dispParts, in
        ''' dataSearch and in the base-row SQL builder. eDefault is also the Optional default of
        ''' dispParts.
        ''' </summary>
        eDefault
        eCsvIn
        eDecide
        eDisp
    End Enum
    ''' <summary>
    ''' dataInsert returns these values as Integer, and btnDecide compares them one by one. Values
    ''' without a matching branch there produce no message.
    ''' </summary>
    Private Enum enEndCode As Integer
        eNormal     '0:データ登録正常終了
        eAbnormal   '1:データ登録異常終了
        eCancel     '2:データ登録をキャンセル
        eDataNone   '3:データなし
        eCsvDataError '4:CSVデータに誤りあり
    End Enum
#End Region

End Class
