Option Explicit On

Imports System.Text

''' <summary>
''' Restores recipient ledger records for students from a tab-separated import file into the
''' per-school SQLite database, and lists restored records in a grid. Load builds two empty DataSets
''' shaped from the DB schema. The import button finds the newest matching file, and CsvFileInput
''' parses its table sections, checks serial numbers and confirms that every student exists in the
''' DB with status 81; it then leaves the file's rows in g_dstData and the DB rows in g_dstCopy.
''' Decide runs UpdateDB, which in one transaction writes a state row and, for each student,
''' replaces the application row, updates the base row, and deletes and reinserts each child table's
''' rows, then re-reads what it wrote. The shared g_intDispMode sets both which buttons show and
''' which JOIN and WHERE clauses the CreateSQL_Select builders produce, so it must be set before
''' each search. The import also fixes g_intStateSerialNo, g_intModifyNo, g_strInCsvName and
''' g_strCreditFlag, and the confirm and its re-read depend on all four.
''' </summary>
Public Class frmPRMD050001
#Region "Const Area"
    '画面ID
    Private Const FRM_ID As String = "frmPRMD050001"
    '画面名称
    Private Const FRM_NAME As String = "支給情報変更登録"

    ' カテゴリ
    Private Const C_CATEGORY_COURSE As String = "課程"                                          '学校種・課程のカテゴリ
    ''' <summary>
    ''' Code master category used to turn each application row's APPLY_KUBUN into the text of the
    ''' second grid column.
    ''' </summary>
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"                                 '変更届
    ''' <summary>
    ''' Code master category for CERTIFICATE_STATUS. setDataGridView applies it to the value taken
    ''' from g_dstCopy, so after an import the status text reflects the database rather than the
    ''' file.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"                                    'ステータス
    ''' <summary>
    ''' Code master category for CREDIT_FLAG. It is looked up only when the flag is "1", so every
    ''' other flag value shows as an empty cell.
    ''' </summary>
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"                             '単位制フラグのカテゴリ
#End Region

    ''' <summary>表示モード</summary>
    Private Enum enDispMode As Integer
        ''' <summary>
        ''' The modes live in the Integer field g_intDispMode and are passed as Integer to
        ''' DataSearch and to every SQL builder, which compare them against these members.
        ''' setDisplayMode ignores any value outside 0 to 3.
        ''' </summary>
        eDefault = 0                    '初期状態
        ''' <summary>
        ''' In this mode the SELECT builders filter only by a quoted list of IDs and skip the joins
        ''' to the application and state tables. DataSearch also never reads the group and unit
        ''' tables here, so those come only from the file.
        ''' </summary>
        eCsvIn = 1                      'CSV取込み後
        ''' <summary>
        ''' In this mode the queries keep only rows whose state serial equals g_intStateSerialNo.
        ''' That is how the re-read after a confirm shows just the students written from the
        ''' confirmed file.
        ''' </summary>
        eDecide = 2                     '確定後
        ''' <summary>
        ''' In this mode the queries return every application row with STATUS '2' and APPLY_KUBUN
        ''' '11' for the configured prefecture, school, course and year, whatever its state serial.
        ''' </summary>
        eDisp = 3                       '表示後
    End Enum

#Region "Variable Area"
    ''' <summary>
    ''' Holds the file's data after an import and the DB data after Display or Decide; UpdateDB
    ''' writes from it.
    ''' </summary>
    Private g_dstData As System.Data.DataSet                'データセット
    ''' <summary>
    ''' Copy of the last DB read; setDataGridView takes the status column from it.
    ''' </summary>
    Private g_dstCopy As System.Data.DataSet                'データセット
    ''' <summary>
    ''' Shared by the button handlers, setDisplayMode and DataSearch. CsvFileInput and UpdateDB also
    ''' change it, so a handler reads it after those calls return instead of assuming the value it
    ''' set itself.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault  '表示モード
    ''' <summary>
    ''' Read once at Load for the configured school kind and course, with no student condition.
    ''' </summary>
    Private g_drGendoMaster() As System.Data.DataRow        '限度額マスタ
    ''' <summary>
    ''' Path of the per-school database. DataSearch, UpdateDB, the schema reads in InitMakeTable and
    ''' the serial-number check all open this same file.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath             '読込むDBファイルのパス(学校別DB)

    ''' <summary>
    ''' The configured input folder plus "05_変更"; its 99_取込済みCSV subfolder must also exist.
    ''' </summary>
    Private g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更") 'CSV取込モードで読込むCSVファイルのパス
    ''' <summary>
    ''' Set during an import to the bare file name with "_A-13.csv" removed; for example
    ''' "C:\in\ABC_A-13.csv" gives "ABC". On confirm it is written to SHINSEI_CSV_FILE_NAME of the
    ''' new state row.
    ''' </summary>
    Private g_strInCsvName As String = ""                   'CSV取込モードで取込んだCSVファイルのフルパス

    ''' <summary>
    ''' Set only by a CSV import and stays 0 until then. Used by UpdateDB and the eDecide queries.
    ''' </summary>
    Private g_intStateSerialNo As Integer = 0               '現在の状態管理シリアル№
    ''' <summary>
    ''' Taken from MODIFY_TIMES of the first T_STATE_MANAGE row in the imported file. On confirm it
    ''' is written back unchanged into the new state row.
    ''' </summary>
    Private g_intModifyNo As Integer = 0                    '変更№
    ''' <summary>
    ''' "1" only after importing a file whose first base row has credit flag 1.
    ''' </summary>
    Private g_strCreditFlag As String = "0"                 '単位制だったら１、そうでない場合は０
#End Region
    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    ''' <remarks>処理概要(フォームロード)</remarks>
    Private Sub frmPRMD050001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Buttons use g_dstData and g_dstCopy, which are created in InitMakeTable at the end of
        ' Load. If Load throws earlier they stay Nothing and the button handlers fail on Clear.
        Try
            ' Load runs its steps in a fixed order: labels, hidden Decide button, grid setup,
            ' system info, limit master, then the empty datasets. An exception at any step is
            ' shown by subException, and the steps after it do not run.
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]frmPRMD050001_Load：開始")

            'Step1:初期状態の設定
            subInit()

            '表示モードで命令ボタンの可視性を設定
            g_intDispMode = enDispMode.eDefault
            ' Hides the Decide button before anything is loaded.
            setDisplayMode(g_intDispMode)

            'Step2:DataGridViewコントロールの初期化
            dgvInitialize(dgvList, 1)

            'Step3:システム情報の初期化
            sysInitialize(Me)

            'Step4:限度額マスタの取得
            '限度額は学校ではなく個人単位の場合がある関係で条件に生徒№を入れない
            '個人の就園区分に合う設定を使うため
            g_drGendoMaster = funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            ' Every table's columns come from the live DB schema, so the database at
            ' g_strSchoolFile must be reachable when the form loads.
            Call InitMakeTable()

        Catch ex As Exception
            ' 例外が発生した時の処理
            Call subException(Me, ex)

        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]frmPRMD050001_Load：終了")
        End Try
    End Sub


    ''' <summary>
    ''' CSV取込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click

        ' Holds three values in turn: the generated name, then the wildcard pattern built from it,
        ' then the full path of the newest matching file.
        Dim strCsvFileName As String = ""

        ' Every exception in this handler is shown by subException, including those rethrown from
        ' CsvFileInput, setDataSetFromSyoumetsumaeInfo and DataSearch. The Finally block hides the
        ' progress bar on every path, including the early Exit Sub returns.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnCsvIn_Click：開始")

            'プログレスバー初期化
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel leaves the current grid and data as they are.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001"), MessageBoxIcon.Question, vbOKCancel, _
                               MessageBoxDefaultButton.Button2) = vbOK Then

                '画面クリア
                dgvList.Rows.Clear()
                ' Cleared before the folder checks, so any failed import leaves an empty grid and
                ' empty data.
                g_dstData.Clear()

                'Step1:CSV取込みフォルダのチェック
                'フォルダが無かった場合、ユーザーへの通知を行い、本処理を終了
                If funcCheckFolder(g_strCsvInputPath) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If
                ' The processed-files subfolder must exist too; if either folder is missing the
                ' screen returns to default mode without reading a file.
                If funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '検索条件として取込ファイル名から受給申請情報取込ファイル名を取得
                Call funcMakeCSVFileName(strCsvFileName)
                ' Takes the first 15 characters of the generated name and adds "*_A-13.csv" as the
                ' search pattern. For example, "ABCDEFGHIJKLMNOPQR" gives
                ' "ABCDEFGHIJKLMNO*_A-13.csv". A name shorter than 15 characters throws.
                strCsvFileName = strCsvFileName.Substring(0, 15) & "*_A-13.csv"

                '条件に一致するファイルのファイルパスを取得
                'CSV格納フォルダ内に存在する最新のファイルパスを取得
                strCsvFileName = getLatestFilePath(g_strCsvInputPath, strCsvFileName)

                'CSVファイルが存在するか確認
                If System.IO.File.Exists(strCsvFileName) = False Then
                    ' If getLatestFilePath returns an empty string or Nothing, File.Exists is
                    ' False. A search with no match therefore also ends with this warning and the
                    ' default mode.
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_002"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                            MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                'CSV取込処理
                If CsvFileInput(strCsvFileName) = True Then

                    '表示モードでボタンコントロールの表示/非表示を設定
                    g_intDispMode = enDispMode.eCsvIn
                    ' Showing the Decide button here is the only way UpdateDB can be reached, and
                    ' then always against the data just imported.
                    setDisplayMode(g_intDispMode)

                    ' By the time this shows, CsvFileInput has already moved the file out of the
                    ' input folder through funcRemoveFolderCSV.
                    Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_003"), MessageBoxIcon.Information, MessageBoxButtons.OK, _
                                            MessageBoxDefaultButton.Button1)
                Else

                    '表示モードで命令ボタンの可視性を設定
                    g_intDispMode = enDispMode.eDefault
                    ' This reset is needed for the serial-check failure, which returns False while
                    ' g_intDispMode is still eCsvIn. Resetting here hides the Decide button after
                    ' every failed import.
                    setDisplayMode(g_intDispMode)

                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_017"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                     MessageBoxDefaultButton.Button1)
                End If

            End If

        Catch ex As Exception
            ' 例外が発生した時の処理
            Call subException(Me, ex)

        Finally
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnCsvIn_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>処理概要(「表示」ボタン押下時の処理)</remarks>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnDisp_Click：開始")

            'プログレスバー初期化
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel leaves the grid, both datasets and the current mode untouched.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_004"), MessageBoxIcon.Question, vbOKCancel, _
                               MessageBoxDefaultButton.Button2) = vbOK Then
                '画面クリア
                dgvList.Rows.Clear()
                ' Only g_dstData is cleared here. DataSearch replaces g_dstCopy with a copy of the
                ' new results, so the status column matches this search.
                g_dstData.Clear()
                ' Set before the search so the queries use the eDisp filters.
                g_intDispMode = enDispMode.eDisp
                ' Passes the credit flag from the last import this session ("0" before any
                ' import), so group and unit tables are read only after a unit-system import.
                Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, "")
                ' Checks the base table because it is filled only when application rows exist.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    ' In eDisp the application and base queries use the same joins and filters, so
                    ' an empty base table means no application rows either. setDataGridView below
                    ' still runs and leaves the grid empty.
                    Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_005"), MessageBoxIcon.Information, MessageBoxButtons.OK, _
                                          MessageBoxDefaultButton.Button1)
                    '表示モードでボタンコントロールの表示/非表示を設定
                    g_intDispMode = enDispMode.eDefault
                End If
                'データグリッドにデータをセット
                Call setDataGridView()

                '表示モードでボタンコントロールの表示/非表示を設定
                setDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            ' 例外が発生した時の処理
            Call subException(Me, ex)

        Finally
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnDisp_Click：終了")
        End Try

    End Sub


    ''' <summary>
    ''' 確定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        ' UpdateDB adds one to this ByRef counter for each student it writes, so it must start at
        ' 0 for the MSG_016 check to be meaningful.
        Dim intRowsAffected As Integer = 0
        ' Kept so the mode can be restored when UpdateDB reports failure.
        Dim intCurDispMode As Integer = g_intDispMode

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnDecide_Click：開始")

            'プログレスバー初期化
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' Cancel writes nothing and leaves the imported data and the visible Decide button as
            ' they are, so the user can confirm later.
            If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_006"), MessageBoxIcon.Question, vbOKCancel, _
                                 MessageBoxDefaultButton.Button2) = vbOK Then
                'DBアップデート
                If UpdateDB(intRowsAffected) = True Then
                    'データグリッドにデータをセット
                    Call setDataGridView()

                    '表示モードで命令ボタンの可視性を設定
                    Call setDisplayMode(g_intDispMode)
                Else
                    'エラーメッセージ表示
                    Call funcShowMsgErr(GetMessage(FRM_ID, "MSG_009"), MessageBoxIcon.Error, vbOKOnly, _
                                        MessageBoxDefaultButton.Button1)
                    '表示モードで命令ボタンの可視性を設定
                    g_intDispMode = intCurDispMode
                    setDisplayMode(g_intDispMode)
                End If
            End If

        Catch ex As Exception
            ' 例外が発生した時の処理
            Call subException(Me, ex)

        Finally
            Call subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnDecide_Click：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnClose_Click：開始")

        ' Cancel leaves the form open.
        If funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_010"), MessageBoxIcon.Question, vbOKCancel, _
                               MessageBoxDefaultButton.Button2) = vbOK Then
            Me.Close()
        End If

        Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]btnClose_Click：終了")
    End Sub

    ''' <summary>
    ''' 初期設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()
        ' Sets only the window state and the three header labels from the global settings. Any
        ' exception is rethrown to Load, whose handler then skips the remaining Load steps.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]subInit：開始")

            'フォームサイズを最大化する
            Me.WindowState = FormWindowState.Maximized

            'ラベルセット
            lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

        Catch ex As Exception
            ' 例外が発生した時の処理 
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]subInit：終了")
        End Try

    End Sub

    ''' <summary>
    ''' 表示モードでボタンコントロールの表示/非表示を設定します。
    ''' </summary>
    ''' <param name="p_intDispMode"></param>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)
        ' Every mode freezes the same column, so the cases differ only in the Decide button's
        ' visibility. A value outside the enum matches no Case and leaves the button as it was.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDisplayMode：開始")

            ' The Decide button is shown only in eCsvIn. Confirming needs a successful import
            ' first, and the button hides again after a confirm, a display or any failure.
            Select Case p_intDispMode
                Case enDispMode.eDefault
                    btnDecide.Hide()
                    ' Freezing index 3 keeps the first four columns (ID, kind, status, name) in
                    ' place while scrolling sideways. It is set the same way in every mode.
                    dgvList.Columns(3).Frozen = True
                Case enDispMode.eCsvIn
                    btnDecide.Show()
                    dgvList.Columns(3).Frozen = True
                Case enDispMode.eDecide
                    btnDecide.Hide()
                    dgvList.Columns(3).Frozen = True
                Case enDispMode.eDisp
                    btnDecide.Hide()
                    dgvList.Columns(3).Frozen = True
            End Select

        Catch ex As Exception
            ' 例外が発生した時の処理 
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDisplayMode：終了")
        End Try
    End Sub

    ''' <summary>取得したデータをデータグリッドにセットする処理(表示ボタン用)</summary>
    Private Sub setDataGridView()
        '変数定義
        Dim strCertificateID As String = "" '証明書ID
        ' Builds one grid row per T_SHINSEIINFO row in g_dstData. The seven values are added in
        ' the designer's column order, Column1 to Column21.
        Dim strCreditFlag As String = ""    '単位制フラグ

        ' Called after an import, a display and a confirm. It always starts from an empty grid and
        ' uses whatever g_dstData and g_dstCopy hold at that moment, so callers must fill both
        ' first.
        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDataGridView：開始")

            Dim drJksDaityoBase() As System.Data.DataRow
            ' Holds rows of g_dstCopy's base table, not application rows; only its status value is
            ' used, for the third column.
            Dim drSinseiInfo() As System.Data.DataRow
            dgvList.Rows.Clear()

            'グリッドの再描画を中止する
            dgvList.ScrollBars = System.Windows.Forms.ScrollBars.None

            With g_dstData.Tables("T_SHINSEIINFO")
                ' Grid rows follow the order of T_SHINSEIINFO: file order after an import, ID
                ' order after a confirm, and state serial then ID after a display. A student with
                ' two application rows gets two grid rows.
                For i As Integer = 0 To .Rows.Count - 1

                    '証明書IDとシリアル№をキーに件数を取得する
                    strCertificateID = .Rows(i).Item("CERTIFICATION_ID").ToString

                    ' Each ID in T_SHINSEIINFO needs a base row in both g_dstData and g_dstCopy,
                    ' or index (0) throws. After a CSV import g_dstData holds the file and
                    ' g_dstCopy holds the DB rows. So the status column shows the current DB
                    ' status, while name, course, credit flag, kind and remarks come from the
                    ' file. After Display or Decide both datasets hold the same DB rows.
                    drJksDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" + strCertificateID + "'")
                    drSinseiInfo = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" + strCertificateID + "'")
                    ' The credit text is shown only for "1"; any other value leaves the cell
                    ' blank.
                    If drJksDaityoBase(0)("CREDIT_FLAG").ToString() = "1" Then
                        'コードマスタを検索データを取得
                        strCreditFlag = ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drJksDaityoBase(0)("CREDIT_FLAG").ToString())
                    Else
                        strCreditFlag = ""
                    End If
                    'グリッドにセット
                    dgvList.Rows.Add( _
                                     strCertificateID, _
                                     ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, .Rows(i).Item("APPLY_KUBUN").ToString), _
                                     ConvCodeMaster(C_CATEGORY_STATUS, drSinseiInfo(0).Item("CERTIFICATE_STATUS").ToString), _
                                     drJksDaityoBase(0).Item("NAME").ToString, _
                                     ConvCodeMaster(C_CATEGORY_COURSE, drJksDaityoBase(0).Item("COURSE").ToString), _
                                     strCreditFlag, _
                                     .Rows(i).Item("BIKOU").ToString)
                Next
            End With

            '再描画を再開する
            dgvList.ScrollBars = System.Windows.Forms.ScrollBars.Both

        Catch ex As Exception
            ' 例外が発生した時の処理
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDataGridView：終了")
        End Try

    End Sub

    ''' <summary>データテーブルの作成</summary>
    Private Sub InitMakeTable()
        ' Each table's columns and types come from funcGetDBTableSchema on the school DB. The CSV
        ' reader later converts every field to these column types, so the header names in the file
        ' must match these DB column names.
        Dim dtJksDaityoBase As System.Data.DataTable 
        Dim dtSinseiInfo As System.Data.DataTable 
        Dim dtJksDaityoState As System.Data.DataTable 
        Dim dtJksDaityoDetail As System.Data.DataTable 
        Dim dtJksDaityoTeishi As System.Data.DataTable 
        Dim dtJksDaityoKasan As System.Data.DataTable 
        Dim dtJksDaityoUnits As System.Data.DataTable 
        Dim dtGroupInfo As System.Data.DataTable 
        Dim dtShinseiInfoBefKingaku As System.Data.DataTable 
        Dim dtStateManage As System.Data.DataTable 

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]InitMakeTable：開始")

            g_dstData = New System.Data.DataSet
            ' This empty set is replaced by the full copy taken at the end of this method.
            g_dstCopy = New System.Data.DataSet

            'ステータス管理テーブル
            dtStateManage = funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            ' ROW_ID is added to every table because every SELECT returns T_JKSDAITYO_BASE.ROWID
            ' AS ROW_ID. Child-table rows therefore carry the base row's ROWID, not their own.
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '申請情報テーブル
            dtSinseiInfo = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            dtSinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '受給者台帳（基本情報）テーブル
            dtJksDaityoBase = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtJksDaityoBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            ' Matches the constant '1' AS STATUS in the base SELECT.
            dtJksDaityoBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))
            '受給者台帳（就園状況）テーブル
            dtJksDaityoState = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dtJksDaityoState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '受給者台帳(支給額情報)テーブル
            dtJksDaityoDetail = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtJksDaityoDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '受給者台帳（停止フラグ情報）テーブル
            dtJksDaityoTeishi = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dtJksDaityoTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '受給者台帳（特別支援教育就学奨励費加算額情報）テーブル
            dtJksDaityoKasan = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            dtJksDaityoKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '受給者台帳（累積単位）テーブル
            dtJksDaityoUnits = funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            dtJksDaityoUnits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            'グループ情報テーブル
            dtGroupInfo = funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            dtGroupInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            '変更前の申請金額テーブル
            dtShinseiInfoBefKingaku = funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU")
            dtShinseiInfoBefKingaku.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' Table names must equal the DB table names, because DataSearch fills and CSV sections
            ' are matched by these names. T_STATE_MANAGE and T_SHINSEIINFO_BEF_KINGAKU only ever
            ' receive rows from the CSV.
            g_dstData.Tables.Add(dtStateManage)
            g_dstData.Tables.Add(dtSinseiInfo)
            ' Every lookup elsewhere is by table name, so the order of these Add calls has no
            ' effect.
            g_dstData.Tables.Add(dtJksDaityoBase)
            g_dstData.Tables.Add(dtJksDaityoState)
            g_dstData.Tables.Add(dtJksDaityoDetail)
            g_dstData.Tables.Add(dtJksDaityoTeishi)
            g_dstData.Tables.Add(dtJksDaityoKasan)
            g_dstData.Tables.Add(dtJksDaityoUnits)
            g_dstData.Tables.Add(dtGroupInfo)
            g_dstData.Tables.Add(dtShinseiInfoBefKingaku)

            ' g_dstCopy gets the same empty tables so setDataGridView can Select before any search
            ' has run.
            g_dstCopy = g_dstData.Copy

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]InitMakeTable：終了")
        End Try
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCreditFlag">単位制フラグ(デフォルト０：1の場合単位対象)</param>
    ''' <param name="p_strCertificationIdList">証明書IDのリスト</param>
    ''' <remarks></remarks>
    Private Overloads Sub DataSearch(ByRef p_dstData As System.Data.DataSet, _
                           ByVal p_intDispMode As Integer, _
                           Optional ByVal p_strCreditFlag As String = "0", _
                           Optional ByVal p_strCertificationIdList As String = "" _
                          )
        'データベースをオープンする
        Using dbAcr As New clsDBCommon

            ' This overload opens and closes its own connection. UpdateDB calls the other overload
            ' so its re-read runs inside the open transaction.
            Try
                'データベースのオープン
                dbAcr.Open(g_strSchoolFile)
                'データ検索処理
                Call DataSearch(dbAcr, p_dstData, p_intDispMode, p_strCreditFlag, p_strCertificationIdList)

            Catch ex As Exception
                ' 例外が発生した時の処理
                Throw ex
            Finally
                ' The connection is closed here even when the search throws. The exception is then
                ' rethrown to the button handler, and the Using block disposes dbAcr.
                dbAcr.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="dbAcr">DBアクセスオブジェクト</param>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCreditFlag">単位制フラグ(デフォルト０：1の場合単位対象)</param>
    ''' <remarks></remarks>
    Private Overloads Sub DataSearch(ByRef dbAcr As clsDBCommon, _
                           ByRef p_dstData As System.Data.DataSet, _
                           ByVal p_intDispMode As Integer, _
                           Optional ByVal p_strCreditFlag As String = "0", _
                           Optional ByVal p_strCertificationIdList As String = "" _
                          )

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]DataSearch：開始")

            ' T_SHINSEIINFO is read first. If it returns no rows, no other table is read.
            dbAcr.Fill(CreateSQL_SelectShinseiInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO"))
            ' Whether or not this branch runs, the copy at the end replaces g_dstCopy with a
            ' snapshot of p_dstData as it stands after this call's fills. So g_dstCopy always
            ' matches the latest search.
            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count() <> 0 Then
                ' During an import this method runs once for each batch of up to 100 IDs, always
                ' with eCsvIn, so every query here uses the ID-list form of the WHERE clause.
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_BASE"))
                ' The state, detail and kasan queries LEFT JOIN from the base table, so each gives
                ' at least one row per base row. The stop-flag query uses an INNER JOIN and can
                ' return none for a student.
                dbAcr.Fill(CreateSQL_SelectJksDaityo_State(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_STATE"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_DETAIL"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Teishi(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_TEISHI"))
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Kasan(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_KASAN"))
                ' Group and unit tables are read only when the flag is "1" and the mode is not 1
                ' (eCsvIn). During an import they come from the file alone.
                If p_strCreditFlag = "1" AndAlso Not p_intDispMode = enDispMode.eCsvIn Then
                    dbAcr.Fill(CreateSQL_SelectGroupInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_GROUP_INFO"))
                    dbAcr.Fill(CreateSQL_SelectJksDaityo_Tanni(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_UNITS"))
                End If
            End If
            '変更のコピーを取る
            g_dstCopy = p_dstData.Copy
        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]DataSearch：終了")
        End Try


    End Sub

    'CSV取込み処理
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean
        ' Imports one CSV file. It reads the file into a scratch dataset and checks serial
        ' numbers. It looks up every ID in the school DB and requires each base row in the file to
        ' exist there with status 81. Only when all of this passes does the file's data replace
        ' g_dstData and the file get moved; any failure returns False.
        Dim blnRet As Boolean = True
        Dim blnReadResult As Boolean = False  'CSV読込結果
        Dim blnCheckErr As Boolean = False  'シリアル№チェック結果用
        Dim blnErrDataExist As Boolean = False

        ' Counts the IDs in the current batch and is reset to 0 each time a batch is searched.
        Dim intCount As Integer = 0
        Dim strTargetNo As String
        ' Accumulates the SQL list for one batch, for example "'A', 'B', ", which is trimmed to
        ' "'A', 'B'" before the search.
        Dim strcertificationIdList As String = "" '証明書IDのリスト
        Dim listSninseiInfo As New ArrayList()
        ' Passed to CheckSerialNoForPR along with the file's state serial. Only rows that pass
        ' CheckSetValue for both ID and serial are entered.
        Dim htUiNoInfo As New Hashtable        '手帳№（キー）とシリアル№（値）を持つテーブル
        ' The instance created here is discarded when the schema copy of g_dstData is assigned
        ' below.
        Dim dstTempData As New System.Data.DataSet
        Dim dr As System.Data.DataRow

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]CsvFileInput：開始")

            ' g_dstData was cleared by the caller, so this is an empty copy of the schema. CSV
            ' rows never mix with the DB rows fetched into g_dstData below.
            dstTempData = g_dstData.Copy()
            'CSVを読み込み、データセットに格納する
            blnReadResult = setDataSetFromSyoumetsumaeInfo(p_strFileName, dstTempData)
            ' Inside this branch the first row of the file's T_STATE_MANAGE and T_JKSDAITYO_BASE
            ' sections is read by index (0). A file without either section, or with no rows in it,
            ' therefore throws before any check. The serial, modify number, file name and credit
            ' flag set here keep their new values even if a later check fails.
            If blnReadResult Then

                '状態コードをセットする
                g_intDispMode = enDispMode.eCsvIn

                'シリアル№のチェックのためにテーブルを作成する
                listSninseiInfo.Clear()

                '状態管理シリアル№取得
                g_intStateSerialNo = CInt(dstTempData.Tables("T_STATE_MANAGE")(0).Item("SERIAL_NUMBER").ToString)
                '変更№取得
                g_intModifyNo = CInt(dstTempData.Tables("T_STATE_MANAGE")(0).Item("MODIFY_TIMES").ToString)

                '拡張子とは関係のない部分にCSV名を設定する
                g_strInCsvName = IO.Path.GetFileName(p_strFileName).Replace("_A-13.csv", "")

                '単位制フラグは、復元ベース系データの単位制フラグとする
                g_strCreditFlag = dstTempData.Tables("T_JKSDAITYO_BASE")(0).Item("CREDIT_FLAG").ToString
                ' The ID list built here drives the DB search, while the status check further down
                ' walks the file's base rows. A base row whose ID is missing from this list
                ' therefore finds no DB row and stops the import with MSG_014.
                For Each dr In dstTempData.Tables("T_SHINSEIINFO").Rows
                    ' Rows where CheckSetValue rejects the ID or the serial number are left out of
                    ' both the serial check and the DB search.
                    If CheckSetValue(dr.Item("CERTIFICATION_ID")) AndAlso CheckSetValue(dr.Item("SERIAL_NUMBER")) Then
                        ' Hashtable.Add throws on a repeated ID, so a file with duplicate
                        ' application rows aborts the import.
                        htUiNoInfo.Add(dr.Item("CERTIFICATION_ID").ToString, CInt(dr.Item("SERIAL_NUMBER")))
                        If Not listSninseiInfo.Contains(dr.Item("CERTIFICATION_ID").ToString) Then
                            listSninseiInfo.Add(dr.Item("CERTIFICATION_ID").ToString)
                        End If
                    End If
                Next
                ' Sorted so the batches, and the first ID named in MSG_014, follow ID order.
                listSninseiInfo.Sort()
                ' On False the import stops before any DB search and the file is not moved. This
                ' method shows no message of its own on this path.
                blnCheckErr = CheckSerialNoForPR(g_strSchoolFile, g_intStateSerialNo, htUiNoInfo, True, False)
                If blnCheckErr = False Then
                    Return False
                End If

                'データセット検索処理
                For i As Integer = 0 To listSninseiInfo.Count - 1
                    ' Each ID goes through clsDBCommon.RpKg before it is wrapped in single quotes
                    ' and joined with ", ".
                    strcertificationIdList += "'" & clsDBCommon.RpKg(listSninseiInfo(i)) & "', "
                    intCount += 1

                    ' With 250 IDs the searches run at i = 99, 199 and 249, giving batches of 100,
                    ' 100 and 50, and each batch becomes one IN list.
                    If intCount = 100 OrElse i = (listSninseiInfo.Count - 1) Then
                        ' Drops the trailing ", " (two characters) left after the last ID.
                        strcertificationIdList = strcertificationIdList.Substring(0, strcertificationIdList.Length - 2)
                        '個人データ検索処理
                        Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, strcertificationIdList)
                        intCount = 0
                        strcertificationIdList = ""
                    End If
                Next

                'DataGridビューにデータをセットするためのワークを作成する
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    'データが無い場合警告を表示し処理終了
                    Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_014", listSninseiInfo(0)), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                            MessageBoxDefaultButton.Button1)
                    ' The datasets are not cleared on this path. In import mode the application
                    ' and base queries both read T_JKSDAITYO_BASE with the same ID filter, so
                    ' neither found a row.
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return False
                Else
                    ' This check runs over the file's base rows, not its application rows, so an
                    ' ID present only in the T_SHINSEIINFO section is not checked here.
                    For Each dr In dstTempData.Tables("T_JKSDAITYO_BASE").Rows
                        strTargetNo = dr.Item("CERTIFICATION_ID").ToString
                        ' The lookup runs against the DB rows fetched by the batches, not against
                        ' the file rows held in dstTempData.
                        Dim rowTarget As System.Data.DataRow() = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" + strTargetNo + "'")

                        'データが無い場合警告を表示し処理終了
                        If rowTarget.Length = 0 Then
                            Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_014", strTargetNo), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                                    MessageBoxDefaultButton.Button1)
                            g_intDispMode = enDispMode.eDefault
                            ' Clear removes rows but keeps every table and column, so the next
                            ' import and setDataGridView still find the tables by name.
                            g_dstData.Clear()
                            g_dstCopy.Clear()
                            blnErrDataExist = True
                            Exit For
                        End If

                        ' Only students whose current DB status is 81 may be restored. Any other
                        ' status stops the whole import and names that ID.
                        If rowTarget(0).Item("CERTIFICATE_STATUS") <> "81" Then
                            Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_018", strTargetNo), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                                    MessageBoxDefaultButton.Button1)
                            g_intDispMode = enDispMode.eDefault
                            g_dstData.Clear()
                            g_dstCopy.Clear()
                            blnErrDataExist = True
                            Exit For
                        End If
                    Next
                    ' On either failure both datasets are already cleared and the mode reset, and
                    ' the CSV file stays in the input folder. The caller shows the buttons for the
                    ' default mode.
                    If blnErrDataExist Then
                        Return False
                    End If

                    ' From here g_dstData holds the file's values, and those are what UpdateDB
                    ' writes. g_dstCopy keeps the DB rows from the searches above, and
                    ' setDataGridView reads the status column from it.
                    g_dstData.Clear()
                    ' Copy creates a new DataSet with both the file's schema and its rows, so the
                    ' Clear just before acts only on the object being replaced.
                    g_dstData = dstTempData.Copy()
                    g_dstData.AcceptChanges()

                    ' The grid is filled before the file is moved, so an exception here reaches
                    ' the caller with the file still in the input folder.
                    Call setDataGridView()
                End If

                'CSVファイルをbackupフォルダに移動
                Call funcRemoveFolderCSV(p_strFileName)
            Else
                ' Reached when the double-quote check rejects the file; the caller then shows
                ' MSG_017 as well.
                Call funcShowMsgWarning(GetMessage(FRM_ID, "MSG_015"), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, _
                                        MessageBoxDefaultButton.Button1)
                blnRet = False
            End If

        Catch ex As Exception
            'Exceptionが発生した時の処理 
            blnRet = False
            Throw ex
        Finally
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]CsvFileInput：終了")
        End Try

        ' Returns True only when the file was read, every check passed and the file was moved.
        ' Every failure either returns False earlier or throws.
        Return blnRet
    End Function


    ''' <summary>
    ''' 消滅前情報CSVを読み込み、データセットに格納します。
    ''' </summary>
    ''' <param name="p_strFullFilePath">CSVファイルパス</param>
    ''' <param name="p_dstCsv">データセット</param>
    ''' <remarks></remarks>
    Private Function setDataSetFromSyoumetsumaeInfo(ByVal p_strFullFilePath As String, _
                                                ByRef p_dstCsv As System.Data.DataSet) As Boolean
        Dim blnRtn As Boolean = True
        Dim strId As String = ""
        Dim strItems() As String
        ' Maps each section name to an ArrayList whose first entry is that section's header row
        ' and whose later entries are its data rows, each a String array from one split line.
        Dim htId As New Hashtable
        Dim listAll As ArrayList
        ' A 1-based count of the lines read, passed to chkDoubleQuot1stChar with each line.
        Dim i As Integer = 0
        Dim strTableNmae As String
        Dim listData As ArrayList
        Dim drData As DataRow
        Dim strData() As String
        Dim strColumnName As String
        Dim j As Integer
        Dim objType As Type
        Dim objReader As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        Try
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDataSetFromSyoumetsumaeInfo：開始")

            ' The file is read as code page 932 (Japanese Shift_JIS). ReadLine returns raw lines,
            ' and the fields are split by hand on tabs rather than by the parser.
            objReader = New Microsoft.VisualBasic.FileIO.TextFieldParser _
                (p_strFullFilePath, System.Text.Encoding.GetEncoding(932))

            Dim strLine As String = objReader.ReadLine()
            ' Reading stops at the first empty line as well as at end of file. ReadLine returns
            ' Nothing at the end, and VB compares Nothing as equal to "", so anything after a
            ' blank line in the file is never read.
            While strLine <> ""
                i += 1
                '１カラム目がダブルクォーテーションで始まっていた場合エラーとする
                If chkDoubleQuot1stChar(strLine, i, p_strFullFilePath, True) = False Then
                    objReader.Close()
                    Return False
                End If

                ' A line with no tab is a section header naming a DataSet table and starts a new
                ' list. Every later line containing a tab is added to that section. A data row
                ' must have at least two fields, or it becomes a header.
                strItems = strLine.Split(vbTab)
                ' For example "T_SHINSEIINFO" gives one item and starts a section, while "A", tab,
                ' tab, "3" gives three items, "A", "" and "3", because Split keeps empty fields.
                If strItems.Length = 1 Then
                    'データ数が１の場合テーブル名
                    listAll = New ArrayList
                    strId = strItems(0)
                    ' A section name repeated in the file throws on Hashtable.Add.
                    htId.Add(strId, listAll)
                Else
                    ' A tabbed line before any header finds no list under the empty key and
                    ' throws.
                    DirectCast(htId.Item(strId), ArrayList).Add(strItems)
                End If
                strLine = objReader.ReadLine()
            End While

            ' Hashtable key order is not file order, so sections fill their tables in any order.
            ' Each section only touches its own table, so the order does not matter.
            For Each strTableNmae In htId.Keys
                ' Sections whose name is not one of the tables from InitMakeTable are skipped
                ' without notice.
                If p_dstCsv.Tables.Contains(strTableNmae) Then
                    listData = DirectCast(htId.Item(strTableNmae), ArrayList)
                    ' listData(0) is the header row of column names, so a section with only that
                    ' row adds nothing.
                    If listData.Count > 1 Then
                        '1行目はカラム名なので2行目以降をDataTableへ格納
                        For j = 1 To listData.Count - 1
                            drData = p_dstCsv.Tables(strTableNmae).NewRow
                            strData = DirectCast(listData(j), String())
                            For k As Integer = 0 To strData.Length - 1
                                ' Fields map to columns by position in the section's header row. A
                                ' data row longer than the header throws, and header names must
                                ' match the DB schema column names. Columns past the end of a
                                ' short row keep their default.
                                strColumnName = listData(0)(k).ToString
                                ' An empty field becomes DBNull instead of being converted,
                                ' because ChangeType of "" to a number or date would throw.
                                If strData(k) = "" Then
                                    drData(strColumnName) = DBNull.Value
                                Else
                                    'DataTableのカラムの型に合わせて変換
                                    objType = p_dstCsv.Tables(strTableNmae).Columns(strColumnName).DataType
                                    ' The text is converted to the column's type with the current
                                    ' culture. A value that cannot be converted throws, and the
                                    ' whole import stops before any DB search.
                                    drData(strColumnName) = Convert.ChangeType(strData(k), objType)
                                End If
                            Next
                            ' Rows are added in file order, and setDataGridView and UpdateDB later
                            ' walk them in that order.
                            p_dstCsv.Tables(strTableNmae).Rows.Add(drData)

                        Next
                        ' AcceptChanges marks this section's rows Unchanged before the next
                        ' section is loaded.
                        p_dstCsv.Tables(strTableNmae).AcceptChanges()
                    End If
                End If

            Next

            objReader.Close()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        Finally
            If objReader IsNot Nothing Then
                objReader.Close()
            End If
            Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]setDataSetFromSyoumetsumaeInfo：終了")
        End Try

        ' Returns False only from the double-quote check; every other bad input throws to the
        ' caller.
        Return blnRtn
    End Function

    ''' <summary>
    ''' 確定ボタン
    ''' </summary>
    ''' <param name="p_intUpdateCount">件数</param>
    ''' <remarks></remarks>
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean
        ' All writes happen in one transaction, so either every student in the file is restored or
        ' none is.
        Dim blnRet As Boolean = False

        ' The whole write uses one connection and one transaction: the state row, each student's
        ' rows, and the re-read through the dbAcr overload of DataSearch all run before Commit.
        Using dbAcr As New clsDBCommon

            Try
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]UpdateDB：開始")
                'データベースをオープンする
                dbAcr.Open(g_strSchoolFile)

                'トランザクションを取る
                dbAcr.BeginTransaction()

                '今までのデータを削除
                dbAcr.Execute("DELETE FROM T_STATE_MANAGE WHERE SERIAL_NUMBER = '" & g_intStateSerialNo & "'")
                '状態管理テーブルの作成
                dbAcr.Execute(CreateSQL_InsertStateManage())

                Dim strAppkubun As String
                ' The application row's own serial from the file. Together with the state serial
                ' and the ID, it picks the single DB application row deleted below.
                Dim intsSninseiSerial As Integer
                Dim drCurJksDaityoBase() As System.Data.DataRow
                Dim drSinseiinfo As System.Data.DataRow
                Dim dtStartYm As Date
                Dim strCertificationID As String

                ' Loops over every application row in the file, including any that CheckSetValue
                ' left out of the serial check. Each ID needs a base row in the file, or index (0)
                ' throws and the transaction rolls back.
                For Each drSinseiinfo In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' For each student the order is: delete and insert the application row, update
                    ' the base row, then for each child table delete every DB row with this ID and
                    ' insert the file's rows. The child deletes filter only by ID, so rows for
                    ' every target year are replaced.
                    strCertificationID = drSinseiinfo("CERTIFICATION_ID")
                    drCurJksDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                    ' CType to Date throws on a DBNull START_DT, and that rolls back the whole
                    ' confirm.
                    dtStartYm = CType(drCurJksDaityoBase(0).Item("START_DT"), Date)
                    strAppkubun = drSinseiinfo.Item("APPLY_KUBUN").ToString
                    intsSninseiSerial = CInt(drSinseiinfo.Item("SERIAL_NUMBER"))

                    '今までの申請情報を削除
                    dbAcr.Execute("DELETE FROM T_SHINSEIINFO WHERE SCHOOL_SERIAL_NUMBER = " & g_intStateSerialNo & " AND CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "' AND SERIAL_NUMBER = " & intsSninseiSerial)
                    'INSERT
                    '申請情報の作成
                    dbAcr.Execute(CreateSQL_InsertSinseiInfo(drSinseiinfo))
                    'UPDATE
                    dbAcr.Execute(CreateSQL_UpdateJksDaityo_Base(drCurJksDaityoBase(0)))
                    '今までのデータを削除
                    dbAcr.Execute("DELETE FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'")
                    '今までのデータを作成(これだとROWの指定が出来ないのだが、この後作成するデータに書き換えるのでOK)
                    For Each drData As System.Data.DataRow In g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                        ' One INSERT per file row with this ID. Because the delete above has
                        ' already run, a student with no rows in this section ends with none in
                        ' the DB table.
                        dbAcr.Execute(CreateSQL_InsertJksDaityo_State(drData))
                    Next
                    '今までのデータを削除
                    dbAcr.Execute("DELETE FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'")
                    '今までのデータを作成(これだとROWの指定が出来ないのだが、この後作成するデータに書き換えるのでOK)
                    For Each drData As System.Data.DataRow In g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                        ' Same delete-then-insert pattern for the monthly amounts. Each inserted
                        ' row carries the file's values, including its stored totals.
                        dbAcr.Execute(CreateSQL_InsertJksDaityo_Detail(drData))
                    Next
                    '今までのデータを削除
                    dbAcr.Execute("DELETE FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'")
                    '今までのデータを作成(これだとROWの指定が出来ないのだが、この後作成するデータに書き換えるのでOK)
                    For Each drData As System.Data.DataRow In g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                        ' Same pattern for the stop flags. A file value of "0" is written the same
                        ' way as an empty value, through CreateSQL_InsertJksDaityo_Teishi.
                        dbAcr.Execute(CreateSQL_InsertJksDaityo_Teishi(drData))
                    Next

                    '単位制対象の場合
                    If g_strCreditFlag = "1" Then
                        '今までのデータを削除
                        dbAcr.Execute("DELETE FROM T_GROUP_INFO WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'")
                        '今までのデータを作成(これだとROWの指定が出来ないのだが、この後作成するデータに書き換えるのでOK)
                        For Each drData As System.Data.DataRow In g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                            ' Group and unit rows are replaced only when the file-wide flag is
                            ' "1". Under any other flag the DB keeps its existing group and unit
                            ' rows for these students.
                            dbAcr.Execute(CreateSQL_InsertGroupInfo(drData))
                        Next

                        '今までのデータを削除
                        dbAcr.Execute("DELETE FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'")
                        '今までのデータを作成(これだとROWの指定が出来ないのだが、この後作成するデータに書き換えるのでOK)
                        For Each drData As System.Data.DataRow In g_dstData.Tables("T_JKSDAITYO_UNITS").Select("CERTIFICATION_ID = '" + strCertificationID + "'")
                            dbAcr.Execute(CreateSQL_InsertJksDaityo_Tanni(drData))
                        Next
                    End If

                    ' This counts students, not SQL statements.
                    p_intUpdateCount = p_intUpdateCount + 1
                Next

                'Dataクリア
                g_dstData.Clear()
                ' Both datasets are emptied so the re-read below replaces the file data. The
                ' re-read passes no credit flag, so it uses the default "0", and the group and
                ' unit tables stay empty after a confirm.
                g_dstCopy.Clear()

                '確定後モードにセット
                g_intDispMode = enDispMode.eDecide
                '確定後のデータ取得
                Call DataSearch(dbAcr, g_dstData, g_intDispMode)

                ' The message is shown while the transaction is still open; Commit runs after the
                ' box is dismissed.
                If p_intUpdateCount > 0 Then
                    ' MSG_016 is skipped when the file had no application rows, because the count
                    ' then stays 0. The commit still runs after that.
                    Call funcShowMsgInformation(GetMessage(FRM_ID, "MSG_016"), MessageBoxIcon.Information, MessageBoxButtons.OK, _
                                           MessageBoxDefaultButton.Button1)
                End If
                'コミット
                dbAcr.Commit()
                blnRet = True
            Catch ex As Exception
                'ロールバックする
                dbAcr.Rollback()
                ' Rethrown after rollback so the caller's subException reports it; this method
                ' never returns False.
                Throw ex
            Finally
                ' Close runs after either Commit or Rollback, and then the Using block disposes
                ' dbAcr.
                dbAcr.Close()
                Call clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRMD050001][支給情報変更登録]UpdateDB：終了")
            End Try
        End Using

        Return blnRet
    End Function


    ''' <summary>
    ''' 状態管理テーブル作成SQL生成関数
    ''' </summary>
    ''' <returns>状態管理テーブル作成用SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertStateManage() As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            ' Fifteen columns and fifteen values, matched by position. A column added here needs
            ' its value at the same position in the VALUES list below.
            strBUF.AppendLine("INSERT INTO T_STATE_MANAGE ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   TDFK_ID ")
            strBUF.AppendLine(" , SCHOOL_SYU ")
            strBUF.AppendLine(" , SCHOOL_ID ")
            strBUF.AppendLine(" , COURSE ")
            strBUF.AppendLine(" , TARGET_YEAR ")
            strBUF.AppendLine(" , SERIAL_NUMBER ")
            strBUF.AppendLine(" , DELETE_FLG ")
            strBUF.AppendLine(" , SYORI_KBN ")
            strBUF.AppendLine(" , MODIFY_TIMES ")
            strBUF.AppendLine(" , STATUS ")
            strBUF.AppendLine(" , SHINSEI_CSV_FILE_NAME ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            ' The prefecture, school kind, school and course written here are the values the
            ' eDecide and eDisp queries compare T_STATE_MANAGE against, so the confirmed rows are
            ' found by the re-read.
            strBUF.AppendLine("  '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            strBUF.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strBUF.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            strBUF.AppendLine(" ,'" & clsDefine._strSchoolCource & "' ")
            ' TARGET_YEAR is stored as the text of _intShoriNendo, the same text the SELECT
            ' builders compare it against.
            strBUF.AppendLine(" ,'" & clsDefine._intShoriNendo.ToString() & "' ")
            ' This serial must equal SCHOOL_SERIAL_NUMBER on the application rows written below,
            ' because every SELECT joins the two on it.
            strBUF.AppendLine(" , " & g_intStateSerialNo.ToString())
            ' DELETE_FLG is 0, followed by the fixed SYORI_KBN and STATUS literals; none of these
            ' three values comes from the file.
            strBUF.AppendLine(" ,0 ")
            strBUF.AppendLine(" ,'11' ")
            strBUF.AppendLine(" ,'" & g_intModifyNo.ToString() & "' ")
            strBUF.AppendLine(" ,'2' ")
            strBUF.AppendLine(" ,'" & clsDBCommon.RpKg(g_strInCsvName) & "'")
            ' SQLite evaluates datetime('now','localtime') at insert time, in the machine's local
            ' time.
            strBUF.AppendLine(" ,   datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,   '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,   datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,   '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()


        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 申請情報作成SQL生成関数
    ''' </summary>
    ''' <returns>申請情報作成用SQL文</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfo(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            ' Twenty-three columns and twenty-three values, matched by position.
            strBUF.AppendLine("INSERT INTO T_SHINSEIINFO ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , SERIAL_NUMBER ")
            strBUF.AppendLine(" , DELETE_FLG ")
            strBUF.AppendLine(" , APPLY_DAY ")
            strBUF.AppendLine(" , APPLY_KUBUN ")
            strBUF.AppendLine(" , START_YM ")
            strBUF.AppendLine(" , STATUS ")
            strBUF.AppendLine(" , SETVALUE ")
            strBUF.AppendLine(" , SETVALUE2 ")
            strBUF.AppendLine(" , SETVALUE3 ")
            strBUF.AppendLine(" , SETVALUE4 ")
            strBUF.AppendLine(" , SETVALUE5 ")
            strBUF.AppendLine(" , SETVALUE6 ")
            strBUF.AppendLine(" , SETVALUE7 ")
            strBUF.AppendLine(" , SETVALUE8 ")
            strBUF.AppendLine(" , SETVALUE9 ")
            strBUF.AppendLine(" , SETVALUE10 ")
            strBUF.AppendLine(" , SCHOOL_SERIAL_NUMBER ")
            strBUF.AppendLine(" , BIKOU ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            strBUF.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' CInt requires a numeric serial. The same value was used in the DELETE that runs just
            ' before this insert.
            strBUF.AppendLine(" ,  " & CInt(p_drRow("SERIAL_NUMBER")).ToString())
            strBUF.AppendLine(" ,   0 ")
            ' ToString turns DBNull into "", and that text is what funcCnvDateToDBDate receives.
            strBUF.AppendLine(" ,  " & funcCnvDateToDBDate(p_drRow("APPLY_DAY").ToString))
            ' APPLY_KUBUN '11' and STATUS '2' are written whatever the file holds. These are the
            ' literals the eDecide and eDisp queries filter on, so every confirmed row shows up in
            ' both.
            strBUF.AppendLine(" , '11' ")
            ' START_YM must hold a date, because CType of DBNull to Date throws. The result of
            ' funcStMonthFirst is turned into text by CStr, using the current culture, before
            ' funcCnvDateToDBDate sees it.
            strBUF.AppendLine(" ,  " & funcCnvDateToDBDate(CStr(funcStMonthFirst(CType(p_drRow("START_YM"), Date)))))
            strBUF.AppendLine(" , '2' ")
            ' Each SETVALUE column is stored as quoted text after RpKg, and DBNull becomes an
            ' empty string.
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE2").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE3").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE4").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE5").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE6").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE7").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE8").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE9").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("SETVALUE10").ToString) & "' ")
            ' Links the application row to the state row inserted at the start of the transaction.
            strBUF.AppendLine(" ,  " & g_intStateSerialNo)
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow.Item("BIKOU").ToString) & "' ")
            strBUF.AppendLine(" , datetime('now' , 'localtime') ")
            strBUF.AppendLine(" , '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" , datetime('now' , 'localtime') ")
            strBUF.AppendLine(" , '" & clsDefine._strUserID & "' ")

            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>'受給者台帳(基本情報)テーブルUPDATE用SQL文作成関数
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksDaityo_Base(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String
        Dim strBUF As System.Text.StringBuilder
        Dim strCertificationId As String = ""
        Dim strCertificateStatus As String = ""
        ' Never assigned, so ConvAllowDBData always receives an empty string for this argument.
        Dim strDelFlg As String = ""

        Try
            strCertificationId = p_drRow("CERTIFICATION_ID").ToString
            ' Passed as the last argument of each ConvAllowDBData call below.
            strCertificateStatus = p_drRow("CERTIFICATE_STATUS").ToString

            strBUF = New StringBuilder
            ' '受給者台帳(基本情報)テーブルのUPDATE文を作成する
            strBUF.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            strBUF.AppendLine(" SET ")
            ' CERTIFICATE_STATUS takes the value from the file, which is what moves the student
            ' off status 81.
            strBUF.AppendLine("   CERTIFICATE_STATUS        = '" & clsDBCommon.RpKg((p_drRow("CERTIFICATE_STATUS"))) & "'")
            strBUF.AppendLine(" , FEES                      =  " & funcCnvToDBData((p_drRow("FEES"))))              '支給額(学校徴収分)
            strBUF.AppendLine(" , REDUCE_AMOUNT             =  " & funcCnvToDBData((p_drRow("REDUCE_AMOUNT"))))     '調定減額
            ' The three plan amounts go through ConvAllowDBData, which receives the text value,
            ' the empty flag, 0 or 1, and the status. Only PLAN_ADD_AMOUNT passes 1.
            strBUF.AppendLine(" , PLAN_BASE_AMOUNT      =  " & funcCnvToDBData(ConvAllowDBData(p_drRow("PLAN_BASE_AMOUNT").ToString, strDelFlg, 0, strCertificateStatus)))      '計画書回答額
            strBUF.AppendLine(" , PLAN_ADD_AMOUNT       =  " & funcCnvToDBData(ConvAllowDBData(p_drRow("PLAN_ADD_AMOUNT").ToString, strDelFlg, 1, strCertificateStatus)))       '計画書回答額
            strBUF.AppendLine(" , PLAN_PAY_AMOUNT       =  " & funcCnvToDBData(ConvAllowDBData(p_drRow("PLAN_PAY_AMOUNT").ToString, strDelFlg, 0, strCertificateStatus)))       '支給金額
            ' The unit columns are written only under the file-wide flag "1"; otherwise the stored
            ' values are kept.
            If g_strCreditFlag = "1" Then
                strBUF.AppendLine(" , RUISEKI_UNITS         =  " & funcCnvToDBData((p_drRow("RUISEKI_UNITS"))))     '累積取得単位数
                strBUF.AppendLine(" , CREDIT_REGISTER_KIKAN =  " & funcCnvToDBData((p_drRow("CREDIT_REGISTER_KIKAN"))))     '申請期間（YYYYMM)
                strBUF.AppendLine(" , CREDIT_REGISTER_UNITS =  " & funcCnvToDBData((p_drRow("CREDIT_REGISTER_UNITS"))))     '申請期間取得単位数
            End If
            ' DATE1 is written through funcCnvDateToDBDate from its text, with DBNull giving an
            ' empty string.
            strBUF.AppendLine(" , DATE1                 =  " & funcCnvDateToDBDate(p_drRow("DATE1").ToString))
            strBUF.AppendLine(" , UPDATE_DATE               = datetime('now' , 'localtime') ")
            strBUF.AppendLine(" , UPDATE_USER_ID            = '" & clsDefine._strUserID & "' ")
            ' The row is matched by ID together with the configured school kind and school code;
            ' course and year are not part of the condition.
            strBUF.AppendLine(" WHERE CERTIFICATION_ID      = '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strBUF.AppendLine(" AND SCHOOL_SYU              = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            strBUF.AppendLine(" AND SCHOOL_ID               = '" & clsDefine._strSchoolCode & "' ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(就園状況)テーブルINSERT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksDaityo_State(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            ' Nineteen columns in all: seven fixed ones, then JUKYU_STATE_1 to JUKYU_STATE_12.
            strBUF.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , TARGET_YEAR ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" , DELETE_FLG ")
            ' This loop and the values loop below must both run 1 to 12 in the same order, so the
            ' 12 names line up with the 12 values.
            For i As Integer = 1 To 12
                strBUF.AppendLine(" , JUKYU_STATE_" & i.ToString())
            Next
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            strBUF.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' TARGET_YEAR comes from the file row, not from the configured year, so each row keeps
            ' its own year.
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" , 0 ")
            For i As Integer = 1 To 12
                ' Each monthly value is written as quoted text after RpKg, and DBNull becomes ''.
                strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("JUKYU_STATE_" & i.ToString()).ToString) & "' ")
            Next
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(支給額情報)テーブルINSERT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksDaityo_Detail(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String
        Dim i As Integer
        Dim strBUF As System.Text.StringBuilder

        Try
            strBUF = New StringBuilder

            ' 受給者台帳(支給額情報)テーブルのINSERT文を作成する
            strBUF.AppendLine("")
            strBUF.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , TARGET_YEAR ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" , DELETE_FLG ")
            ' Each i adds five columns in fixed order; i=1 gives FEES_AMOUNT_1, REDUCE_AMOUNT_1,
            ' PAY_AMOUNT_1, ADD_AMOUNT_1, TOTAL_AMOUNT_1. With 7 leading columns and 5 totals that
            ' is 72 columns. The values loop below must keep the same order.
            For i = 1 To 12
                strBUF.AppendLine(" , FEES_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , REDUCE_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , PAY_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , ADD_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , TOTAL_AMOUNT_" & i.ToString())
            Next
            strBUF.AppendLine(" , FEES_TOTAL ")
            strBUF.AppendLine(" , REDUCE_TOTAL ")
            strBUF.AppendLine(" , PAY_TOTAL ")
            strBUF.AppendLine(" , ADD_TOTAL ")
            strBUF.AppendLine(" , ALL_TOTAL ")
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            strBUF.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' TARGET_YEAR is taken from the file row, as in the state insert.
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,0 ")
            For i = 1 To 12
                ' funcCnvToDBData receives the raw field, DBNull included, for every monthly
                ' amount.
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("FEES_AMOUNT_" & i.ToString())))                '支給額(学校徴収分)
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & i.ToString())))              '軽減額
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("PAY_AMOUNT_" & i.ToString())))                 '支給額
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("ADD_AMOUNT_" & i.ToString())))                 '加算額
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("TOTAL_AMOUNT_" & i.ToString())))               '月別額
            Next
            ' The totals are copied from the file as they are; nothing here sums the monthly
            ' values.
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("FEES_TOTAL")))             '徴収額（年間）
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("REDUCE_TOTAL")))             '軽減額（年間）
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("PAY_TOTAL")))             '支給額（年間）
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("ADD_TOTAL")))             '加算額（年間）
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("ALL_TOTAL")))             '月別総合計
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(停止フラグ情報)テーブルINSERT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksDaityo_Teishi(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String
        Dim i As Integer

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            ' Nineteen columns: seven fixed ones, then TEISHI_FLG_1 to TEISHI_FLG_12, in the same
            ' order as the values below.
            strBUF.AppendLine("INSERT INTO T_JKSDAITYO_TEISHI ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , TARGET_YEAR ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" , DELETE_FLG ")
            For i = 1 To 12
                strBUF.AppendLine(" , TEISHI_FLG_" & i.ToString())
            Next
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            strBUF.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString) & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,0 ")
            For i = 1 To 12
                Dim strteishi As String = p_drRow("TEISHI_FLG_" & i.ToString()).ToString()
                ' A flag of "0" is changed to "" so it is passed to funcCnvToDBData the same way
                ' as an empty flag.
                If strteishi = "0" Then
                    strteishi = ""
                End If
                strBUF.AppendLine(" , " & funcCnvToDBData(strteishi))
            Next
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' グループ情報テーブルINSERT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertGroupInfo(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            ' Nineteen columns and nineteen values, matched by position.
            strBUF.AppendLine("INSERT INTO T_GROUP_INFO ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , GROUP_ID ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" , DELETE_FLG ")
            strBUF.AppendLine(" , GROUP_NAME ")
            strBUF.AppendLine(" , UNITS ")
            strBUF.AppendLine(" , START_YM ")
            strBUF.AppendLine(" , REGISTER_KIKAN ")
            strBUF.AppendLine(" , CREDIT_REGISTER_UNITS ")
            strBUF.AppendLine(" , PLAN_BASE_AMOUNT ")
            strBUF.AppendLine(" , FEES ")
            strBUF.AppendLine(" , REDUCE_MONTH ")
            strBUF.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            strBUF.AppendLine(" , YEAR_UNITS_KIKANEND ")
            strBUF.AppendLine(" , RUISEKI_UNITS ")
            strBUF.AppendLine(" , BIKOU ")
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            ' RpKg is given the raw field here rather than its ToString text.
            strBUF.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("GROUP_ID")))
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,0 ")
            strBUF.AppendLine(" ,'" & clsDBCommon.RpKg(p_drRow("GROUP_NAME")) & "' ")
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("UNITS")))
            ' START_YM and the two YEAR_UNITS_KIKAN dates go through funcCnvDateToDBDate as text;
            ' the numeric columns go through funcCnvToDBData.
            strBUF.AppendLine(" , " & funcCnvDateToDBDate(p_drRow("START_YM").ToString()))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("REGISTER_KIKAN")))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("CREDIT_REGISTER_UNITS")))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("PLAN_BASE_AMOUNT")))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("FEES")))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("REDUCE_MONTH")))
            strBUF.AppendLine(" , " & funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANSTART").ToString()))
            strBUF.AppendLine(" , " & funcCnvDateToDBDate(p_drRow("YEAR_UNITS_KIKANEND").ToString()))
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("RUISEKI_UNITS")))
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU")) & "' ")
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(単位)テーブルINSERT用SQL文作成関数
    ''' </summary>
    ''' <param name="p_drRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksDaityo_Tanni(ByVal p_drRow As System.Data.DataRow) As String
        Dim strSQL As String
        Dim i As Integer

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder

            strBUF.AppendLine("")
            strBUF.AppendLine("INSERT INTO T_JKSDAITYO_UNITS ")
            strBUF.AppendLine("(")
            strBUF.AppendLine("   CERTIFICATION_ID ")
            strBUF.AppendLine(" , GROUP_ID ")
            strBUF.AppendLine(" , TARGET_YEAR ")
            strBUF.AppendLine(" , CREATE_DATE ")
            strBUF.AppendLine(" , CREATE_USER_ID ")
            strBUF.AppendLine(" , UPDATE_DATE ")
            strBUF.AppendLine(" , UPDATE_USER_ID ")
            strBUF.AppendLine(" , DELETE_FLG ")
            ' Three columns per i, so 36, plus 8 leading columns and BIKOU, gives 45. The values
            ' loop must match.
            For i = 1 To 12
                strBUF.AppendLine(" , FEES_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , REDUCE_AMOUNT_" & i.ToString())
                strBUF.AppendLine(" , PAY_AMOUNT_" & i.ToString())
            Next
            strBUF.AppendLine(" , BIKOU ")
            strBUF.AppendLine(" ) ")
            strBUF.AppendLine("VALUES ")
            strBUF.AppendLine(" ( ")
            strBUF.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) & "' ")
            strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("GROUP_ID")))
            ' TARGET_YEAR is quoted text from the file row.
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR")) & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,  datetime('now' , 'localtime') ")
            strBUF.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            strBUF.AppendLine(" ,0 ")
            For i = 1 To 12
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("FEES_AMOUNT_" & i.ToString())))                '支給額(学校徴収分)
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & i.ToString())))              '軽減額
                strBUF.AppendLine(" , " & funcCnvToDBData(p_drRow("PAY_AMOUNT_" & i.ToString())))                 '支給額
            Next
            strBUF.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("BIKOU").ToString) & "' ")
            strBUF.AppendLine(" ) ")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(基本情報)テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String

        Dim strSQL As String


        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.* ")
            ' ROWID AS ROW_ID fills the extra ROW_ID column that InitMakeTable added to this
            ' table.
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' Every base row gets the literal '1' as STATUS, matching the column added in
            ' InitMakeTable.
            strBUF.AppendLine("    ,'" & 1 & "' AS STATUS ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                ' In eDecide and eDisp the base table is joined to the application and state rows
                ' so it can be filtered by school, year and state serial. In eCsvIn no join is
                ' made.
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                ' A student with several matching application rows appears once per row.
                ' setDataGridView and UpdateDB use only the first match for each ID.
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            ' Mode 0 gets neither a join nor a WHERE clause here. The callers in this form pass
            ' only eCsvIn, eDecide or eDisp.
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                ' For example the list "'A', 'B'" gives IN ('A', 'B'). The list arrives already
                ' quoted and escaped from CsvFileInput.
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                ' g_intStateSerialNo is set only by an import, so this filter matches the state
                ' row that UpdateDB has just inserted.
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                ' Both literals match the values CreateSQL_InsertSinseiInfo writes.
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try
        Return strSQL

    End Function


    ''' <summary>
    ''' 受給者台帳(就園状況)テーブル用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String


        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_STATE.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            ' LEFT JOIN: a base row with no state rows still returns one row, with all
            ' T_JKSDAITYO_STATE columns NULL.
            strBUF.AppendLine(" ")
            strBUF.AppendLine("LEFT JOIN ")
            strBUF.AppendLine("     T_JKSDAITYO_STATE ")
            strBUF.AppendLine(" ON ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                ' Same ID-list filter as the base query, so in an import both return the same
                ' students.
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            ' Ordered by ID then year, so each student's state rows stay together.
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try
        Return strSQL

    End Function

    ''' <summary>
    ''' 受給者台帳(支給額情報)テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Detail( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            strBUF.AppendLine(" ")
            strBUF.AppendLine("LEFT JOIN ")
            strBUF.AppendLine("     T_JKSDAITYO_DETAIL ")
            strBUF.AppendLine(" ON ")
            ' LEFT JOIN, so a base row with no detail rows still gives one row with NULL detail
            ' columns.
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_DETAIL.TARGET_YEAR")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(停止フラグ情報)テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Teishi( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            ' INNER JOIN: a student with no T_JKSDAITYO_TEISHI rows returns no row here.
            strBUF.AppendLine("INNER JOIN ")
            strBUF.AppendLine("     T_JKSDAITYO_TEISHI ")
            strBUF.AppendLine(" ON ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_TEISHI.TARGET_YEAR")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' 受給者台帳(特支)テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Kasan( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_KASAN.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            strBUF.AppendLine(" ")
            strBUF.AppendLine("LEFT JOIN ")
            strBUF.AppendLine("     T_JKSDAITYO_KASAN ")
            strBUF.AppendLine(" ON ")
            ' LEFT JOIN, as in the state and detail queries, so every base row yields at least one
            ' row.
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_KASAN.TARGET_YEAR")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' 申請情報テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo(ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String


        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            ' In import mode this selects only the ID and ROW_ID from the base table. It serves as
            ' an existence check, and the other T_SHINSEIINFO columns stay DBNull.
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine("SELECT ")
                ' Because this reads base rows, DataSearch's row-count check passes whenever a
                ' listed ID exists in T_JKSDAITYO_BASE, whether or not it has an application row.
                strBUF.AppendLine("  T_JKSDAITYO_BASE.CERTIFICATION_ID ")
                strBUF.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strBUF.AppendLine("FROM ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            ElseIf p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine("SELECT ")
                ' Here T_SHINSEIINFO.* fills the application table with the stored rows that match
                ' the mode's filters.
                strBUF.AppendLine("     T_SHINSEIINFO.* ")
                strBUF.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
                strBUF.AppendLine("FROM ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            ' Display sorts by state serial first, so restores are grouped by the state row they
            ' were written under.
            If p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine("ORDER BY ")
                strBUF.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID")
            Else
                strBUF.AppendLine("ORDER BY ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            End If
            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' グループ情報テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectGroupInfo( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String


        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_GROUP_INFO.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            strBUF.AppendLine(" ")
            ' INNER JOIN: a student with no T_GROUP_INFO rows returns no row here.
            strBUF.AppendLine("INNER JOIN")
            strBUF.AppendLine("     T_GROUP_INFO ")
            strBUF.AppendLine(" ON ")
            ' Rows come back ordered by ID, then GROUP_ID.
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function


    ''' <summary>
    ''' 受給者台帳(単位)テーブルSELECT用SQL文作成関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Tanni( _
                                    ByVal p_intDispMode As Integer, _
                                    Optional ByVal p_strCertificationIdList As String = "") As String
        Dim strSQL As String

        Try
            ' SQL生成(SQL文の生成を行う関数へ移動)
            Dim strBUF As New StringBuilder
            strBUF.AppendLine("SELECT ")
            strBUF.AppendLine("     T_JKSDAITYO_UNITS.* ")
            strBUF.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            strBUF.AppendLine("FROM ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE ")
            '表示からの場合仮データが無いので
            If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_SHINSEIINFO ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
                strBUF.AppendLine(" ")
                strBUF.AppendLine("INNER JOIN ")
                strBUF.AppendLine("     T_STATE_MANAGE ")
                strBUF.AppendLine(" ON ")
                strBUF.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            End If
            strBUF.AppendLine(" ")
            ' LEFT JOIN: a student with no unit rows still returns one row with NULL unit columns.
            strBUF.AppendLine("LEFT JOIN")
            strBUF.AppendLine("     T_JKSDAITYO_UNITS ")
            strBUF.AppendLine(" ON ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")
            If p_intDispMode = enDispMode.eCsvIn Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" & g_intStateSerialNo & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                strBUF.AppendLine(" ")
                strBUF.AppendLine("WHERE ")
                strBUF.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" & clsDefine._strTDFKCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" & clsDefine._strSchoolShu & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" & clsDefine._strSchoolCode & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" & clsDefine._strSchoolCource & "'")
                strBUF.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" & clsDefine._intShoriNendo.ToString() & "'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.STATUS            = '2'")
                strBUF.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '11'")
            End If
            strBUF.AppendLine("ORDER BY ")
            strBUF.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_UNITS.GROUP_ID, T_JKSDAITYO_UNITS.TARGET_YEAR")

            strSQL = strBUF.ToString()

        Catch ex As Exception
            'Exceptionが発生した時の処理
            Throw ex
        End Try

        Return strSQL
    End Function
End Class
