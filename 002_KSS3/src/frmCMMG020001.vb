' Lists school databases and lets the user either copy selected ones into a timestamped backup
' folder or make masked copies of database files found on disk. Two radio buttons switch the form
' between two modes. In backup mode, DataSearch fills the grid from a join query against MASTER.db
' plus one fixed MASTER.db row, and btnBackUp_Click copies the checked rows' files. In masking
' mode, FileSearch scans the database folder, its BackUp folder and the SysBackUp subfolders, and
' btnMasking_Click copies each checked file under a new mask timestamp folder and passes it to
' clsDBMaskCommon.dbMask. Both action handlers read only grid cells, so the columns each search
' fills are what the matching handler relies on.
Option Explicit On

Imports System.Text

Public Class frmCMMG020001

    'フォーム名称
    Private Const FRM_ID As String = "frmCMMG020001"
    ''' <summary>
    ''' Shown as the title label text by subInit and embedded in every trace log line this form
    ''' writes.
    ''' </summary>
    Private Const FRM_NAME As String = "バックアップ"

    '固定文字列
    Private Const C_CATEGORY_NAME_COURSE As String = "課程"  'Categoryテーブルの課程
    Private Const C_CATEGORY_NAME_SCHOOL_SYU As String = "学校種別"  'Categoryテーブルの学校種別

    ''' <summary>
    ''' Path of the MASTER.db file under the configured DB folder. DataSearch opens it, and the
    ''' backup handler also reaches it through the fixed first grid row.
    ''' </summary>
    Private g_DBFile = IO.Path.Combine(clsDefine._strConfDbFolder, "MASTER.db")
    ''' <summary>
    ''' Replaced with a new DataSet on every DataSearch call, so rows from an earlier search never
    ''' carry over into the next fill.
    ''' </summary>
    Private g_dstData As DataSet    'DB読込用データセット
    ''' <summary>
    ''' Becomes True only at the end of subInit. Until then the radio CheckedChanged handlers skip
    ''' clearing inputs, because subInit checks rdoBackUp before cmbTrgFolder has any items, and
    ''' setting SelectedIndex = 1 on an empty combo would throw.
    ''' </summary>
    Private g_dspInit = False  '画面初初期化済フラグ
    ''' <summary>
    ''' Being False, switching the radio mode after start-up only empties the grid; the user must
    ''' press the search button to fill it again.
    ''' </summary>
    Private Const BLN_RDO_CHG_SEARCH As Boolean = False
    ''' <summary>
    ''' Being True, switching the mode after start-up resets the code, name, course and folder
    ''' filters to the same values btnClear_Click uses.
    ''' </summary>
    Private Const BLN_RDO_CHG_CLR As Boolean = True

    ''' <summary>
    ''' [バックアップ]フォーム初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmCMMG020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' subInit must finish before DataSearch, because CreateSQL_SchoolSelect reads
        ' cmbSchoolCourse.Tag, and that Tag is filled only during subInit.
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '画面初期化
            Call subInit()

            'Dgv初期化 + 検索実行
            dgvSchoolList.Rows.Clear()
            ' subInit always leaves rdoBackUp checked, so the first grid fill is always the
            ' database list and never the file scan.
            Call DataSearch()

        Catch ex As Exception
            ' Exceptions that subInit or DataSearch rethrow end up here, so a start-up failure is
            ' reported without stopping the form from loading.
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [検索]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(sender As System.Object, e As System.EventArgs) Handles btnSearch.Click
        ' Validation runs before the grid is cleared, so a rejected search leaves the previous
        ' result list on screen.
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '入力チェック
            If Me.DataCheck() = False Then
                ' Exit Sub inside Try still runs Finally, so subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE) is called although
                ' subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW) was not.
                Exit Sub
            End If

            '進捗開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'Dgv初期化 + 検索実行
            dgvSchoolList.Rows.Clear()
            ' Only the search for the currently checked mode runs. Each search fills a different
            ' set of columns, and those columns are the ones the matching action button later
            ' reads.
            If rdoBackUp.Checked Then
                Call DataSearch()
            End If

            If rdoMasking.Checked Then
                Call FileSearch()
            End If

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '進捗終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [クリア]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(sender As System.Object, e As System.EventArgs) Handles btnClear.Click
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            'フォームコントロール初期化
            txtSchoolCode.Clear()
            txtSchoolName.Clear()
            cmbSchoolCourse.SelectedIndex = 0
            ' Index 1 is the DB folder entry; subInit fills the combo Tag so that index i maps to
            ' folder ID i.
            cmbTrgFolder.SelectedIndex = 1

            'Dgvクリア
            dgvSchoolList.Rows.Clear()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [バックアップ]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackUp.Click
        'フラグ
        Dim blnSelect As Boolean = False
        ' blnError is set when any checked row's file is missing; blnSelect is set when at least
        ' one row was checked. Together they choose which message is shown after the loop.
        Dim blnError As Boolean = False

        '単語
        Dim strExt As String = ""
        Dim strSourceFile As String = ""
        Dim strDropFile As String = ""
        Dim strFilePath As String = ""
        Dim strFile As String = ""
        ' Subfolder of the configured DB folder. FileSearch scans the same name as folder ID 2, so
        ' copies made here show up later in masking mode.
        Dim strBackupFolder As String = "BackUp"
        Dim strTargetBackUpPath As String = ""

        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '確認メッセージボックス
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), _
                                            MessageBoxIcon.Question, _
                                            MessageBoxButtons.OKCancel, _
                                            MessageBoxDefaultButton.Button2)) <> Windows.Forms.DialogResult.OK Then
                ' Cancelling also goes through Finally, including subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE).
                Exit Sub
            End If

            '進捗開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'バックアップフォルダパス取得
            strTargetBackUpPath = IO.Path.Combine(clsDefine._strConfDbFolder, strBackupFolder)

            'フォルダの存在しない場合、バックアップフォルダを作成する。
            If IO.Directory.Exists(strTargetBackUpPath) = False Then
                IO.Directory.CreateDirectory(strTargetBackUpPath)
            End If

            'バックアップ
            For Each row As DataGridViewRow In dgvSchoolList.Rows
                ' Grid cells hold Object values, so this compares loosely. Rows that DataSearch
                ' added start with False, and rows the user ticked read True.
                If row.Cells("CHECK_BOX").Value = True Then
                    blnSelect = True
                    ' In backup mode every row comes from DataSearch, including the fixed
                    ' MASTER.db row, so the file name is always taken relative to the configured
                    ' DB folder.
                    strDropFile = CType(row.Cells("DATABASE_NAME").Value, String)
                    strSourceFile = IO.Path.Combine(clsDefine._strConfDbFolder, strDropFile)
                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]バックアップ元DBファイルパス：" & strSourceFile)
                    'DBファイル存在チェック
                    If IO.File.Exists(strSourceFile) Then

                        ' Worked example: DATABASE_NAME "S1.db" gives strExt ".db". The new name
                        ' is "S1" plus the current time in _yyyyMMdd_HHmmss form plus ".db".
                        strExt = IO.Path.GetExtension(strDropFile)
                        strFile = strDropFile.Replace(strExt, "") & DateTime.Now.ToString("_yyyyMMdd_HHmmss") & strExt
                        strFilePath = IO.Path.Combine(strTargetBackUpPath, strFile)
                        ' File.Copy is called without the overwrite flag. If a copy of the same
                        ' file already exists for the same second, it throws, and control jumps to
                        ' the Catch with earlier rows already copied.
                        IO.File.Copy(strSourceFile, strFilePath)
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "[" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name & "]バックアップ先DBファイルパス：" & strFilePath)
                        ' Colour code 1 marks a copied row, and code 2 below marks a row whose
                        ' source file was missing; btnMasking_Click uses the same codes plus 3 for
                        ' warnings.
                        Call clsCommon.dgvChangeRowsColor(dgvSchoolList, row.Index, 1)
                    Else
                        ' A missing file does not stop the loop. The remaining checked rows are
                        ' still copied, and the warning is shown once after the loop.
                        blnError = True
                        Call clsCommon.dgvChangeRowsColor(dgvSchoolList, row.Index, 2)
                    End If
                End If
            Next

            ' A missing file outranks success, so a mixed run shows only MSG_006 and leaves the
            ' checkboxes as they were.
            If blnError Then
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), _
                                                     MessageBoxIcon.Warning, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
            ElseIf blnSelect Then

                ' The backup folder path is passed into the message, and all rows are unchecked
                ' only after a run with no missing files.
                Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", strTargetBackUpPath, "", ""), _
                                                         MessageBoxIcon.Information, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                'チェックボックス初期化
                chkAll.Checked = False
                ' Setting Checked to False raises no CheckedChanged event when chkAll was already
                ' False, so the handler is called directly to make sure every row's checkbox is
                ' cleared.
                chkAll_CheckedChanged(sender, e)
            Else
                ' Reached only when no row was checked; nothing has been copied in that case.
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), _
                                                     MessageBoxIcon.Warning, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            ' Any exception, including a failed copy, shows MSG_004 first and then goes through
            ' the common exception routine.
            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), _
                                                 MessageBoxIcon.Warning, _
                                                 MessageBoxButtons.OK, _
                                                 MessageBoxDefaultButton.Button1)
            Call clsCommon.subException(Me, ex)

        Finally
            '進捗終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [閉じる]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '閉じる
            Me.Close()

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [すべてにチェック]チェックボックス値変更イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            'チェック付与
            For Each row As DataGridViewRow In dgvSchoolList.Rows
                ' Copies the header checkbox state onto every grid row. The backup and masking
                ' handlers also call this directly after a successful run.
                row.Cells("CHECK_BOX").Value = chkAll.Checked
            Next

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' [マスキング処理]ボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnMasking_Click(sender As System.Object, e As System.EventArgs) Handles btnMasking.Click

        '数量
        Dim intTrgFiles As Integer
        ' Counters for one masking run: intTrgFiles is the number of checked rows, and
        ' intProcFiles is the 1-based position of the row being processed. Each processed row adds
        ' one to exactly one of success, warning or error.
        Dim intProcFiles As Integer = 0
        Dim intSuccess As Integer = 0
        Dim intWarning As Integer = 0
        Dim intError As Integer = 0

        '単語
        Dim strTmp As String = String.Empty

        '通常パス
        Dim strLogFolder As String
        Dim strLogPath As String

        '単語(パスやファイル関連)
        Dim strTrgFolderId As String
        Dim strTrgFolder As String
        Dim strOrgDbPath As String
        Dim strTmpFolder As String
        Dim strOrgDbFileName As String
        Dim strOrgDbType As String
        Dim strTrgDbFile As String
        Dim strTrgDbTmpFile As String
        Dim intMaskRtn As Integer
        Dim strMaskDbFileName As String

        'DtRow
        Dim drRow As DataGridViewRow

        'Boolean
        Dim blnError As Boolean
        Dim blnWarning As Boolean

        ' This whole run works on copies placed under a new timestamped folder; the source paths
        ' are only read.
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '確認メッセージボックス
            If (clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "", "", ""), _
                                            MessageBoxIcon.Question, _
                                            MessageBoxButtons.OKCancel, _
                                            MessageBoxDefaultButton.Button2)) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '進捗開始
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'マスキング処理：スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]【マスキング処理】：開始")

            'マスキング通常パス
            strLogFolder = IO.Path.Combine(clsDefine._strConfDbFolder, "mask")
            ' Each run gets its own subfolder under mask named by the current time to the second,
            ' and every copy and mask.log for that run goes inside it.
            strTmpFolder = IO.Path.Combine(strLogFolder, Now.ToString("yyyyMMdd_HHmmss"))
            strLogPath = IO.Path.Combine(strTmpFolder, "mask.log")

            'マスキング件数のクリア
            intTrgFiles = 0
            intProcFiles = 0
            strTmp = String.Empty
            intSuccess = 0
            intWarning = 0
            intError = 0

            '処理総ファイル数をカウント
            For Each drRow In dgvSchoolList.Rows
                ' First pass only counts checked rows, so the progress log can show [n/total]
                ' before any file is processed.
                If drRow.Cells("CHECK_BOX").Value = True Then
                    intTrgFiles = intTrgFiles + 1
                End If
            Next

            '処理対象件数が１件以上の場合
            If intTrgFiles > 0 Then
                'マスキング処理実施

                For Each drRow In dgvSchoolList.Rows
                    '初期化
                    blnError = False
                    ' Flags are reset for every row, so one row's warning or error never carries
                    ' into the next row's result.
                    blnWarning = False

                    If drRow.Cells("CHECK_BOX").Value = True Then
                        '処理ファイル件数のカウントアップ
                        intProcFiles = intProcFiles + 1
                        ' Each file's block in mask.log is framed by a separator line here and
                        ' another after its end line.
                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, "----------------------------------------------------------------------------------------------------")
                        strTmp = "バックアップ（個人情報削除）：開始[" & intProcFiles.ToString & "/" & intTrgFiles & "]"
                        'ログ出力
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)

                        'パス・DBファイル名取得
                        strTrgFolderId = CStr(drRow.Cells("TRG_FOLDER_ID").Value)
                        ' FOLDER_PATH was stored by FileSearch through clsDBMaskCommon.ConvFolder,
                        ' so it is passed through DeConvFolder before being joined with the file
                        ' name.
                        strTrgFolder = clsDBMaskCommon.DeConvFolder(CStr(drRow.Cells("FOLDER_PATH").Value))
                        strOrgDbFileName = CStr(drRow.Cells("DATABASE_NAME").Value)
                        strOrgDbType = CStr(drRow.Cells("DB_TYPE").Value)

                        'ファイルパス取得
                        strOrgDbPath = IO.Path.Combine(strTrgFolder, strOrgDbFileName)

                        'ログ出力
                        strTmp = "対象ファイル：" & strOrgDbPath
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)

                        'ファイルを確認する。
                        If IO.File.Exists(strOrgDbPath) Then
                            'ファイルが存在する場合

                            '処理フォルダ
                            strTrgDbFile = strTmpFolder
                            ' TRG_FOLDER_ID is held as text and compared loosely with numbers.
                            ' Worked example: ID 3 with source folder SysBackUp\X gives the copy
                            ' folder mask\timestamp\SysBackUp\X; ID 2 gives mask\timestamp\BackUp;
                            ' ID 1 gives the run folder itself.
                            If strTrgFolderId = 1 Then
                                'DB格納先フォルダ
                                strTrgDbFile = strTmpFolder
                            ElseIf strTrgFolderId = 2 Then
                                'バックアップフォルダ

                                strTrgDbFile = IO.Path.Combine(strTrgDbFile, "BackUp")
                            ElseIf strTrgFolderId = 3 Then
                                '自動バックアップフォルダ()

                                strTrgDbFile = IO.Path.Combine(strTrgDbFile, "SysBackUp", IO.Path.GetFileName(strTrgFolder))
                            End If

                            '初期ファイルをコピーするため、フォルダを作成する。
                            If clsDBMaskCommon.makeFolder(strTrgDbFile) Then

                                'コピー処理
                                strTrgDbTmpFile = IO.Path.Combine(strTrgDbFile, strOrgDbFileName)
                                ' Masking always works on the copy at strTrgDbTmpFile, never on
                                ' strOrgDbPath.
                                If clsDBMaskCommon.dbFileCopy(strOrgDbPath, strTrgDbTmpFile) Then
                                    'コピー先DBに対して、個人情報の項目をマスキングする。

                                    'マスキング処理実行
                                    intMaskRtn = clsDBMaskCommon.dbMask(CInt(strOrgDbType), strTrgDbTmpFile, strLogPath)

                                    ' dbMask result codes as this code treats them: 0 means
                                    ' success, 1 means warning, any other value means error.
                                    If intMaskRtn <> 0 Then
                                        '成功以外の場合
                                        If intMaskRtn = 1 Then
                                            '警告の場合
                                            blnWarning = True
                                        Else
                                            blnError = True
                                        End If
                                    End If

                                    ' Only results 0 and 1 keep the copy and rename it; for any
                                    ' other value the copy is deleted in the Else branch below.
                                    If intMaskRtn = 0 _
                                        OrElse intMaskRtn = 1 Then
                                        'マスキング成功or警告の場合

                                        'ファイルリネーム
                                        strMaskDbFileName = clsDBMaskCommon.getMaskDbRename(strTrgDbTmpFile)
                                        ' A failed rename downgrades the row to a warning, and the
                                        ' log line names the copy under its unrenamed path.
                                        If clsDBMaskCommon.dbFileRename(strTrgDbTmpFile, strMaskDbFileName) Then
                                            '成功の場合
                                            strTmp = "【成功】該当ファイルは、個人情報の削除に成功しました。（" & strMaskDbFileName & "）"
                                        Else
                                            'リネームに失敗の場合
                                            blnWarning = True
                                            ' blnWarning may already be True from dbMask returning
                                            ' 1; both cases end in the same warning count.
                                            strTmp = "【警告】該当ファイルは、個人情報の削除に成功しましたが、ファイル名の変更に失敗しました。" & "（" & strTrgDbTmpFile & "）"
                                        End If

                                        'ログ出力
                                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)
                                    Else
                                        'マスキング失敗の場合
                                        If clsDBMaskCommon.delFile(strTrgDbTmpFile) Then
                                            '成功の場合
                                            'ログを出力しない。
                                        Else
                                            '削除失敗の場合

                                            strTmp = "【失敗】個人情報の削除に失敗したファイルの削除に失敗しました。" & _
                                                "該当ファイルは、個人情報が含まれている可能性があるため、手動で削除してください。" & "（" & strTrgDbTmpFile & "）"

                                            'ログ出力
                                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                                            ' blnError was already set by the dbMask result, so
                                            ' whether the delete works changes only the log
                                            ' output, not the row's outcome.
                                            Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)
                                        End If
                                    End If
                                Else
                                    ' A failed copy means dbMask is never called for this row.
                                    blnError = True
                                    strTmp = "【失敗】対象ファイルのコピーに失敗したため、処理を中止しました。" & "（" & strOrgDbPath & "）"
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                                    Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)

                                End If
                            Else
                                'フォルダ作成失敗の場合
                                blnError = True
                                ' Logs the folder path that could not be created; the source file
                                ' is not touched.
                                strTmp = "【失敗】対象ファイルのコピー先フォルダの作成に失敗したため、処理を中止しました。" & "（" & strTrgDbFile & "）"
                                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                                Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)
                            End If
                        Else
                            ' The file was listed by FileSearch but is gone now; the row counts as
                            ' an error and the loop moves on.
                            blnError = True
                            strTmp = "【失敗】対象ファイルが存在しないため、処理を中止しました。" & "（" & strOrgDbPath & "）"
                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                            Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)

                        End If

                        '処理ファイルの結果判定
                        If blnError Then
                            '失敗の場合
                            intError = intError + 1
                            ' Error outranks warning, so a row with both flags set is counted and
                            ' coloured only as an error (code 2, warning 3, success 1).
                            Call clsCommon.dgvChangeRowsColor(dgvSchoolList, drRow.Index, 2)
                        ElseIf blnWarning Then
                            '警告の場合
                            intWarning = intWarning + 1
                            Call clsCommon.dgvChangeRowsColor(dgvSchoolList, drRow.Index, 3)
                        Else
                            '成功の場合
                            intSuccess = intSuccess + 1
                            Call clsCommon.dgvChangeRowsColor(dgvSchoolList, drRow.Index, 1)
                        End If

                        ' strTmp is reused for every log line; from here it holds the end marker
                        ' for this row.
                        strTmp = "バックアップ（個人情報削除）：終了[" & intProcFiles.ToString & "/" & intTrgFiles & "]"
                        'ログ出力
                        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)
                        Call clsDBMaskCommon.WriteMaskLog(strLogPath, "----------------------------------------------------------------------------------------------------")
                    End If
                Next

                ' Any error shows MSG_011 with the run folder and log name. Warnings alone still
                ' get the MSG_008 information message.
                If intError > 0 Then
                    'エラーが発生している場合
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", strTmpFolder, "mask.log", ""), _
                                                    MessageBoxIcon.Warning, _
                                                    MessageBoxButtons.OK, _
                                                    MessageBoxDefaultButton.Button1)
                Else
                    ' Same folder and log file name as the error branch, so the user is pointed to
                    ' the same mask.log either way.
                    Call clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", strTmpFolder, "mask.log", ""), _
                                                         MessageBoxIcon.Information, _
                                                         MessageBoxButtons.OK, _
                                                         MessageBoxDefaultButton.Button1)
                    'チェックボックス初期化
                    chkAll.Checked = False
                    ' Called directly because setting Checked to False raises no event when chkAll
                    ' is already unchecked.
                    chkAll_CheckedChanged(sender, e)
                End If

                '処理ファイルの結果ログを出力
                strTmp = "【バックアップ（個人情報削除）処理結果】対象ファイル：" & intTrgFiles.ToString _
                            & "ファイル（成功：" & intSuccess.ToString _
                            & "ファイル、警告：" & intWarning.ToString _
                            & "ファイル、失敗：" & intError.ToString _
                            & "ファイル）"
                'ログ出力
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & strTmp)
                ' The summary is written into mask.log before the cleanFolder call below, so it
                ' comes after every per-file line.
                Call clsDBMaskCommon.WriteMaskLog(strLogPath, strTmp)

                ' Runs only when at least one row failed, and only after the result message and
                ' summary log.
                If intError > 0 Then
                    'エラーが発生している場合
                    'フォルダクリーン
                    Call clsDBMaskCommon.cleanFolder(strTmpFolder)
                End If

            Else
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), _
                                                     MessageBoxIcon.Exclamation, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
            End If

            'マスキング処理：終了
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]【マスキング処理】：" _
                        & "終了")
        Catch ex As Exception
            Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), _
                                                 MessageBoxIcon.Warning, _
                                                 MessageBoxButtons.OK, _
                                                 MessageBoxDefaultButton.Button1)
            Call clsCommon.subException(Me, ex)

        Finally
            '進捗終了
            Call clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' rdoBackUp選択イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoBackUp_CheckedChanged(sender As System.Object, ByVal e As System.EventArgs) Handles rdoBackUp.CheckedChanged
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' Both radio handlers run on every change, and each acts only when its own button
            ' became checked, so a switch is handled exactly once.
            If rdoBackUp.Checked Then
                'コントロール表示
                Label4.Visible = False
                ' The folder filter combo and its label are hidden here because DataSearch does
                ' not use them.
                cmbTrgFolder.Visible = False

                ' Only this mode's action button is visible, so btnBackUp_Click only ever sees
                ' rows filled by DataSearch.
                btnBackUp.Show()
                btnMasking.Hide()

                '切替時、入力項目をクリア
                If g_dspInit AndAlso BLN_RDO_CHG_CLR Then
                    ' Same resets as btnClear_Click; reached only after subInit has finished, when
                    ' both combos have items.
                    txtSchoolCode.Clear()
                    txtSchoolName.Clear()
                    cmbSchoolCourse.SelectedIndex = 0
                    cmbTrgFolder.SelectedIndex = 1
                End If

                ' Rows are cleared before the column layout changes, so no row from the other mode
                ' stays with columns the new mode's button does not read.
                dgvSchoolList.Rows.Clear()
                SetDgvColumns()

                '初期表示時には実行しない
                If g_dspInit AndAlso BLN_RDO_CHG_SEARCH Then
                    ' With BLN_RDO_CHG_SEARCH False this never runs; the grid stays empty until
                    ' the user searches.
                    Call DataSearch()
                End If
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub

    ''' <summary>
    ''' rdoMasking選択イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoMasking_CheckedChanged(sender As System.Object, ByVal e As System.EventArgs) Handles rdoMasking.CheckedChanged
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            If rdoMasking.Checked Then
                'コントロール表示
                Label4.Visible = True
                ' The folder filter is shown only here because FileSearch is the only search that
                ' reads cmbTrgFolder.
                cmbTrgFolder.Visible = True

                ' Only this mode's action button is visible, so btnMasking_Click only ever sees
                ' rows filled by FileSearch, with TRG_FOLDER_ID, FOLDER_PATH and DB_TYPE set.
                btnMasking.Show()
                btnBackUp.Hide()

                '切替時、入力項目をクリア
                If g_dspInit AndAlso BLN_RDO_CHG_CLR Then
                    ' Resets the inputs as btnClear_Click does; gated by g_dspInit for the same
                    ' reason as in the backup handler.
                    txtSchoolCode.Clear()
                    txtSchoolName.Clear()
                    cmbSchoolCourse.SelectedIndex = 0
                    cmbTrgFolder.SelectedIndex = 1
                End If

                dgvSchoolList.Rows.Clear()
                SetDgvColumns()

                '初期表示時には実行しない
                If g_dspInit AndAlso BLN_RDO_CHG_SEARCH Then
                    ' Disabled by BLN_RDO_CHG_SEARCH, so the file scan never starts just from
                    ' switching mode.
                    Call FileSearch()
                End If
            End If
        Catch ex As Exception
            Call clsCommon.subException(Me, ex)

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub

    ''' <summary>
    ''' [初期化]処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        Try
            '開始ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            'フォームコントロール初期化
            Call clsCommon.sysInitialize(Me)
            ' The grid must be set up by DataGridViewInit before rdoBackUp is checked, because
            ' that check can raise rdoBackUp_CheckedChanged, which calls SetDgvColumns and looks
            ' up columns by name.
            lblSystemTitle.Text = FRM_NAME

            '画面最大化
            Me.WindowState = FormWindowState.Maximized

            'Dgv初期化
            Call DataGridViewInit()

            '画面初期表示時には"バックアップ"を選択
            rdoBackUp.Checked = True

            'コントロール設定
            '処理対象コンボボックス設定
            cmbTrgFolder.DropDownStyle = ComboBoxStyle.DropDownList
            ' Items and Tag entries are appended in pairs, so item index i maps to folder ID i.
            ' Index 0 is the blank entry with value 0, which FileSearch treats as scanning all
            ' three folders. subInit runs once, from Load, so the entries are not added twice.
            Dim arrCourse As New ArrayList
            cmbTrgFolder.Items.Add("") '最初は空
            arrCourse.Add(0)
            cmbTrgFolder.Items.Add("DB格納先フォルダ")
            arrCourse.Add(1)
            cmbTrgFolder.Items.Add("バックアップフォルダ")
            arrCourse.Add(2)
            cmbTrgFolder.Items.Add("自動バックアップフォルダ")
            arrCourse.Add(3)
            cmbTrgFolder.Tag = arrCourse
            ' Index 1 is the DB folder entry, matching the default used when clearing.
            cmbTrgFolder.SelectedIndex = 1

            '学校種・課程等コンボボックス設定
            cmbSchoolCourse.DropDownStyle = ComboBoxStyle.DropDownList
            ' The True argument is passed through to MakeComboCodeMaster. The searches read this
            ' combo's Tag by SelectedIndex, so the Tag must line up with the items that method
            ' creates.
            Call clsCommon.MakeComboCodeMaster(cmbSchoolCourse, C_CATEGORY_NAME_COURSE, True)
            ' Set before g_dspInit becomes True, so the radio handlers can later use index 0
            ' without the combo being empty.
            cmbSchoolCourse.SelectedIndex = 0

            '初期化時処理終了フラグ
            g_dspInit = True

        Catch ex As Exception
            '例外発生
            Throw ex

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' DataGridView初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataGridViewInit()
        ' Called once from subInit; column names such as CHECK_BOX and DATABASE_NAME must exist
        ' after clsCommon.dgvInitialize runs with 1.
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            '初期Dgvクリア
            dgvSchoolList.Rows.Clear()

            'Dgv初期化
            Call clsCommon.dgvInitialize(dgvSchoolList, 1)

            '編集可能
            dgvSchoolList.ReadOnly = False

            '編集不可設定
            For intCnt As Integer = 1 To dgvSchoolList.Columns.Count - 1
                ' The loop starts at index 1, so column 0 keeps the grid-level ReadOnly = False
                ' and is the only column the user can edit.
                dgvSchoolList.Columns(intCnt).ReadOnly = True
            Next

            'チェックボックス位置設定
            dgvSchoolList.Columns("CHECK_BOX").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Catch ex As Exception
            '例外発生
            Throw ex

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データ取得処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DataSearch()
        'Dgv読込位置
        Dim intC As Integer = 1

        'DBアクセス用インスタンス
        Using objDBAccess As New clsDBCommon()

            ' Callers clear the grid first. This method writes by fixed row index starting at 0,
            ' so leftover rows would get overwritten out of order.
            Try
                'スタート
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

                'インスタンスの作成
                g_dstData = New DataSet

                'DB接続
                Call objDBAccess.Open(g_DBFile)

                'DB読み込み
                Call objDBAccess.Fill(CreateSQL_SchoolSelect(), g_dstData, "M_DATABASE_INFO")

                'マスターDBを追加
                Call dgvSchoolList.Rows.Add()
                ' Row 0 is always the MASTER.db entry and carries only the checkbox and file name,
                ' so it can be backed up even though it matches no school record.
                dgvSchoolList.Rows(0).Cells("CHECK_BOX").Value = False
                dgvSchoolList.Rows(0).Cells("DATABASE_NAME").Value = "MASTER.db"

                'DBデータ読込
                For Each datarowItem As DataRow In g_dstData.Tables("M_DATABASE_INFO").Rows
                    'Dgv行を追加
                    Call dgvSchoolList.Rows.Add()

                    'Dgv表示
                    dgvSchoolList.Rows(intC).Cells("CHECK_BOX").Value = False
                    ' intC starts at 1 because row 0 is taken by MASTER.db; each query row fills
                    ' the next grid row in query order.
                    dgvSchoolList.Rows(intC).Cells("SCHOOL_ID").Value = datarowItem("SCHOOL_ID").ToString()
                    ' Codes are turned into display text here; the backup handler needs only
                    ' DATABASE_NAME and CHECK_BOX.
                    dgvSchoolList.Rows(intC).Cells("SCHOOL_SYU").Value = clsCommon.ConvCodeMaster(C_CATEGORY_NAME_SCHOOL_SYU, datarowItem("SCHOOL_SYU").ToString())
                    dgvSchoolList.Rows(intC).Cells("COURSE").Value = clsCommon.ConvCodeMaster(C_CATEGORY_NAME_COURSE, datarowItem("COURSE").ToString())
                    dgvSchoolList.Rows(intC).Cells("SCHOOL_NAME").Value = datarowItem("SCHOOL_NAME").ToString()
                    dgvSchoolList.Rows(intC).Cells("DATABASE_NAME").Value = datarowItem("DATABASE_NAME").ToString()
                    dgvSchoolList.Rows(intC).Cells("TDFK_ID").Value = datarowItem("TDFK_ID").ToString()

                    ' Advances in step with Rows.Add so the index always points at the row just
                    ' added.
                    intC = intC + 1
                Next

            Catch ex As Exception
                '例外発生
                Throw ex

            Finally
                'DB切断
                objDBAccess.Close()

                '終了ログ
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
            End Try
        End Using


    End Sub

    ''' <summary>
    ''' ファイル検索処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FileSearch()
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' A working table gathers every matching file first, so the text filters and sort can
            ' be applied with DataTable.Select before anything reaches the grid.
            Dim dataTable As DataTable = New DataTable

            ' All 12 columns are added without a type and so hold strings. The Rows.Add call below
            ' supplies its 12 values in this same order, so the two lists must change together.
            dataTable.Columns.Add("TRG_FOLDER_ID")     '対象フォルダID
            dataTable.Columns.Add("TRG_FOLDER_NAME")     '対象フォルダ名
            dataTable.Columns.Add("SCHOOL_ID")          '学校コード
            dataTable.Columns.Add("SCHOOL_NAME")        '学校名
            dataTable.Columns.Add("SCHOOL_SYU_ID")          '学校種別ID
            dataTable.Columns.Add("SCHOOL_SYU_NAME")        '学校種別
            dataTable.Columns.Add("COURSE_ID")          '課程ID
            dataTable.Columns.Add("COURSE_NAME")        '課程
            dataTable.Columns.Add("TDFK_ID")            '都道府県ID
            dataTable.Columns.Add("FOLDER_PATH")        'フォルダパス
            dataTable.Columns.Add("DATABASE_NAME")      'データベースファイル名
            dataTable.Columns.Add("DB_TYPE")            'データベースファイルタイプ

            '学校マスタが取得されていない場合、再度取得
            Call clsCommon.setSchoolMaster()

            '[ファイル検索]対象フォルダの設定
            Dim intTrgFolderId As Integer = 1
            Dim strTrgFolderName As String
            Dim strTrgFolder As String

            ' Folder IDs 1 to 3 match the cmbTrgFolder Tag values set in subInit and the IDs
            ' btnMasking_Click uses to choose its copy folder.
            Do While intTrgFolderId <= 3
                strTrgFolderName = String.Empty
                strTrgFolder = String.Empty

                If intTrgFolderId = 1 Then
                    '指定フォルダでDBファイル検索
                    strTrgFolderName = "DB格納先フォルダ"
                    strTrgFolder = clsDefine._strConfDbFolder

                ElseIf intTrgFolderId = 2 Then
                    'バックアップフォルダにてDBファイル検索
                    strTrgFolderName = "バックアップフォルダ"
                    strTrgFolder = IO.Path.Combine(clsDefine._strConfDbFolder, "BackUp")
                ElseIf intTrgFolderId = 3 Then
                    '自動バックアップフォルダにてDBファイル検索
                    strTrgFolderName = "自動バックアップフォルダ"
                    strTrgFolder = IO.Path.Combine(clsDefine._strConfDbFolder, "SysBackUp")
                End If

                ' A Tag value of 0 (the blank entry) scans every folder ID; any other value scans
                ' only the matching one. Example: index 2 has Tag 2, so IDs 1 and 3 jump to
                ' continueWhere and only BackUp is searched.
                If cmbTrgFolder.Tag(cmbTrgFolder.SelectedIndex) <> 0 _
                    AndAlso cmbTrgFolder.Tag(cmbTrgFolder.SelectedIndex) <> intTrgFolderId Then
                    ' The jump skips the folder-end log line as well, so a skipped folder leaves
                    ' no trace in the log.
                    GoTo continueWhere
                End If

                ' A missing folder is logged and skipped rather than treated as an error, so a
                ' first run with no BackUp or SysBackUp folder still lists the main DB folder.
                If String.IsNullOrEmpty(strTrgFolder) = False _
                    AndAlso IO.Directory.Exists(strTrgFolder) Then
                    'DBファイルを格納するフォルダが存在している場合

                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索：開始")

                    Dim strSubFolders() As String

                    ' Only folder ID 3 is searched one level down, in each subfolder of SysBackUp;
                    ' IDs 1 and 2 become a one-element list holding the folder itself.
                    If intTrgFolderId = 3 Then
                        '自動バックアップフォルダの場合

                        'サブフォルダを全部取得する
                        strSubFolders = IO.Directory.GetDirectories(strTrgFolder)
                    Else
                        ReDim strSubFolders(0)
                        strSubFolders(0) = strTrgFolder
                    End If

                    If strSubFolders.Length > 0 Then
                        For i = 0 To strSubFolders.Length - 1
                            'DBファイル検索

                            '初期処理
                            Dim blnSearch As Boolean = False

                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]【" & strTrgFolderName & "】ファイル探索（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）：対象フォルダ（" & strSubFolders(i) & "）：開始")

                            ' Subfolders under SysBackUp are searched only when
                            ' clsDBMaskCommon.isSubFolderInSysBackUpFolder accepts them; others
                            ' are logged as start and end with no file search.
                            If intTrgFolderId = 3 Then
                                '自動バックアップフォルダの場合

                                blnSearch = clsDBMaskCommon.isSubFolderInSysBackUpFolder(strSubFolders(i))
                            Else
                                blnSearch = True
                            End If

                            If blnSearch Then

                                'DBファイル検索
                                Dim strFiles() As String = IO.Directory.GetFiles(strSubFolders(i), "*.db", IO.SearchOption.TopDirectoryOnly)
                                ' Only top-level *.db files in each folder are considered, and
                                ' each one still has to pass isTrgFile for its folder ID.
                                If strFiles.Length > 0 Then

                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）：" _
                                        & "該当" & strFiles.Length.ToString & "ファイル")

                                    Dim strTdfkId As String            '都道府県コード
                                    Dim strSchoolSyuId As String        '学校種別
                                    Dim strSchoolId As String        '学校コード

                                    For j As Integer = 0 To strFiles.Length - 1

                                        If clsDBMaskCommon.isTrgFile(intTrgFolderId, strFiles(j)) Then

                                            Dim strFolder As String = IO.Path.GetDirectoryName(strFiles(j))
                                            Dim strFileName As String = IO.Path.GetFileName(strFiles(j))
                                            ' The prefecture, school type and school ID all come
                                            ' from the file name, so a file's row can be shown
                                            ' even when it has no MASTER.db entry. They then serve
                                            ' as keys for getSchoolInfo.
                                            strTdfkId = clsDBMaskCommon.getTdfkIdFromDbFileName(strFileName)
                                            strSchoolSyuId = clsDBMaskCommon.getSchoolSyuFromDbFileName(strFileName)
                                            strSchoolId = clsDBMaskCommon.getSchoolIdFromDbFileName(strFileName)
                                            '課程情報の取得
                                            Dim strCourse As String = clsCommon.getSchoolInfo(strTdfkId, strSchoolSyuId, strSchoolId, "COURSE")

                                            'データセットの作成
                                            dataTable.Rows.Add(New Object() {intTrgFolderId, strTrgFolderName, strSchoolId _
                                                , clsCommon.getSchoolInfo(strTdfkId, strSchoolSyuId, strSchoolId, "SCHOOL_NAME") _
                                                , strSchoolSyuId, clsCommon.ConvCodeMaster(C_CATEGORY_NAME_SCHOOL_SYU, strSchoolSyuId) _
                                                , strCourse, clsCommon.ConvCodeMaster(C_CATEGORY_NAME_COURSE, strCourse), strTdfkId _
                                                , clsDBMaskCommon.ConvFolder(strFolder), strFileName, 1})

                                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" _
                                                    & "【" & strTrgFolderName & "】ファイル探索（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）" _
                                                    & "：対象ファイル（" & (j + 1).ToString & "/" & strFiles.Length.ToString & "）（" & strFiles(j) & "）：対象")

                                        Else
                                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" _
                                                    & "【" & strTrgFolderName & "】ファイル探索（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）" _
                                                    & "：対象ファイル（" & (j + 1).ToString & "/" & strFiles.Length.ToString & "）（" & strFiles(j) & "）：対象外")
                                        End If
                                    Next

                                Else
                                    '検索件数は０件である場合
                                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索" _
                                        & "（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）" & "：ファイルなし")
                                End If
                            End If

                            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索" _
                                        & "（" & (i + 1).ToString & "/" & strSubFolders.Length.ToString & "）：" _
                                        & "対象フォルダ（" & strSubFolders(i) & "）：終了")
                        Next
                    End If
                Else
                    'DBファイルを格納するフォルダが存在していない場合

                    Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索" _
                        & "：フォルダ未存在（" & strTrgFolder & "）")
                End If

                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & "【" & strTrgFolderName & "】ファイル探索：終了")
' Label target for skipped folder IDs; the counter still advances, so the loop always ends after
' ID 3.
continueWhere:
                intTrgFolderId = intTrgFolderId + 1
            Loop

            'マスキング処理のDB検索を行う

            Dim findCondition As String = String.Empty
            Dim sort As String = String.Empty
            Dim array() As DataRow

            findCondition = String.Empty
            ' Same three filters as CreateSQL_SchoolSelect, applied to the in-memory table: code
            ' is a prefix match, course and name are substring matches. Example: code input 12
            ' gives SCHOOL_ID LIKE '12%'.
            findCondition = "SCHOOL_ID LIKE '" & clsDBCommon.RpKg(Me.txtSchoolCode.Text) & "%' "
            findCondition = findCondition & " AND COURSE_ID LIKE '%" & clsDBCommon.RpKg(Me.cmbSchoolCourse.Tag(Me.cmbSchoolCourse.SelectedIndex)) & "%' "
            findCondition = findCondition & " AND SCHOOL_NAME LIKE '%" & clsDBCommon.RpKg(Me.txtSchoolName.Text) & "%' "
            '対象フォルダ昇順フォルダパス降順、DBファイル名降順でソート
            sort = String.Empty
            ' TRG_FOLDER_ID is a string column, but IDs are single digits, so text order equals
            ' numeric order. For files named with btnBackUp_Click's timestamp suffix, copies of
            ' one database list newest first.
            sort = "TRG_FOLDER_ID ASC,FOLDER_PATH DESC,DATABASE_NAME DESC"

            array = Nothing

            array = dataTable.Select(findCondition, sort)

            Dim intRow As Integer = 0
            ' Scroll bars are switched off while rows are added one by one and restored after the
            ' loop.
            dgvSchoolList.ScrollBars = System.Windows.Forms.ScrollBars.None

            ' Unlike DataSearch, no MASTER.db row is inserted here; grid row index matches the
            ' position in the filtered, sorted array starting at 0.
            For Each row As DataRow In array

                'Dgv行に追加
                dgvSchoolList.Rows.Add()

                'チェックボックス初期化
                dgvSchoolList.Rows(intRow).Cells("CHECK_BOX").Value = False

                'Dgv格納
                dgvSchoolList.Rows(intRow).Cells("TRG_FOLDER_ID").Value = row("TRG_FOLDER_ID").ToString
                dgvSchoolList.Rows(intRow).Cells("TRG_FOLDER_NAME").Value = row("TRG_FOLDER_NAME").ToString
                dgvSchoolList.Rows(intRow).Cells("SCHOOL_ID").Value = row("SCHOOL_ID").ToString
                dgvSchoolList.Rows(intRow).Cells("SCHOOL_SYU").Value = row("SCHOOL_SYU_NAME").ToString
                dgvSchoolList.Rows(intRow).Cells("COURSE").Value = row("COURSE_NAME").ToString
                dgvSchoolList.Rows(intRow).Cells("SCHOOL_NAME").Value = row("SCHOOL_NAME").ToString
                dgvSchoolList.Rows(intRow).Cells("FOLDER_PATH").Value = row("FOLDER_PATH").ToString

                dgvSchoolList.Rows(intRow).Cells("DATABASE_NAME").Value = row("DATABASE_NAME").ToString
                dgvSchoolList.Rows(intRow).Cells("TDFK_ID").Value = row("TDFK_ID").ToString
                dgvSchoolList.Rows(intRow).Cells("DB_TYPE").Value = row("DB_TYPE").ToString
                intRow += 1
            Next
            ' Column 0 is the only editable column left by DataGridViewInit; it is frozen below so
            ' it stays visible during horizontal scrolling.
            dgvSchoolList.ScrollBars = System.Windows.Forms.ScrollBars.Both

            'チェックボックス固定設定
            dgvSchoolList.Columns(0).Frozen = True

            'フォルダパスカラム幅を自動設定に設定
            dgvSchoolList.Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

            ' The working table and result array are only needed for this fill; the grid now holds
            ' its own copies of the string values.
            dataTable = Nothing
            array = Nothing

        Catch ex As Exception
            '例外発生
            Throw ex
        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][バックアップ]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")

        End Try

    End Sub

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    ''' <returns>True：成功　False:失敗</returns>
    ''' <remarks></remarks>
    Private Function DataCheck() As Boolean
        ' Called by btnSearch_Click before any search. A False result stops the search with the
        ' current grid left as it is.
        Try
            'スタート
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            'サイズを超えていませんか？ NG:[4バイト以内です。] [60バイト以内です。]
            If clsCommon.CheckByteCount(txtSchoolCode.Text, 4) = False Then
                ' The field name and limit text are passed into message MSG_005, and checking
                ' stops at the first field that fails.
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "学校コード", "4バイト以内", ""), _
                                                     MessageBoxIcon.Warning, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                Return False
            End If

            ' The name limit is checked only after the code passes, so at most one warning is
            ' shown per click.
            If clsCommon.CheckByteCount(txtSchoolName.Text, 60) = False Then
                Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "学校名称", "60バイト以内", ""), _
                                                     MessageBoxIcon.Warning, _
                                                     MessageBoxButtons.OK, _
                                                     MessageBoxDefaultButton.Button1)
                Return False
            End If

            Return True

        Catch ex As Exception
            ' An exception during validation returns False without any message, so the search is
            ' silently skipped.
            Return False

        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try
    End Function

    ''' <summary>
    ''' [対象]による処理列表示(指示) セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDgvColumns()
        Try
            '開始ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' Only the two folder columns differ between modes; FileSearch fills them, and
            ' DataSearch never sets them.
            If rdoBackUp.Checked Then
                dgvSchoolList.Columns("TRG_FOLDER_NAME").Visible = False
                dgvSchoolList.Columns("FOLDER_PATH").Visible = False
            End If

            If rdoMasking.Checked Then
                dgvSchoolList.Columns("TRG_FOLDER_NAME").Visible = True
                dgvSchoolList.Columns("FOLDER_PATH").Visible = True
            End If

        Catch ex As Exception
            Throw ex
        Finally
            '終了ログ
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmCMMG020001][" & FRM_NAME & "]" & System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 検索用SQL作成 
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateSQL_SchoolSelect() As String
        ' Text filters are built straight into the SQL, each wrapped in clsDBCommon.RpKg, and read
        ' the same controls FileSearch filters on.
        Try
            'SQL作成
            Dim strSQL As StringBuilder = New StringBuilder()

            strSQL.AppendLine("SELECT * ")
            ' M_SCHOOL is joined to M_DATABASE_INFO on prefecture, school type, school ID and
            ' course, while the WHERE clause links M_TDFK, so only schools with a database record
            ' are listed.
            strSQL.AppendLine("FROM M_SCHOOL,M_TDFK ")
            strSQL.AppendLine("INNER JOIN  M_DATABASE_INFO M ")
            strSQL.AppendLine(" ON    M_SCHOOL.TDFK_ID      = M.TDFK_ID     ")     '都道府県コード
            strSQL.AppendLine(" AND   M_SCHOOL.SCHOOL_SYU   = M.SCHOOL_SYU")
            strSQL.AppendLine(" AND   M_SCHOOL.SCHOOL_ID    = M.SCHOOL_ID ")
            strSQL.AppendLine(" AND   M_SCHOOL.COURSE       = M.COURSE ")
            strSQL.AppendLine("WHERE  M_SCHOOL.TDFK_ID      = M_TDFK.TDFK_ID ")
            ' Code is a prefix match and course and name are substring matches, matching
            ' FileSearch. Example: code input 12 gives SCHOOL_ID LIKE '12%'.
            strSQL.AppendLine(" AND M_SCHOOL.SCHOOL_ID      LIKE '" & clsDBCommon.RpKg(txtSchoolCode.Text) & "%' ")
            strSQL.AppendLine(" AND M_SCHOOL.COURSE         LIKE '%" & clsDBCommon.RpKg(cmbSchoolCourse.Tag(cmbSchoolCourse.SelectedIndex)) & "%' ")
            strSQL.AppendLine(" AND M_SCHOOL.SCHOOL_NAME    LIKE '%" & clsDBCommon.RpKg(txtSchoolName.Text) & "%' ")
            ' Rows arrive ordered by school ID, and DataSearch places them in that order after the
            ' fixed MASTER.db row.
            strSQL.AppendLine("ORDER BY M_SCHOOL. SCHOOL_ID ")

            Return strSQL.ToString

        Catch ex As Exception
            '例外発生
            Throw ex
        End Try
    End Function
End Class
