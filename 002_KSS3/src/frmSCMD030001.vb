''' <summary>
''' Loads application rows (T_SHINSEIINFO) and their ledger rows (T_JKSDAITYO_*) either from the
''' newest matching CSV in an input folder or from the database, shows them in dgvList, writes the
''' confirmed state back in one transaction and opens a report preview. The handlers share
''' g_intDispMode: each one sets it, setDisplayMode shows or hides the confirm and output buttons
''' from it, and most CreateSQL_Select builders pick their WHERE clause from it. The Load handler
''' must finish first, because InitMakeTable creates the nine empty tables that later Fill, Select
''' and Clear calls use, and the report parameter list whose fifth entry later receives the state
''' serial number. DataSearch fills those tables and snapshots them into g_dstCopy, and
''' setDataGridView reads g_dstData and that snapshot side by side to build each grid row.
''' </summary>
Public Class frmSCMD030001

    '帳票種類
    Private Const FRM_ID As String = "frmSCMD030001"
    ''' <summary>
    ''' FRM_ID and FRM_NAME tag every trace-log line; FRM_ID is also the key under which
    ''' clsMsgCommon.GetMessage looks up the MSG_nnn texts, apart from one byte-count warning in
    ''' btnFileOut_Click that uses the clsCsvCommon key.
    ''' </summary>
    Private Const FRM_NAME As String = "資格消滅登録"

    ''' <summary>
    ''' The category constants are the lookup keys handed to clsCommon.ConvCodeMaster, which turns a
    ''' stored code into its display text in setDataGridView; C_CATEGORY_CREDIT_FLAG is consulted
    ''' only when a ledger row's CREDIT_FLAG is "1".
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"                          '課程
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"                 '申請区分
    Private Const C_CATEGORY_SYOUMETSU_RIYUU As String = "消滅理由"             '消滅理由
    Private Const C_CATEGORY_STATUS As String = "ステータス"                    'ステータス
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"             '単位制フラグ
    ''' <summary>
    ''' Passed with the school-kind code and the fixed part "01" to clsCommon.ConvReportId at load;
    ''' the resulting id is the single entry of g_alReportID that the preview form receives.
    ''' </summary>
    Private Const C_REPORT_ID_SHIKAKU_SYOUMETSU As String = "資格消滅通知（転学等）"   '資格消滅通知（転学等）

    ''' <summary>
    ''' Working data set: InitMakeTable creates it once with nine tables, and later code only
    ''' clears, fills and edits those tables, so every table name used in a Select or Fill must
    ''' match one added there.
    ''' </summary>
    Private g_dstData As DataSet
    ''' <summary>
    ''' Deep copy taken at the end of each DataSearch call. Because CsvFileInput edits
    ''' CERTIFICATE_STATUS in g_dstData after the copy is taken, the grid's status column, read from
    ''' this copy, shows the value as loaded from the database. It stays Nothing until the first
    ''' DataSearch call.
    ''' </summary>
    Private g_dstCopy As DataSet
    ''' <summary>
    ''' Current screen mode as an enDispMode value; it steers button visibility in setDisplayMode
    ''' and the WHERE branches of the select builders, so it must be set before DataSearch is
    ''' called.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault
    ''' <summary>
    ''' Master rows returned by clsCommon.funcGetGendoMasterData at load; only the first row is
    ''' read, for its MONTH_GENDO value.
    ''' </summary>
    Private g_drGendoMaster() As DataRow
    ''' <summary>
    ''' Path of the school data file; each database connection opened here and each table schema
    ''' read in InitMakeTable uses it.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath()
    ''' <summary>
    ''' Folder scanned for import files; btnCsvIn_Click also requires its "99_取込済みCSV" subfolder to
    ''' pass clsCommon.funcCheckFolder before any file is read.
    ''' </summary>
    Private g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")
    ''' <summary>
    ''' File name carried by the first CSV record; UpdateDB stores it in
    ''' T_STATE_MANAGE.SHINSA_CSV_FILE_NAME.
    ''' </summary>
    Private g_strInCsvName As String = ""
    ''' <summary>
    ''' State serial number from the first CSV record, 0 until an import. It narrows the import and
    ''' confirm queries to one T_STATE_MANAGE row, keys the state update in UpdateDB and is copied
    ''' into report parameter index 4 after a successful confirm; the eDisp browse queries do not
    ''' filter on it.
    ''' </summary>
    Private g_intStateSerialNo As Integer = 0
    ''' <summary>
    ''' Set from the first CSV record's strSyuuseiKai during import.
    ''' </summary>
    Private g_intModifyNo As Integer = 0
    Private g_strGendogaku As String = Nothing
    ''' <summary>
    ''' Credit flag taken from the CSV, starting at "0". The import loop overwrites it for each
    ''' certification id seen for the first time, so it ends holding the flag of the last new id
    ''' among the accepted records. DataSearch fetches group and unit rows only when the flag it
    ''' receives is "1" and the mode is not eCsvIn.
    ''' </summary>
    Private g_strCreditFlag As String = "0"
    ''' <summary>
    ''' Report ids handed to frmCMFP010001; filled once at load with a single entry.
    ''' </summary>
    Private g_alReportID As New ArrayList
    ''' <summary>
    ''' Report parameters, built at load with five entries in this order: prefecture code, school
    ''' kind, school id, course, and at index 4 the state serial number, which starts at 0.
    ''' </summary>
    Private g_alReportsParam As New ArrayList

    ''' <summary>
    ''' eDefault hides both action buttons, eCsvIn follows a successful import and shows only
    ''' btnDecide, eDecide follows a successful confirm, and eDisp follows a browse that found rows;
    ''' the last two show only btnFileOut. The select builders have WHERE branches for eCsvIn,
    ''' eDecide and eDisp only.
    ''' </summary>
    Private Enum enDispMode
        eDefault = 0
        eCsvIn = 1
        eDecide = 2
        eDisp = 3
    End Enum

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSCMD030001_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Startup order matters: setDisplayMode freezes grid column 3, so the designer-built grid
        ' needs at least four columns by then; the master lookup and report setup come next, and
        ' InitMakeTable runs last, so an exception in any earlier step is reported by the Catch
        ' and leaves g_dstData unset.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD030001_Load：開始", Nothing)

            '初期処理をする
            subInit()

            '表示モードの設定
            g_intDispMode = enDispMode.eDefault
            Call setDisplayMode(g_intDispMode)

            '一覧の初期設定
            clsCommon.dgvInitialize(dgvList, 1)

            'ダウンロードされた共通部品の初期化処理
            clsCommon.sysInitialize(Me)

            '限度額マスタの取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only row 0 of the master result is read; an empty result makes this index throw and
            ' the load stops at the Catch below.
            g_strGendogaku = g_drGendoMaster(0)("MONTH_GENDO").ToString()

            'レポートタイトル>"_"+学校種コード+地区分コード
            g_alReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_SHIKAKU_SYOUMETSU, clsDefine._strSchoolShu, "01"))

            'レポート用パラメータリスト作成
            g_alReportsParam.Add(clsDefine._strTDFKCode) '都道府県コード
            g_alReportsParam.Add(clsDefine._strSchoolShu) '学校種コード
            g_alReportsParam.Add(clsDefine._strSchoolCode) '学校ID
            g_alReportsParam.Add(clsDefine._strSchoolCource) '課程
            ' Index 4 of the parameter list; btnDecide_Click overwrites it with g_intStateSerialNo
            ' after UpdateDB succeeds, so until a confirm succeeds the preview receives 0 here.
            g_alReportsParam.Add(CInt(0)) '照会番号(ステート管理通番)


            Call InitMakeTable()

        Catch ex As Exception
            ' Any exception from the steps above, including those rethrown by subInit and
            ' InitMakeTable, is handed to clsCommon.subException with this form.
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmSCMD030001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' CSV取込みボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>CSVファイルを取り込む</remarks>
    Private Sub btnCsvIn_Click(sender As Object, e As EventArgs) Handles btnCsvIn.Click

        Dim strFileName As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：開始", Nothing)
            ' The progress indicator shown here is hidden in Finally, so each early Return below
            ' still removes it.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「CSV取込みを行いますか？」メッセージを表示する
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                '一覧のクリア
                dgvList.Rows.Clear()
                ' The grid and all nine tables are emptied as soon as the user confirms, so a
                ' later rejection in this handler leaves an empty screen rather than rows from an
                ' earlier load.
                g_dstData.Clear()
                'フォルダのチェック
                If clsCommon.funcCheckFolder(g_strCsvInputPath) = False Then
                    '「表示」モードにする
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return
                End If

                If clsCommon.funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                    '「表示」モードにする
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return
                End If
                'ファイル名の生成
                clsCsvCommon.funcMakeCSVFileName(strFileName)
                ' Of the name produced into strFileName, only the first 15 characters are kept and
                ' the wildcard suffix *_A-12.csv is appended. For example a generated name
                ' ABCDEFGHIJKLMNOPQ.csv becomes the pattern ABCDEFGHIJKLMNO*_A-12.csv; a name
                ' shorter than 15 characters makes Substring throw into the Catch.
                strFileName = strFileName.Substring(0, 15) & "*_A-12.csv"

                ' getLatestFilePath resolves the pattern inside the input folder and the result is
                ' then tested with File.Exists, so a pattern that matches nothing ends with
                ' MSG_002 and eDefault.
                strFileName = clsCommon.getLatestFilePath(g_strCsvInputPath, strFileName)
                If IO.File.Exists(strFileName) = False Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Return
                End If
                'ファイルを取り込む
                If CsvFileInput(strFileName) = True Then
                    ' 「確定」モードにする
                    g_intDispMode = enDispMode.eCsvIn
                    ' eCsvIn is the only mode in which setDisplayMode shows btnDecide, so a
                    ' confirm becomes possible only after an import that returned True.
                    setDisplayMode(g_intDispMode)
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    ' 「表示」モードにする
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    ' CsvFileInput may already have shown its own MSG_016 or MSG_017 warning
                    ' before returning False, so the user can see that warning followed by this
                    ' general MSG_018 one.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)

        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 表示ボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>データベースを検索する</remarks>
    Private Sub btnDisp_Click(sender As Object, e As EventArgs) Handles btnDisp.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「表示しますか？」メッセージを表示する
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
                ' Grid and tables are emptied before the query so the browse result does not mix
                ' with rows from an earlier import or confirm.
                dgvList.Rows.Clear()
                g_dstData.Clear()

                '表示モードの指定
                g_intDispMode = enDispMode.eDisp
                ' eDisp loads every application with APPLY_KUBUN '06' and STATUS '3' for this
                ' prefecture, school, course and year across all state serial numbers; group and
                ' unit rows are added only when g_strCreditFlag, left from the last import, is
                ' "1".
                DataSearch(g_dstData, g_intDispMode, g_strCreditFlag)

                '一覧にデータがない場合メッセージを返す
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                End If
                'グリッドにデータをセット
                setDataGridView()

                'ボタンの表示設定
                setDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 確定ボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDecide_Click(sender As Object, e As EventArgs) Handles btnDecide.Click

        Dim intUpdateCount As Integer = 0
        Dim intBeforeSyoriMode As Integer = g_intDispMode

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            '「確定しますか？」メッセージを表示する
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

                '文書番号（認可）の入力チェック
                If clsCommon.CheckSetValue(txtCBunSyoNoOk.Text) = False Then
                    ' The document number must pass CheckSetValue before anything is written; the
                    ' warning names the field and the handler returns with the mode unchanged.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return
                End If

                '文書番号（認可）の入力バイト数チェック
                If clsCommon.CheckByteCount(txtCBunSyoNoOk.Text, 40) = False Then
                    ' 40 is the byte limit passed to CheckByteCount and also filled into MSG_008;
                    ' an over-long number stops the confirm before UpdateDB.
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_008", "文書番号", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Return
                End If

                'タブ文字チェック
                If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                    ' If any text control on the form contains a tab character the confirm stops
                    ' here, before UpdateDB.
                    Return
                End If

                'データベース更新
                If UpdateDB(intUpdateCount) = True Then
                    ' On success the report parameter at index 4 receives the confirmed serial
                    ' number, both data sets are cleared and the confirmed rows are reloaded in
                    ' eDecide mode, which also fills T_SHINSEIINFO_BEF_KINGAKU, before btnFileOut
                    ' is shown.
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)

                    'ファイル出力
                    g_alReportsParam(4) = g_intStateSerialNo

                    'グリッドの初期化
                    g_dstData.Clear()
                    g_dstCopy.Clear()

                    'データサーチ
                    g_intDispMode = enDispMode.eDecide
                    ' No credit flag is passed, so the default "0" keeps the group and unit tables
                    ' empty in the reloaded view.
                    DataSearch(g_dstData, g_intDispMode)
                    'データをセット
                    setDataGridView()
                    'ファイル出力ボタンの表示
                    setDisplayMode(g_intDispMode)

                Else
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The mode saved before the attempt is restored, so the buttons return to what
                    ' they were before the confirm.
                    g_intDispMode = intBeforeSyoriMode

                    ' ボタンの表示設定
                    setDisplayMode(g_intDispMode)
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 閉じるボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>フォームを閉じる</remarks>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

        '「終了しますか？」メッセージを表示する
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_011", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then
            'フォームを閉じる
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)

    End Sub

    ''' <summary>
    ''' ファイル出力ボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFileOut_Click(sender As Object, e As EventArgs) Handles btnFileOut.Click

        Dim formFP As frmCMFP010001     'レポートプレビュー画面
        ' Starts True; eDecide keeps it True and eDisp sets it False before the preview form
        ' receives it, and any other mode keeps the default.
        Dim blnisDirectExport As Boolean = True
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnFileOut_Click：開始", Nothing)
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)
            ' Only a browse view (eDisp) offers the optional check-and-update step. Answering No
            ' still opens the preview below; a failed input check leaves via Exit Sub or Return
            ' without opening it, and an exception from the update goes to the Catch instead.
            If g_intDispMode = enDispMode.eDisp Then

                '「確定妥当性チェックを行いますか？」メッセージを表示する
                If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_012", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.YesNo, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                    '文書番号（認可）の未入力をチェックする。
                    If IsNothing(txtCBunSyoNoOk.Text) = True _
                    OrElse Trim(txtCBunSyoNoOk.Text) = "" Then
                        'メッセージを表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_007", "文書番号（認可）", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' Exit Sub inside the Try still runs Finally, so the progress indicator is
                        ' hidden and the end-trace line is written.
                        Exit Sub
                    End If

                    'バイト数チェック
                    If clsCommon.CheckByteCount(Me.txtCBunSyoNoOk.Text, 40) = False Then
                        'メッセージを表示
                        Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_008", "文書番号（認可）", "40", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        ' This byte-count message is looked up under the clsCsvCommon message key
                        ' rather than FRM_ID; the 40-byte limit is the same as in btnDecide_Click.
                        Exit Sub
                    End If

                    'タブチェック
                    If clsCommon.ContainsVbTabInTextControl(Me, False) = True Then
                        Return
                    End If

                    ' UpdateShinseiInfo writes the notice date and document number to each
                    ' application row now loaded in g_dstData, that is each row of the browse
                    ' result, in one transaction; either result is reported and the preview still
                    ' opens.
                    If UpdateShinseiInfo() = True Then
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_013", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If

                End If
            End If

            If g_intDispMode = enDispMode.eDecide Then
                blnisDirectExport = True
            ElseIf g_intDispMode = enDispMode.eDisp Then
                blnisDirectExport = False
            End If


            '帳票プレビュー画面オープン
            formFP = New frmCMFP010001(g_alReportID, g_alReportsParam, blnisDirectExport)
            formFP.ShowDialog()
            formFP.Dispose()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            '初期表示
            Cursor.Current = Cursors.Default
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnFileOut_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks>すべてのオブジェクトをクリアする</remarks>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '最大化
            WindowState = FormWindowState.Maximized

            '処理対象年度と学校名称の初期化
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            ' The labels show the processing year and school name held in clsDefine; the queries
            ' use the integer form _intShoriNendo for TARGET_YEAR.
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName
            '文書番号をクリアする
            txtCBunSyoNoOk.Clear()
            '通知日をクリアする
            dtpNoticeDay.Text = ""

        Catch ex As Exception
            ' These helpers rethrow with Throw ex, so their errors reach the calling handler's
            ' Catch and clsCommon.subException; subInit's caller is the Load handler.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 表示のコントロール
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <remarks></remarks>
    Private Sub setDisplayMode(p_intDispMode As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDisplayMode：開始", Nothing)

            ' Column 3 is frozen in all four modes; a value outside the enum matches no Case and
            ' leaves buttons and columns as they were.
            Select Case p_intDispMode
                Case enDispMode.eDefault
                    btnDecide.Hide()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eCsvIn
                    ' eCsvIn is the only case that shows btnDecide.
                    btnDecide.Show()
                    btnFileOut.Hide()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDecide
                    btnDecide.Hide()
                    ' eDecide and eDisp look the same here; they differ only in btnFileOut_Click,
                    ' which offers the update step and a non-direct export in eDisp.
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

                Case enDispMode.eDisp
                    btnDecide.Hide()
                    btnFileOut.Show()
                    dgvList.Columns(3).Frozen = True

            End Select

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDisplayMode：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' データグリッド表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setDataGridView()
        Dim strCertificationId As String = ""
        Dim strShinseiCreditFlag As String = ""
        Dim drSelectBaseRows() As DataRow
        Dim drSelectBaseRowsCopy() As DataRow
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            dgvList.Rows.Clear()
            ' Scroll bars are switched off while rows are added and switched back on after the
            ' loop completes.
            dgvList.ScrollBars = ScrollBars.None

            ' One grid row per T_SHINSEIINFO row, in the order the select query returned them. For
            ' each, the base rows with the same CERTIFICATION_ID are taken from both g_dstData and
            ' g_dstCopy and element (0) is used, so each application row needs a matching base row
            ' in both sets; when several match, the first wins.
            For intCntr As Integer = 0 To (g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1)
                strCertificationId = g_dstData.Tables("T_SHINSEIINFO").Rows(intCntr)("CERTIFICATION_ID").ToString()
                drSelectBaseRows = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")
                drSelectBaseRowsCopy = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                With g_dstData.Tables("T_SHINSEIINFO")

                    '単位制フラグの取得
                    If drSelectBaseRows(0)("CREDIT_FLAG") = "1" Then
                        ' Only a CREDIT_FLAG of "1" is translated through the code master; any
                        ' other value leaves the credit column blank.
                        strShinseiCreditFlag = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drSelectBaseRows(0)("CREDIT_FLAG").ToString)
                    Else
                        strShinseiCreditFlag = ""
                    End If

                    'データグリッドのセット
                    Dim dgvListRowCollection As DataGridViewRowCollection = dgvList.Rows
                    ' Thirteen values in grid-column order: id, application kind, status from the
                    ' copy, name, course, credit text, SETVALUE5, START_YM and DATE1 through
                    ' cnvDateYearMonth, SETVALUE under C_CATEGORY_SYOUMETSU_RIYUU, BIKOU,
                    ' SETVALUE2 and SETVALUE3. Adding or moving a designer column requires
                    ' changing this list to match.
                    dgvListRowCollection.Add(strCertificationId _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, .Rows(intCntr)("APPLY_KUBUN").ToString) _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drSelectBaseRowsCopy(0)("CERTIFICATE_STATUS").ToString) _
                    , drSelectBaseRows(0)("NAME").ToString _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drSelectBaseRows(0)("COURSE").ToString) _
                    , strShinseiCreditFlag _
                    , clsCommon.cnvDateYearMonth(.Rows(intCntr)("SETVALUE5").ToString) _
                    , clsCommon.cnvDateYearMonth(.Rows(intCntr)("START_YM").ToString) _
                    , clsCommon.cnvDateYearMonth(drSelectBaseRows(0)("DATE1").ToString) _
                    , clsCommon.ConvCodeMaster(C_CATEGORY_SYOUMETSU_RIYUU, .Rows(intCntr)("SETVALUE").ToString) _
                    , .Rows(intCntr)("BIKOU").ToString _
                    , .Rows(intCntr)("SETVALUE2").ToString _
                    , .Rows(intCntr)("SETVALUE3").ToString)
                End With
            Next intCntr

            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データテーブル作成処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitMakeTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：開始", Nothing)

            ' Runs once from Load; each table's columns come from the school file's schema via
            ' funcGetDBTableSchema, and later code finds the tables by the same names used here.
            g_dstData = New DataSet

            ' Every select returns the base table's ROWID under the alias ROW_ID, so each table
            ' gets an extra Decimal ROW_ID column for that value.
            Dim dtStateManage As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            'A-1で作成していないカラムを追加
            dtStateManage.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtShinseiInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            'A-1で作成していないカラムを追加
            dtShinseiInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityo_Base As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            'A-1で作成していないカラムを追加
            dtJksDaityo_Base.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            ' The base table also needs STATUS because its select adds a constant STATUS column.
            dtJksDaityo_Base.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityo_State As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            'A-1で作成していないカラムを追加
            dtJksDaityo_State.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityo_Detail As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            'A-1で作成していないカラムを追加
            dtJksDaityo_Detail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))


            Dim dtJksDaityo_Teishi As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            'A-1で作成していないカラムを追加
            dtJksDaityo_Teishi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtJksDaityo_Units As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            'A-1で作成していないカラムを追加
            dtJksDaityo_Units.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtGroupInfo As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            'A-1で作成していないカラムを追加
            dtGroupInfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            Dim dtShinseiInfoBefKingaku As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO_BEF_KINGAKU")
            'A-1で作成していないカラムを追加
            dtShinseiInfoBefKingaku.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            ' Tables are added to g_dstData only after all nine schemas were read, so a failure in
            ' any schema read leaves g_dstData as an empty DataSet.
            g_dstData.Tables.Add(dtStateManage)
            g_dstData.Tables.Add(dtShinseiInfo)
            g_dstData.Tables.Add(dtJksDaityo_Base)
            g_dstData.Tables.Add(dtJksDaityo_State)
            g_dstData.Tables.Add(dtJksDaityo_Detail)
            g_dstData.Tables.Add(dtJksDaityo_Teishi)
            g_dstData.Tables.Add(dtJksDaityo_Units)
            g_dstData.Tables.Add(dtGroupInfo)
            g_dstData.Tables.Add(dtShinseiInfoBefKingaku)

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データベース検索
    ''' </summary>
    ''' <param name="p_dstData">取得結果を返す参照渡しのデータセット</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef p_dstData As DataSet, p_intDispMode As Integer, Optional p_strCreditFlag As String = "0", Optional p_strCertificationIdList As String = "")
        ' Convenience overload: opens its own connection on the school file, runs the search and
        ' closes it in Finally; the Using block disposes it afterwards.
        Using dbAcr As New clsDBCommon()
            Try
                dbAcr.Open(g_strSchoolFile)
                Call DataSearch(dbAcr, p_dstData, p_intDispMode, p_strCreditFlag, p_strCertificationIdList)
            Catch ex As Exception
                Throw ex
            Finally
                dbAcr.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' データベース検索
    ''' </summary>
    ''' <param name="p_dstData">取得結果を返す参照渡しのデータセット</param>
    ''' <remarks></remarks>
    Private Sub DataSearch(ByRef dbAcr As clsDBCommon, ByRef p_dstData As DataSet, p_intDispMode As Integer, Optional p_strCreditFlag As String = "0", Optional p_strCertificationIdList As String = "")

        Dim objDrow As DataRow
        ' Fetches T_SHINSEIINFO first and the dependent tables only if that returned rows, each
        ' with SQL built for the same mode and id list. CsvFileInput calls it once per batch of up
        ' to 100 ids without clearing in between, so it relies on each Fill adding rows to what
        ' earlier batches loaded.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始", Nothing)

            'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
            dbAcr.Fill(CreateSQL_SelectShinseiInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO"))

            ' With no application rows the other tables are not queried and keep whatever they
            ' held, which after the callers' Clear is nothing.
            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then
                'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_BASE"))

                'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                dbAcr.Fill(CreateSQL_SelectJksDaityo_State(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_STATE"))

                'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Detail(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_DETAIL"))

                'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                dbAcr.Fill(CreateSQL_SelectJksDaityo_Teishi(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_TEISHI"))

                ' Group and unit rows are fetched only when the passed flag is "1" and the mode is
                ' not eCsvIn, so during an import T_GROUP_INFO stays empty.
                If p_strCreditFlag = "1" AndAlso p_intDispMode <> enDispMode.eCsvIn Then
                    'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                    dbAcr.Fill(CreateSQL_SelectGroupInfo(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_GROUP_INFO"))
                    'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                    dbAcr.Fill(CreateSQL_SelectJksDaityo_Tanni(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_JKSDAITYO_UNITS"))
                End If

                ' Only the post-confirm reload (eDecide) fills T_SHINSEIINFO_BEF_KINGAKU.
                If p_intDispMode = enDispMode.eDecide Then
                    'ｼｮｰﾄｶｯﾄSQL文作成・取得処理呼出し
                    dbAcr.Fill(CreateSQL_SelectShinseiInfo_BefKingaku(p_intDispMode, p_strCertificationIdList), p_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU"))
                End If

                '(20140700) クエリーで9999/12/01に変換する。画面で表示する為
                If p_intDispMode = enDispMode.eDecide OrElse p_intDispMode = enDispMode.eDisp Then
                    For Each objDrow In p_dstData.Tables("T_SHINSEIINFO").Rows
                        ' Both sides are strings formatted with the current culture, so a row
                        ' matches only when START_YM converts to the same text as the date
                        ' literal; matching rows get DBNull, so the value passed to the grid is
                        ' empty.
                        If objDrow.Item("START_YM").ToString() = CDate("9999/12/01").ToString() Then
                            objDrow.Item("START_YM") = DBNull.Value
                        End If
                    Next
                End If

            End If

            ' The copy is replaced after each call, so after a batched import it reflects every
            ' batch loaded so far.
            g_dstCopy = p_dstData.Copy
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' 認可フラグがオンの申請情報テーブル、資格状況変更届情報テーブルの更新処理(文書番号入力）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UpdateShinseiInfo() As Boolean

        ' Called from btnFileOut_Click in eDisp: inside one transaction it issues one UPDATE per
        ' loaded T_SHINSEIINFO row, changing only SETVALUE9 and SETVALUE10, and returns True after
        ' the commit.
        UpdateShinseiInfo = False
        'トランザクションオブジェクトの宣言
        Using dbAcr As New clsDBCommon()
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateShinseiInfo：開始", Nothing)

                'データベースのオープン
                dbAcr.Open(g_strSchoolFile)

                dbAcr.BeginTransaction()

                'ＳＱＬの発行
                For Each objDrow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows
                    ' Each UPDATE is keyed on the row's CERTIFICATION_ID and SERIAL_NUMBER, with
                    ' the date and document number read from the form controls at this moment.
                    dbAcr.Execute(CreateSQL_UpdateShinseiInfo_FileOut(objDrow))
                Next

                dbAcr.Commit()

                UpdateShinseiInfo = True

            Catch ex As Exception
                ' A failing UPDATE rolls back every statement of the batch and the exception is
                ' rethrown to btnFileOut_Click's Catch, so no row keeps a partial change.
                dbAcr.Rollback() 'トランザクションのロールバック
                Throw ex
            Finally
                dbAcr.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateShinseiInfo：終了", Nothing)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' CSVファイルの取込み
    ''' </summary>
    ''' <param name="p_strFileName">ファイル名</param>
    ''' <remarks></remarks>
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean

        Dim alCsvline As New ArrayList
        Dim alCertificationId As New ArrayList
        Dim blnExists As Boolean
        Dim blnCheck As Boolean
        Dim blnCheckSerialNo As Boolean
        Dim hsSerialNo As New Hashtable
        Dim strBeforeCertificationId As String = ""
        Dim intLoopCnt As Integer = 0
        Dim strCertificationId As String = ""

        ' The result starts True and is turned False on each rejection path; exceptions set it
        ' False too but are rethrown to btnCsvIn_Click.
        CsvFileInput = True
        blnCheck = False
        blnCheckSerialNo = False

        blnExists = False
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CsvFileInput：開始", Nothing)

            ' Reads the file into alCsvline as clsCsvCommon.csvInHenkouShinsei records; a False
            ' result takes the Else branch with MSG_016.
            blnExists = clsCsvCommon.InputCSV(9, p_strFileName, alCsvline, 0, "")

            If blnExists Then

                ' Record 0 supplies the file name and serial numbers and per-record processing
                ' starts at index 3, so files with fewer than four records are rejected without a
                ' message of their own.
                If alCsvline.Count < 4 Then
                    Return False
                End If

                ' The mode is switched to eCsvIn before any query because the select builders pick
                ' their filter branch from the mode passed in, and the tables are cleared so the
                ' batches start from nothing.
                g_intDispMode = enDispMode.eCsvIn
                g_dstData.Clear()

                With CType(alCsvline.Item(0), clsCsvCommon.csvInHenkouShinsei)

                    g_strInCsvName = .strCSVFileName
                    ' strSinSeiKai and strSyuuseiKai are assigned to Integer fields, so a
                    ' non-numeric value raises a conversion error that ends the import through the
                    ' Catch.
                    g_intStateSerialNo = .strSinSeiKai
                    g_intModifyNo = .strSyuuseiKai

                    alCertificationId.Clear()

                    For Each csvData As clsCsvCommon.csvInHenkouShinsei In alCsvline
                        If clsCommon.CheckSetValue(csvData.strCertificationId) AndAlso _
                           clsCommon.CheckSetValue(csvData.strShinseiSerialNumber) Then
                            ' Only records with both a certification id and an application serial
                            ' number take part. Hashtable.Add throws on a repeated key, so the
                            ' same certification id appearing twice with both fields set aborts
                            ' the import via the Catch; the id list keeps each id once.
                            hsSerialNo.Add((csvData.strCertificationId), CInt((csvData.strShinseiSerialNumber)))
                            If alCertificationId.Contains(csvData.strCertificationId) = False Then
                                alCertificationId.Add(csvData.strCertificationId)
                                g_strCreditFlag = csvData.strCreditFlag
                            End If
                        End If
                    Next

                    ' Sorting puts the ids in ascending order, so the batches are queried in that
                    ' order.
                    alCertificationId.Sort()


                    '受給者証番号指定、受理年月日指定の該当がある場合
                    blnCheckSerialNo = clsCsvCommon.CheckSerialNoForSC(g_strSchoolFile, g_intStateSerialNo, hsSerialNo, True, False)


                    ' CheckSerialNoForSC receives the school file, the state serial number and the
                    ' id-to-serial table; when it returns False the import is rejected with no
                    ' message here.
                    If Not blnCheckSerialNo Then
                        Return False
                    End If


                    ' Builds a quoted, comma-separated IN list and flushes it every 100 ids or at
                    ' the last id. With 250 ids the queries run for ids 1-100, 101-200 and
                    ' 201-250; an id ABC yields 'ABC', and an embedded quote is doubled, as in
                    ' 'O''B'.
                    For intCntr As Integer = 0 To (alCertificationId.Count - 1)     'テーブル内の件数分
                        strCertificationId += "'" & Replace(CStr(alCertificationId.Item(intCntr)), "'", "''") & "', "  '証明書IDをセット
                        intLoopCnt += 1

                        If intLoopCnt = 100 OrElse intCntr = (alCertificationId.Count - 1) Then    '100件毎、またはデータの最終の時にDBにアクセスする

                            ' Cutting two characters removes the trailing comma and space, so 'A',
                            ' 'B', becomes 'A', 'B'.
                            strCertificationId = strCertificationId.Substring(0, (strCertificationId.Length - 2))       '最後の", "をカット
                            ' Each batch is appended to g_dstData by DataSearch, which also
                            ' refreshes g_dstCopy.
                            Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, strCertificationId)    'データ取得

                            intLoopCnt = 0
                            strCertificationId = ""
                        End If
                    Next intCntr

                    'チェック
                    If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                        ' No base row for any batch means nothing to register: the first sorted id
                        ' is named in MSG_017 and the mode returns to eDefault.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", CStr(alCertificationId.Item(0)), "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        g_intDispMode = enDispMode.eDefault
                        setDisplayMode(g_intDispMode)
                        Return False
                    End If

                    '他のデータを取得
                    For intJksDaityoCnt As Integer = 3 To (alCsvline.Count - 1)
                        ' Records from index 3 onward are matched to the loaded rows by
                        ' certification id. These records are not filtered by CheckSetValue, so a
                        ' record whose id was not queried above finds no base row and aborts the
                        ' import at the Else branch.
                        With CType(alCsvline.Item(intJksDaityoCnt), clsCsvCommon.csvInHenkouShinsei)
                            strBeforeCertificationId = .strCertificationId
                            Dim drSelectBaseRows() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strBeforeCertificationId & "'")
                            Dim drSelectShinseiInfoRows() As DataRow = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & strBeforeCertificationId & "'")
                            Dim drSelectGroupInfoRows() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & strBeforeCertificationId & "'")

                            'キー項目とデータ（変更届情報）が存在する場合に行う
                            If drSelectBaseRows.Length > 0 Then
                                '(20140702) グループ情報が無い場合のみ変更する
                                If clsCommon.CheckSetValue(.strGroupName) = False Then
                                    ' The base status is taken from the CSV, the application
                                    ' STATUS becomes "3" and SETVALUE9 and SETVALUE10 come from
                                    ' the CSV. These edits live only in g_dstData; UpdateDB writes
                                    ' its own fixed values and form inputs instead of reading
                                    ' these columns.
                                    drSelectBaseRows(0)("CERTIFICATE_STATUS") = .strCertificateStatus           '資格状況
                                    drSelectShinseiInfoRows(0)("STATUS") = "3"                                  'ステータス
                                    drSelectShinseiInfoRows(0)("SETVALUE9") = .strShinseiSetValue9              '通知日
                                    drSelectShinseiInfoRows(0)("SETVALUE10") = .strShinseiSetValue10            '文書番号
                                End If
                            Else
                                ' A record without a loaded base row cancels the whole import:
                                ' both data sets are cleared, the loop is left and the function
                                ' returns False.
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", strBeforeCertificationId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                                g_intDispMode = enDispMode.eDefault
                                g_dstData.Clear()
                                g_dstCopy.Clear()
                                blnCheck = True
                                Exit For
                            End If

                        End With
                    Next intJksDaityoCnt

                    '条件を満たすレコードがない場合の処理
                    If blnCheck = True Then
                        ' Every rejection returns before AcceptChanges, the grid fill and the file
                        ' move below, so a rejected file stays in the input folder and can be
                        ' imported again.
                        Return False
                    End If
                    'CSV展開により生成されたデータセットの状態を更新(新規レコードを作成する直前に使用する)
                    g_dstData.AcceptChanges()

                    '一覧にデータをセット
                    setDataGridView()

                    'CSVファイルを移動する
                    Call clsCsvCommon.funcRemoveFolderCSV(p_strFileName) 'ファイルパス

                End With

            Else
                ' InputCSV returning False ends the import with MSG_016; the tables stay as
                ' cleared by btnCsvIn_Click.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                CsvFileInput = False
            End If

        Catch ex As Exception
            CsvFileInput = False
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CsvFileInput：終了", Nothing)
        End Try


    End Function

    ''' <summary>
    ''' データベース更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean
        ' Runs the confirm as one transaction: first the T_STATE_MANAGE row of the imported batch,
        ' then for each loaded application row its T_SHINSEIINFO row and its T_JKSDAITYO_BASE row.
        ' The values written are fixed literals plus the notice-date and document-number controls.
        ' p_intUpdateCount grows by one per application row.
        UpdateDB = False


        Using dbAcr As New clsDBCommon()
            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDB：開始", Nothing)

                'データベースのオープン
                dbAcr.Open(g_strSchoolFile)

                ' The transaction starts before the state update so the state row and all
                ' application and base rows commit or roll back together.
                dbAcr.BeginTransaction()

                'ステート管理テーブルのステータスを更新する
                dbAcr.Execute(CreateSQL_UpdateStateManage())

                ' For each loaded application row the base rows are looked up by certification id;
                ' if none were loaded, indexing (0) throws and the whole transaction is rolled
                ' back.
                For Each objDrow As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    Dim strCertificationId As String = objDrow.Item("CERTIFICATION_ID")
                    Dim JksDaityoBaseRows() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & strCertificationId & "'")

                    ' 申請情報テーブル更新
                    dbAcr.Execute(CreateSQL_UpdateShinseiInfo(objDrow))

                    ' JKS台帳基本情報テーブル更新
                    dbAcr.Execute(CreateSQL_UpdateJksDaityo_Base(JksDaityoBaseRows(0)))

                    p_intUpdateCount += 1

                Next

                ' Commit happens only after every statement succeeded, and UpdateDB returns True
                ' only then.
                dbAcr.Commit()
                UpdateDB = True

            Catch ex As Exception
                ' Any failure, including a notice date that cannot be converted, rolls back all
                ' statements and rethrows to btnDecide_Click's Catch.
                dbAcr.Rollback()

                Throw ex

            Finally
                dbAcr.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDB：終了", Nothing)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' ｽﾃｰﾄ管理テーブルの「ステータス」を更新
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateStateManage() As String

        ' Marks the batch's T_STATE_MANAGE row with STATUS '3' and the imported CSV name, stamping
        ' local time and user. The key is prefecture, school kind, school id, course, processing
        ' year and g_intStateSerialNo, the same state row the import queries used.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("UPDATE T_STATE_MANAGE ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine("     STATUS                  = '3'")
            sbSql.AppendLine("   , SHINSA_CSV_FILE_NAME    ='" & clsDBCommon.RpKg(g_strInCsvName) & "'")
            sbSql.AppendLine("   , UPDATE_DATE             =   datetime('now' , 'localtime') ")
            sbSql.AppendLine("   , UPDATE_USER_ID          = '" + clsDefine._strUserID + "' ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine(" WHERE ")
            sbSql.AppendLine("     TDFK_ID         = '" & clsDBCommon.RpKg(clsDefine._strTDFKCode) & "' ")
            sbSql.AppendLine(" AND SCHOOL_SYU      = '" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSql.AppendLine(" AND SCHOOL_ID       = '" & clsDefine._strSchoolCode & "' ")
            sbSql.AppendLine(" AND COURSE          = '" & clsDefine._strSchoolCource & "' ")
            sbSql.AppendLine(" AND TARGET_YEAR     = '" & clsDefine._intShoriNendo.ToString & "' ")
            ' SERIAL_NUMBER is compared as an unquoted number here, while the select builders
            ' quote it.
            sbSql.AppendLine(" AND SERIAL_NUMBER   = " & g_intStateSerialNo.ToString)

            CreateSQL_UpdateStateManage = sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報テーブルのSQL(更新)の作成
    ''' </summary>
    ''' <param name="p_drRow">取込データの１行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateShinseiInfo(ByVal p_drRow As DataRow) As String

        ' Keyed on CERTIFICATION_ID and the application's own SERIAL_NUMBER from the loaded row;
        ' sets STATUS '3', the notice date, the document number and the update stamp.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("UPDATE T_SHINSEIINFO ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine("     STATUS              = '3' ")
            ' The notice-date text is converted to Date and formatted yyyy/MM/dd with zero-padded
            ' month and day; text that is not a valid date throws and rolls back the whole
            ' confirm.
            sbSql.AppendLine("   , SETVALUE9           = '" + Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd") + "' ")
            sbSql.AppendLine("   , SETVALUE10          = '" + clsDBCommon.RpKg(txtCBunSyoNoOk.Text) + "' ")
            sbSql.AppendLine("   , UPDATE_DATE         =   datetime('now' , 'localtime') ")
            sbSql.AppendLine("   , UPDATE_USER_ID      = '" + clsDefine._strUserID + "' ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine(" WHERE ")
            sbSql.AppendLine("     CERTIFICATION_ID    = '" + clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) + "' ")
            sbSql.AppendLine(" AND SERIAL_NUMBER       = '" + clsDBCommon.RpKg(p_drRow("SERIAL_NUMBER")) + "' ")

            CreateSQL_UpdateShinseiInfo = sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' JKS台帳基本情報テーブルのSQL(更新)の作成
    ''' </summary>
    ''' <param name="p_drRow">取込データの１行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksDaityo_Base(ByVal p_drRow As DataRow) As String

        ' Sets CERTIFICATE_STATUS to the fixed code '81'. Only the certification id is read from
        ' the passed row, so the UPDATE affects every T_JKSDAITYO_BASE row of that id for the
        ' current school kind and school id.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine("   CERTIFICATE_STATUS    = '81'")
            sbSql.AppendLine(" , UPDATE_DATE           = datetime('now' , 'localtime') ")
            sbSql.AppendLine(" , UPDATE_USER_ID        = '" + clsDefine._strUserID + "' ")
            sbSql.AppendLine(" WHERE CERTIFICATION_ID  = '" + clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) + "' ")
            sbSql.AppendLine(" AND SCHOOL_SYU          = '" + clsDBCommon.RpKg(clsDefine._strSchoolShu) + "' ")
            sbSql.AppendLine(" AND SCHOOL_ID           = '" + clsDefine._strSchoolCode + "' ")
            CreateSQL_UpdateJksDaityo_Base = sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 申請情報テーブルのSQL(更新)の作成
    ''' </summary>
    ''' <param name="p_drRow">取込データの１行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateShinseiInfo_FileOut(ByVal p_drRow As DataRow) As String

        ' Same key as CreateSQL_UpdateShinseiInfo but writes only SETVALUE9 and SETVALUE10,
        ' leaving STATUS, UPDATE_DATE and UPDATE_USER_ID unchanged.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("UPDATE T_SHINSEIINFO ")
            sbSql.AppendLine(" SET ")
            sbSql.AppendLine("     SETVALUE9           = '" + Format(CType(dtpNoticeDay.Text, Date), "yyyy/MM/dd") + "' ")
            sbSql.AppendLine("   , SETVALUE10          = '" + clsDBCommon.RpKg(txtCBunSyoNoOk.Text) + "' ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine(" WHERE ")
            sbSql.AppendLine("     CERTIFICATION_ID    = '" + clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID")) + "' ")
            sbSql.AppendLine(" AND SERIAL_NUMBER       = '" & p_drRow("SERIAL_NUMBER") & "' ")
            CreateSQL_UpdateShinseiInfo_FileOut = sbSql.ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' JKS台帳基本情報テーブル検索SQLの作成
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCertificationIdList">証明書ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' All select builders share this frame: T_JKSDAITYO_BASE inner-joined to T_SHINSEIINFO on
        ' certification id and to T_STATE_MANAGE on the application's SCHOOL_SERIAL_NUMBER, so a
        ' base row appears once per matching application row. This one adds the base ROWID as
        ' ROW_ID and a constant STATUS column.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' CInt(1) is concatenated inside quotes, so the STATUS column holds the literal '1'
            ' for every row.
            sbSql.AppendLine("    ,'" & CInt(1) & "' AS STATUS ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")

            ' eCsvIn: the imported batch's state row, APPLY_KUBUN '06' and application STATUS '1',
            ' restricted to the passed id list. eDecide: same state row, APPLY_KUBUN '06' and
            ' STATUS '3'. eDisp: as eDecide without the serial number, covering every batch of the
            ' year.
            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If
            ' Sorting by certification id gives the same order as the application select in the
            ' eCsvIn and eDecide modes.
            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            CreateSQL_SelectJksDaityo_Base = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' JKS台帳資格状況テーブル検索SQLの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_State(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Same frame as the base select plus a LEFT JOIN to T_JKSDAITYO_STATE, so a base row
        ' without state rows still yields one row whose state columns are null; the eCsvIn branch
        ' here does not test APPLY_KUBUN.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_JKSDAITYO_STATE.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("LEFT JOIN ")
            sbSql.AppendLine("     T_JKSDAITYO_STATE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            ' Ordered by certification id and then TARGET_YEAR, giving each id's state rows year
            ' by year.
            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_STATE.TARGET_YEAR")


            CreateSQL_SelectJksDaityo_State = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    '''　JKS台帳詳細情報テーブル取得SQLの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Detail(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Same pattern as the state select, for T_JKSDAITYO_DETAIL: the LEFT JOIN keeps base rows
        ' without detail rows, and rows come ordered by id and TARGET_YEAR.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("LEFT JOIN ")
            sbSql.AppendLine("     T_JKSDAITYO_DETAIL ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_DETAIL.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Detail = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' JKS台帳停止情報テーブル取得SQLの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Teishi(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Unlike the state and detail selects, T_JKSDAITYO_TEISHI is inner-joined, so only ids
        ' that have T_JKSDAITYO_TEISHI rows return anything; rows are ordered by id and
        ' TARGET_YEAR.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_JKSDAITYO_TEISHI.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_JKSDAITYO_TEISHI ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_TEISHI.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Teishi = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報テーブル検索SQLの作成
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCertificationIdList">証明書ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Application rows with the base ROWID as ROW_ID, filtered as in the other builders; the
        ' eCsvIn branch checks STATUS '1' and the id list but not APPLY_KUBUN.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_SHINSEIINFO.* ")
            sbSql.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            ' The browse view orders by state serial number first, so rows of different batches
            ' appear grouped in the grid; other modes order by certification id only.
            If p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine("ORDER BY ")
                sbSql.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID")
            Else
                sbSql.AppendLine("ORDER BY ")
                sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")
            End If

            CreateSQL_SelectShinseiInfo = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報テーブル検索SQLの作成
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCertificationIdList">証明書ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo_BefKingaku(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Ignores the mode and id list and always applies the confirmed-batch filter of serial
        ' number, APPLY_KUBUN '06' and STATUS '3'; DataSearch calls it only in eDecide.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO_BEF_KINGAKU ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            ' Matched on both certification id and the application's SERIAL_NUMBER, so each row
            ' belongs to one specific application rather than to every application of the id.
            sbSql.AppendLine(" AND T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("WHERE ")
            sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
            sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
            sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
            sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
            sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
            sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
            sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
            sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID")

            CreateSQL_SelectShinseiInfo_BefKingaku = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' グループ情報テーブル検索SQLの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectGroupInfo(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Group rows through an inner join, so ids without T_GROUP_INFO rows contribute nothing;
        ' rows are ordered by id and GROUP_ID.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_GROUP_INFO.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN")
            sbSql.AppendLine("     T_GROUP_INFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID")

            CreateSQL_SelectGroupInfo = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' JKS台帳単位テーブル取得SQLの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Tanni(p_intDispMode As Integer, Optional p_strCertificationIdList As String = "") As String

        ' Unit rows through a LEFT JOIN, so base rows without T_JKSDAITYO_UNITS rows still produce
        ' a null-filled row; ordered by id, GROUP_ID and TARGET_YEAR. Like the group select,
        ' DataSearch runs it only when the credit flag is "1" outside eCsvIn.
        Try
            Dim sbSql As New Text.StringBuilder

            sbSql.AppendLine("SELECT ")
            sbSql.AppendLine("     T_JKSDAITYO_UNITS.* ")
            sbSql.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSql.AppendLine("FROM ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_SHINSEIINFO ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("INNER JOIN ")
            sbSql.AppendLine("     T_STATE_MANAGE ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER")
            sbSql.AppendLine(" ")
            sbSql.AppendLine("LEFT JOIN")
            sbSql.AppendLine("     T_JKSDAITYO_UNITS ")
            sbSql.AppendLine(" ON ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID ")

            If p_intDispMode = enDispMode.eCsvIn Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '1'")
                sbSql.AppendLine(" AND T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & p_strCertificationIdList & ")")
            ElseIf p_intDispMode = enDispMode.eDecide Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID          = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU       = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID        = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE           = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR      = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER    = '" + CStr(g_intStateSerialNo) + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN       = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS            = '3'")
            ElseIf p_intDispMode = enDispMode.eDisp Then
                sbSql.AppendLine(" ")
                sbSql.AppendLine("WHERE ")
                sbSql.AppendLine("     T_STATE_MANAGE.TDFK_ID      = '" + clsDefine._strTDFKCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = '" + clsDefine._strSchoolShu + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = '" + clsDefine._strSchoolCode + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.COURSE       = '" + clsDefine._strSchoolCource + "'")
                sbSql.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = '" + clsDefine._intShoriNendo.ToString + "'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN   = '06'")
                sbSql.AppendLine(" AND T_SHINSEIINFO.STATUS        = '3'")
            End If

            sbSql.AppendLine("ORDER BY ")
            sbSql.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, T_JKSDAITYO_UNITS.GROUP_ID, T_JKSDAITYO_UNITS.TARGET_YEAR")

            CreateSQL_SelectJksDaityo_Tanni = sbSql.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
