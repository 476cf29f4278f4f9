Option Explicit On

Imports System.Text

''' <summary>
''' 支給情報変更登録
''' </summary>
''' <remarks>
''' 学校の受給者情報変更申請のうち、変更届「05」（変更：氏名・ふりがな・生年月日・住所・支給期間）と
''' 「07」（限度額見直し：授業料・減免額）の申請CSV（CSVIn\05_変更\*_A-14.csv）を取り込み、
''' 受給者台帳（T_JKSDAITYO_*）、申請情報、状態管理を更新する。
''' 「02」「03」「06」「11」は支給停止・支給再開・資格消滅・資格消滅取消の各登録画面が扱う。
''' </remarks>
Public Class frmPRMD040001

#Region "Const Area"
    '画面ID
    Private Const FRM_ID As String = "frmPRMD040001"
    '画面名称
    Private Const FRM_NAME As String = "支給情報変更登録"

    ' カテゴリ
    Private Const C_CATEGORY_COURSE As String = "課程"                      '学校種・課程のカテゴリ
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"             '変更届
    Private Const C_CATEGORY_STATUS As String = "ステータス"                'ステータス
    ''' <summary>
    ''' Used only when the ledger's CREDIT_FLAG is "1"; any other value leaves the credit column of
    ''' the grid empty instead of converting it.
    ''' </summary>
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"         '単位制フラグのカテゴリ

    '取込CSVファイル名（末尾）
    Private Const C_CSV_SUFFIX As String = "_A-14.csv"

    'この画面で登録する変更届（05：変更、07：限度額見直し）
    Private Const C_APPLY_KUBUN_HENKOU As String = clsDefine.clsApplyKubun.HENKOU_TODOKE
    ''' <summary>
    ''' These two kinds bound the whole screen: CsvFileInput rejects a certification record of any
    ''' other kind, CreateSQL_WhereShinsei reads back only these two, and getCalcStartYm and
    ''' CalcData branch on whether a row carries the 07 kind.
    ''' </summary>
    Private Const C_APPLY_KUBUN_GENDO As String = clsDefine.clsApplyKubun.JUGYORYO_HENKOU

    'CSV取込み時に一度に検索する受給者数
    Private Const C_SEARCH_ID_COUNT As Integer = 100
#End Region

    ''' <summary>表示モード</summary>
    Private Enum enDispMode As Integer
        ''' <summary>
        ''' The mode decides both the Decide button (setDisplayMode shows it only in eCsvIn) and the
        ''' WHERE clause the query builders produce.
        ''' </summary>
        eDefault = 0                    '初期状態
        ''' <summary>
        ''' In this mode ledgers are looked up by the certification IDs read from the CSV instead of
        ''' by registered applications, and group and unit rows are not read from the database.
        ''' </summary>
        eCsvIn = 1                      'CSV取込み後
        ''' <summary>
        ''' Set by UpdateDB after writing; reads are narrowed to the state-management serial number
        ''' of the file just confirmed.
        ''' </summary>
        eDecide = 2                     '確定後
        ''' <summary>
        ''' Lists every registered 05/07 application of the processing year for this school and
        ''' course, whatever its serial number.
        ''' </summary>
        eDisp = 3                       '表示後
    End Enum

#Region "Variable Area"
    ''' <summary>
    ''' Working data shown in the grid and written by UpdateDB: after an import its ledger rows hold
    ''' the CSV values plus recalculated amounts, and its application rows carry the CSV application
    ''' fields.
    ''' </summary>
    Private g_dstData As DataSet                                    'データセット
    ''' <summary>
    ''' Replaced by a copy of g_dstData at the end of each DataSearch, so during an import it keeps
    ''' the database values from before the CSV was applied; recalculation reads old fees and end
    ''' dates from it, the grid shows the old status from it, and UpdateDB builds the before-change
    ''' amount tables from its detail rows.
    ''' </summary>
    Private g_dstCopy As DataSet                                    'データセット（DB上の値）
    ''' <summary>
    ''' Every handler sets this before calling setDisplayMode, and DataSearch receives it to pick
    ''' its SQL.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault          '表示モード
    ''' <summary>
    ''' Read once at load for the school type and course; only row 0 is used, for MONTH_GENDO here
    ''' and UNIT_GENDO and YEAR_GENDO_UNITS in CalcDataUnit.
    ''' </summary>
    Private g_drGendoMaster() As DataRow                            '限度額マスタ
    ''' <summary>
    ''' Kept as text and converted with CDec every time CalcData runs.
    ''' </summary>
    Private g_strGendogaku As String = Nothing                      '限度額(月)
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath '学校DBファイル
    Private g_strMasterFile As String = clsCommon.getMasterFilePath 'マスタDBファイル
    ''' <summary>
    ''' Both this folder and its 99 subfolder are checked before each import.
    ''' </summary>
    Private g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更") 'CSV取込フォルダ
    ''' <summary>
    ''' Taken from the CSV header and written as SHINSEI_CSV_FILE_NAME of the state-management row.
    ''' </summary>
    Private g_strInCsvName As String = ""                           '取込んだCSVファイル名
    ''' <summary>
    ''' Taken from the CSV header; UpdateDB deletes and re-inserts the state-management row under
    ''' this number and stores it as SCHOOL_SERIAL_NUMBER of each application, and the eDecide read
    ''' filters on it. Display does not reset it.
    ''' </summary>
    Private g_intStateSerialNo As Integer = 0                       '状態管理シリアル№
    ''' <summary>
    ''' Taken from the CSV header and written as MODIFY_TIMES; CInt throws if the header value is
    ''' not numeric.
    ''' </summary>
    Private g_intModifyNo As Integer = 0                            '修正回数
    ''' <summary>
    ''' Set during import and used for the whole file: it picks the recalculation method, whether
    ''' DataSearch loads groups and units, and whether UpdateDB writes the credit columns. Display
    ''' reuses the value left by the last import.
    ''' </summary>
    Private g_strCreditFlag As String = "0"                         '単位制だったら１、そうでない場合は０
    ''' <summary>
    ''' Overwritten from the first detail record when that record is a certification record;
    ''' otherwise it keeps its earlier value, which starts as the 05 kind.
    ''' </summary>
    Private g_strSyoriKbn As String = C_APPLY_KUBUN_HENKOU          '状態管理の処理区分（取込んだCSVの先頭の申請の変更届）
#End Region

#Region "イベント"

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    Private Sub frmPRMD040001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The order matters: setDisplayMode touches dgvList.Columns(3), and InitMakeTable must
        ' create g_dstData before any button handler calls Clear on it.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRMD040001_Load：開始", Nothing)

            '初期状態の設定
            subInit()

            '表示モードで命令ボタンの可視性を設定
            g_intDispMode = enDispMode.eDefault
            setDisplayMode(g_intDispMode)

            'DataGridViewコントロールの初期化
            clsCommon.dgvInitialize(dgvList, 1)

            'システム情報の初期化
            clsCommon.sysInitialize(Me)

            '限度額マスタの取得
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Row 0 is read without a count check, so an empty master result throws here and the
            ' Catch below reports it, skipping InitMakeTable.
            g_strGendogaku = g_drGendoMaster(0).Item("MONTH_GENDO").ToString

            'データセットの設定
            Call InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmPRMD040001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' CSV取込み
    ''' </summary>
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click

        ' Starts empty; funcMakeCSVFileName fills it through its argument before it is cut down to
        ' a search pattern.
        Dim strCsvFileName As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            ' The default button is Cancel; the grid and data set are cleared only after OK.
            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '画面クリア
                dgvList.Rows.Clear()
                ' Cleared before the folder checks, so any early exit below leaves an empty grid
                ' in default mode.
                g_dstData.Clear()

                'CSV取込みフォルダのチェック
                If clsCommon.funcCheckFolder(g_strCsvInputPath) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If
                ' The 99 subfolder for already-imported files must exist as well before any file
                ' is searched for.
                If clsCommon.funcCheckFolder(IO.Path.Combine(g_strCsvInputPath, "99_取込済みCSV")) = False Then
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '検索するファイル名（先頭15文字＋*_A-14.csv）
                clsCsvCommon.funcMakeCSVFileName(strCsvFileName)
                ' Keeps the first 15 characters of the generated name and appends a wildcard and
                ' the _A-14.csv suffix, so every file sharing that prefix matches; Substring
                ' throws if the generated name is shorter than 15 characters.
                strCsvFileName = strCsvFileName.Substring(0, 15) & "*" & C_CSV_SUFFIX

                'CSV格納フォルダ内に存在する最新のファイルパスを取得
                strCsvFileName = clsCommon.getLatestFilePath(g_strCsvInputPath, strCsvFileName)

                ' getLatestFilePath's result is tested with File.Exists, so no match ends here
                ' with a warning and default mode.
                If IO.File.Exists(strCsvFileName) = False Then
                    ' 対象ファイルが存在しない場合
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                'CSV取込処理
                If CsvFileInput(strCsvFileName) = True Then
                    ' Only a successful import enters eCsvIn, which is the single mode that shows
                    ' the Decide button.
                    g_intDispMode = enDispMode.eCsvIn
                    setDisplayMode(g_intDispMode)
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Else
                    ' A False result gets MSG_017 in addition to any warning CsvFileInput already
                    ' showed; a file with fewer than four records gets only this one.
                    g_intDispMode = enDispMode.eDefault
                    setDisplayMode(g_intDispMode)
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_017", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnCsvIn_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示（処理対象年度に登録済みの変更を表示する）
    ''' </summary>
    Private Sub btnDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisp.Click

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                '画面クリア
                dgvList.Rows.Clear()
                g_dstData.Clear()

                ' The mode is set before the search because the query builders choose the
                ' year-wide application filter from it.
                g_intDispMode = enDispMode.eDisp
                ' Passes the credit flag left by the last import (initially "0"), so group and
                ' unit rows are read only after a per-credit file has been imported in this
                ' session.
                Call DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, Nothing)

                ' The application query joins the ledger, so an empty ledger table means there are
                ' no application rows either.
                If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The grid is still refreshed below, which leaves it empty, and Decide stays
                    ' hidden.
                    g_intDispMode = enDispMode.eDefault
                End If

                'データグリッドにデータをセット
                Call setDataGridView()
                'ボタンの表示・非表示設定
                Call setDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDisp_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 確定
    ''' </summary>
    Private Sub btnDecide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecide.Click
        Dim intRowsAffected As Integer = 0
        ' Remembered so the buttons can be restored if UpdateDB returns False; UpdateDB itself
        ' switches the mode to eDecide before reloading.
        Dim intCurDispMode As Integer = g_intDispMode

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：開始", Nothing)

            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_006", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then

                ' On success UpdateDB has already reloaded g_dstData in eDecide mode, so the grid
                ' now shows what was written and Decide is hidden.
                If UpdateDB(intRowsAffected) = True Then
                    'データグリッドにデータをセット
                    Call setDataGridView()
                    'ボタンの表示・非表示設定
                    Call setDisplayMode(g_intDispMode)
                Else
                    clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage(FRM_ID, "MSG_009", "", "", ""), MessageBoxIcon.Error, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = intCurDispMode
                    setDisplayMode(g_intDispMode)
                End If

            End If

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            ' ボタン二度押し防止
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnDecide_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：開始", Nothing)

        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_010", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnClose_Click：終了", Nothing)
    End Sub

#End Region

#Region "画面処理"

    ''' <summary>
    ''' 初期設定
    ''' </summary>
    Private Sub subInit()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            'フォームサイズを最大化する
            Me.WindowState = FormWindowState.Maximized

            'ラベルセット
            lblTDFKName.Text = "都道府県名：" & clsDefine._strTDFKName
            lblTargetYear.Text = "処理対象年度：" & clsDefine._strShoriNendo
            lblSchool.Text = "学校名称：" & clsDefine._strSchoolName

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 表示モードでボタンコントロールの表示/非表示を設定します。
    ''' </summary>
    ''' <param name="p_intDispMode">表示モード</param>
    Private Sub setDisplayMode(ByVal p_intDispMode As Integer)
        ' Besides the Decide button, each call freezes the grid column at index 3, which under
        ' DataGridView rules also fixes every column to its left during horizontal scrolling.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDisplayMode：開始", Nothing)

            '確定ボタンはCSV取込み後のみ表示
            If p_intDispMode = enDispMode.eCsvIn Then
                ' Only eCsvIn shows Decide, so confirmation is possible only straight after a
                ' successful import.
                btnDecide.Show()
            Else
                btnDecide.Hide()
            End If

            '登録番号～生徒氏名を固定表示
            dgvList.Columns(3).Frozen = True

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDisplayMode：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 取得したデータをデータグリッドにセットする
    ''' </summary>
    Private Sub setDataGridView()
        Dim strCertificationId As String = ""
        Dim strCreditFlag As String = ""
        Dim strStartYm As String = ""
        Dim drJksDaityoBase() As DataRow
        Dim drCopyBase() As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：開始", Nothing)

            dgvList.Rows.Clear()
            ' Scrollbars are switched off while rows are added and restored at the end; an
            ' exception skips the restore.
            dgvList.ScrollBars = ScrollBars.None

            ' Rows follow the order of T_SHINSEIINFO: certification ID order after an import, and
            ' state serial number then ID after Display or Decide.
            With g_dstData.Tables("T_SHINSEIINFO")
                For i As Integer = 0 To .Rows.Count - 1

                    strCertificationId = .Rows(i).Item("CERTIFICATION_ID").ToString

                    '変更後の台帳（CSV取込み後はCSVの値）と、DB上の台帳（変更前のステータス）
                    drJksDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                    ' Each application row needs a ledger row in both g_dstData and g_dstCopy,
                    ' because the (0) indexes below throw on an empty Select. The status column
                    ' comes from this snapshot, so after an import it shows the database status
                    ' before the change, while the other columns show the CSV-updated row.
                    drCopyBase = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")

                    ' The credit flag is read from the ledger row, not from g_strCreditFlag.
                    If drJksDaityoBase(0).Item("CREDIT_FLAG").ToString = "1" Then
                        strCreditFlag = clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drJksDaityoBase(0).Item("CREDIT_FLAG").ToString)
                    Else
                        strCreditFlag = ""
                    End If

                    '開始年月（ダミー開始年月は空白）
                    strStartYm = .Rows(i).Item("START_YM").ToString
                    ' A dummy start month is what CreateSQL_InsertSinseiInfo stores for an
                    ' application without one; it is shown as blank instead of as a date.
                    If IsDummyStartYm(.Rows(i).Item("START_YM")) Then
                        strStartYm = ""
                    End If

                    ' The ten values are added by position, so their order must match the grid's
                    ' column order: ID, kind, status, name, course, credit flag, start month,
                    ' fees, reduction, remarks.
                    dgvList.Rows.Add(strCertificationId, _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_HENKOU_TODOKE, .Rows(i).Item("APPLY_KUBUN").ToString), _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drCopyBase(0).Item("CERTIFICATE_STATUS").ToString), _
                                     drJksDaityoBase(0).Item("NAME").ToString, _
                                     clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJksDaityoBase(0).Item("COURSE").ToString), _
                                     strCreditFlag, _
                                     clsCommon.cnvDateYearMonth(strStartYm), _
                                     clsCommon.convArbcharDecimal(drJksDaityoBase(0).Item("FEES").ToString), _
                                     clsCommon.convArbcharDecimal(drJksDaityoBase(0).Item("REDUCE_AMOUNT").ToString), _
                                     .Rows(i).Item("BIKOU").ToString)
                Next
            End With

            dgvList.ScrollBars = ScrollBars.Both

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]setDataGridView：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' データテーブルの作成
    ''' </summary>
    Private Sub InitMakeTable()
        Dim dtTable As DataTable

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：開始", Nothing)

            ' Called once at load; later handlers only Clear these tables, keeping their columns.
            g_dstData = New DataSet

            'DBのテーブル定義に、台帳（基本情報）のROWIDを持つROW_IDを加えて作成
            For Each strTableName As String In New String() {"T_STATE_MANAGE", "T_SHINSEIINFO", "T_JKSDAITYO_BASE", _
                                                               "T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_TEISHI", _
                                                               "T_JKSDAITYO_KASAN", "T_JKSDAITYO_UNITS", "T_GROUP_INFO", _
                                                               "T_SHINSEIINFO_BEF_KINGAKU", "T_SHINSEIINFO_BEF_KINGAKU_DTL"}
                ' Schemas come from the school database, so FillParam and the CSV mapping can
                ' address columns by name before any data is loaded.
                dtTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, strTableName)
                ' ROW_ID receives T_JKSDAITYO_BASE.ROWID in every select, which ties each row to
                ' its ledger; rows built during recalculation copy it from the ledger row.
                dtTable.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
                If strTableName = "T_JKSDAITYO_BASE" Then
                    ' STATUS exists only on the base table; the base select fills it with the
                    ' constant '1'.
                    dtTable.Columns.Add("STATUS", Type.GetType("System.Decimal"))
                End If
                g_dstData.Tables.Add(dtTable)
            Next

            ' Gives the snapshot the same empty schema, so code reading g_dstCopy works before the
            ' first search replaces it.
            g_dstCopy = g_dstData.Copy

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]InitMakeTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' ダミー開始年月（開始年月なし）かどうか
    ''' </summary>
    Private Function IsDummyStartYm(ByVal p_objStartYm As Object) As Boolean
        ' A missing value is treated as not dummy, so callers handle missing start months on their
        ' own.
        If clsCommon.CheckSetValue(p_objStartYm) = False Then
            Return False
        End If
        ' Both sides are compared as strings, so the match depends on the stored value converting
        ' to the same text as the dummy constant parsed with CDate.
        Return p_objStartYm.ToString = CDate(clsDefine.DUMMY_START_YM).ToString
    End Function

#End Region

#Region "CSV取込み"

    ''' <summary>
    ''' CSV取込み処理（変更申請CSV：InputCSV 9）
    ''' </summary>
    ''' <param name="p_strFileName">CSVファイルパス</param>
    ''' <returns>True:取込成功 False:取込失敗</returns>
    Private Function CsvFileInput(ByVal p_strFileName As String) As Boolean
        Dim csvInData As clsCsvCommon.csvInHenkouShinsei
        Dim alCsv As New ArrayList
        Dim alCertificationId As New ArrayList
        Dim alSearchId As New ArrayList
        Dim hstSerialNumber As New Hashtable
        Dim strCertificationId As String = ""
        Dim drBase() As DataRow
        Dim drShinsei() As DataRow

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CsvFileInput：開始", Nothing)

            ' Format 9 of clsCsvCommon.InputCSV parses the change-application layout into
            ' csvInHenkouShinsei records, one per element of alCsv.
            If clsCsvCommon.InputCSV(9, p_strFileName, alCsv, 0, "") = False Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_015", "", "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            'ヘッダー・設定者・学校の3行と明細がなければ終了
            If alCsv.Count < 4 Then
                ' Fewer than four records means no detail record follows the header, founder and
                ' school records; False is returned without a message of its own.
                Return False
            End If

            ' The mode must be eCsvIn before DataSearch runs below, so the queries look ledgers up
            ' by the CSV's IDs.
            g_intDispMode = enDispMode.eCsvIn
            g_dstData.Clear()

            'ヘッダー（ファイル名・申請回数・修正回数）
            csvInData = DirectCast(alCsv(0), clsCsvCommon.csvInHenkouShinsei)
            ' The header record supplies the file name, the state serial number and the
            ' modification count; CInt throws if either count is not numeric.
            g_strInCsvName = csvInData.strCSVFileName
            g_intStateSerialNo = CInt(csvInData.strSinSeiKai)
            g_intModifyNo = CInt(csvInData.strSyuuseiKai)

            '申請者ごとのシリアル№を収集
            For Each obj As Object In alCsv
                ' Every record is scanned, header and founder/school records included; only those
                ' with both a certification ID and an application serial number are collected.
                csvInData = DirectCast(obj, clsCsvCommon.csvInHenkouShinsei)
                If clsCommon.CheckSetValue(csvInData.strCertificationId) AndAlso clsCommon.CheckSetValue(csvInData.strShinseiSerialNumber) Then
                    ' Hashtable.Add throws when the same certification ID appears twice with a
                    ' serial number, which ends the import through the caller's Catch.
                    hstSerialNumber.Add(csvInData.strCertificationId, CInt(csvInData.strShinseiSerialNumber))
                    If alCertificationId.Contains(csvInData.strCertificationId) = False Then
                        alCertificationId.Add(csvInData.strCertificationId)
                        ' Overwritten for each new ID, so the flag of the last distinct ID in the
                        ' file is the one used for the whole import.
                        g_strCreditFlag = csvInData.strCreditFlag
                    End If
                End If
            Next
            ' Sorting makes the search batches, and so the T_SHINSEIINFO rows, follow
            ' certification ID order.
            alCertificationId.Sort()

            'シリアル№チェック
            If clsCsvCommon.CheckSerialNoForPR(g_strSchoolFile, g_intStateSerialNo, hstSerialNumber, True, False) = False Then
                ' The header's state serial number and each applicant's serial number are checked
                ' against the school database before anything is loaded; a failed check ends the
                ' import with nothing read.
                Return False
            End If

            '申請者のDB上の台帳を取得（100件ずつ）
            For i As Integer = 0 To alCertificationId.Count - 1
                alSearchId.Add(alCertificationId(i))
                ' A batch is searched when it reaches 100 IDs or at the last ID: 250 IDs give
                ' searches at i = 99, 199 and 249 with 100, 100 and 50 IDs. Each search appends to
                ' the same tables, and because DataSearch re-copies g_dstData into g_dstCopy, the
                ' final snapshot holds every batch.
                If alSearchId.Count = C_SEARCH_ID_COUNT OrElse i = alCertificationId.Count - 1 Then
                    DataSearch(g_dstData, g_intDispMode, g_strCreditFlag, alSearchId)
                    alSearchId.Clear()
                End If
            Next

            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 0 Then
                ' When none of the IDs has a ledger, only the first sorted ID is named in the
                ' warning.
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", CStr(alCertificationId(0)), "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '明細（4行目以降）を台帳・申請情報に反映
            For i As Integer = 3 To alCsv.Count - 1
                ' Detail records start at index 3, after the header, founder and school records.
                csvInData = DirectCast(alCsv(i), clsCsvCommon.csvInHenkouShinsei)
                strCertificationId = csvInData.strCertificationId

                drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")
                drShinsei = g_dstData.Tables("T_SHINSEIINFO").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'")

                ' A single detail whose ID has no ledger aborts the whole import and clears both
                ' data sets, so nothing partial is shown or confirmed.
                If drBase.Length = 0 Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_014", strCertificationId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_dstData.Clear()
                    g_dstCopy.Clear()
                    Return False
                End If

                ' A record without a group name is a certification record. A record with one is a
                ' group record, kept only when the file's credit flag is "1" and skipped
                ' otherwise.
                If Not clsCommon.CheckSetValue(csvInData.strGroupName) Then
                    '認定者情報レコード

                    'この画面で登録する変更届（05・07）以外は取り込まない
                    If csvInData.strShinseiApplyKubun <> C_APPLY_KUBUN_HENKOU AndAlso csvInData.strShinseiApplyKubun <> C_APPLY_KUBUN_GENDO Then
                        ' A kind other than 05 or 07 rejects the whole file, not just this record.
                        clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_018", strCertificationId, "", ""), MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                        g_dstData.Clear()
                        g_dstCopy.Clear()
                        Return False
                    End If

                    ' Only the first detail record decides the processing kind stored in state
                    ' management, even if later records carry the other kind.
                    If i = 3 Then
                        g_strSyoriKbn = csvInData.strShinseiApplyKubun
                    End If

                    '受給者台帳（変更後の値）
                    drBase(0).Item("CERTIFICATE_STATUS") = csvInData.strCertificateStatus
                    ' These values overwrite the ledger row in g_dstData only; g_dstCopy keeps the
                    ' database values that recalculation uses as the before side.
                    drBase(0).Item("NAME") = csvInData.strName
                    drBase(0).Item("NAME_KANA") = csvInData.strNameKana
                    drBase(0).Item("BIRTHDAY") = clsCommon.convNullToDBNull(csvInData.strBirthDay)
                    drBase(0).Item("ADDRESS") = csvInData.strAddress
                    drBase(0).Item("ZANKIKAN") = clsCommon.convNullToDBNull(csvInData.strZankikan)
                    ' Per-period files store the monthly fees and reduction from the CSV.
                    ' Per-credit files store unit fees and unit counts instead, and their FEES and
                    ' REDUCE_AMOUNT keep the database values until CalcDataUnit recomputes them.
                    If csvInData.strCreditFlag = "0" Then
                        '加算期間制
                        drBase(0).Item("FEES") = clsCommon.convNullToDBNull(csvInData.strFees)
                        drBase(0).Item("REDUCE_AMOUNT") = clsCommon.convNullToDBNull(csvInData.strReduceAmount)
                    Else
                        '加算単位制
                        drBase(0).Item("CREDIT_UNIT_FEES") = clsCommon.convNullToDBNull(csvInData.strCreditUnitFees)
                        drBase(0).Item("CREDIT_REDUCE_FEES") = clsCommon.convNullToDBNull(csvInData.strCreditReduceFees)
                        drBase(0).Item("ALL_UNITS") = clsCommon.convNullToDBNull(csvInData.strAllUnits)
                        drBase(0).Item("CREDIT_REGISTER_KIKAN") = clsCommon.convNullToDBNull(csvInData.strCreditRegisterKikan)
                        drBase(0).Item("CREDIT_REGISTER_UNITS") = clsCommon.convNullToDBNull(csvInData.strCreditRegisterUnits)
                        drBase(0).Item("RUISEKI_UNITS") = clsCommon.convNullToDBNull(csvInData.strRuisekiUnits)
                    End If
                    ' The CSV's planned amounts are stored for now; recalculation overwrites all
                    ' three.
                    drBase(0).Item("PLAN_BASE_AMOUNT") = clsCommon.convNullToDBNull(csvInData.strPlanBaseAmount)
                    drBase(0).Item("PLAN_ADD_AMOUNT") = clsCommon.convNullToDBNull(csvInData.strPlanAddAmount)
                    drBase(0).Item("PLAN_PAY_AMOUNT") = clsCommon.convNullToDBNull(csvInData.strPlanPayAmount)

                    '申請情報
                    drShinsei(0).Item("SERIAL_NUMBER") = csvInData.strShinseiSerialNumber
                    ' drShinsei(0) exists whenever drBase does, because in eCsvIn mode the
                    ' application query returns one empty row per ledger found, which the CSV now
                    ' fills.
                    drShinsei(0).Item("APPLY_DAY") = clsCommon.convNullToDBNull(csvInData.strShinseiApplyDay)
                    drShinsei(0).Item("APPLY_KUBUN") = csvInData.strShinseiApplyKubun
                    drShinsei(0).Item("START_YM") = clsCommon.convNullToDBNull(csvInData.strShinseiStartYm)
                    ' Registered status is what CreateSQL_WhereShinsei filters on, so these
                    ' applications are found again after confirmation.
                    drShinsei(0).Item("STATUS") = clsDefine.clsShinseiStatus.TOUROKU
                    drShinsei(0).Item("SETVALUE") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue)
                    drShinsei(0).Item("SETVALUE2") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue2)
                    drShinsei(0).Item("SETVALUE3") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue3)
                    drShinsei(0).Item("SETVALUE4") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue4)
                    drShinsei(0).Item("SETVALUE5") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue5)
                    drShinsei(0).Item("SETVALUE6") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue6)
                    drShinsei(0).Item("SETVALUE7") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue7)
                    drShinsei(0).Item("SETVALUE8") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue8)
                    drShinsei(0).Item("SETVALUE9") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue9)
                    drShinsei(0).Item("SETVALUE10") = clsCommon.convNullToDBNull(csvInData.strShinseiSetValue10)
                    ' Kept in the data set only; CreateSQL_InsertSinseiInfo writes
                    ' g_intStateSerialNo into this column instead.
                    drShinsei(0).Item("SCHOOL_SERIAL_NUMBER") = csvInData.strShinseiSchoolSerialNumber
                    drShinsei(0).Item("BIKOU") = csvInData.strShinseiBikou

                ElseIf g_strCreditFlag = "1" Then
                    'グループ情報レコード（単位制）
                    Dim drGroup As DataRow = g_dstData.Tables("T_GROUP_INFO").NewRow
                    ' Group rows get the ledger's ROW_ID, so they carry the same link as rows read
                    ' from the database.
                    drGroup("CERTIFICATION_ID") = strCertificationId
                    drGroup("GROUP_ID") = csvInData.strGroupId
                    drGroup("GROUP_NAME") = csvInData.strGroupName
                    drGroup("UNITS") = clsCommon.convNullToDBNull(csvInData.strUnits)
                    drGroup("START_YM") = clsCommon.convNullToDBNull(csvInData.strGroupStartYm)
                    drGroup("REGISTER_KIKAN") = clsCommon.convNullToDBNull(csvInData.strRegisterKikan)
                    drGroup("BIKOU") = csvInData.strGroupBikou
                    drGroup("ROW_ID") = drBase(0)("ROW_ID")
                    g_dstData.Tables("T_GROUP_INFO").Rows.Add(drGroup)
                End If
            Next

            ' Commits the CSV changes as the current row state before recalculation deletes and
            ' re-adds rows; the database is written later by UpdateDB's own statements, not from
            ' row states.
            g_dstData.AcceptChanges()

            '台帳の再計算
            For i As Integer = 0 To g_dstData.Tables("T_SHINSEIINFO").Rows.Count - 1
                ' One credit flag applies to every applicant of the file.
                If g_strCreditFlag = "0" Then
                    '加算期間制
                    CalcData(i)
                Else
                    '加算単位制
                    CalcDataUnit(i)
                End If
            Next

            g_dstData.AcceptChanges()

            '設置者・学校情報を更新
            UpdateSclSettisya(alCsv(1))
            ' Records 1 and 2 update the founder and school master tables, each in its own
            ' transaction on the master database, before the ledger changes are confirmed.
            UpdateSchool(alCsv(2))

            'データグリッドにデータをセットする
            setDataGridView()

            '取込んだCSVファイルを取込済みフォルダへ
            clsCsvCommon.funcRemoveFolderCSV(p_strFileName)

            ' The file goes to funcRemoveFolderCSV only after every in-memory step has succeeded;
            ' an earlier return or exception leaves it where it was found.
            Return True

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CsvFileInput：終了", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' 設置者マスタ更新（CSVの設定者情報レコード）
    ''' </summary>
    Private Sub UpdateSclSettisya(ByVal p_objData As Object)
        ' The founder record supplies both the new values and the three key fields; an UPDATE
        ' whose keys match no row changes nothing.
        Dim csvData As clsCsvCommon.csvInHenkouShinsei = DirectCast(p_objData, clsCsvCommon.csvInHenkouShinsei)
        Dim dicParam As New Dictionary(Of String, Object)
        Dim sb As New StringBuilder

        sb.AppendLine(" UPDATE  M_SCL_SETTISYA ")
        sb.AppendLine(" SET     SETTISYA_NAME   = @SETTISYA_NAME ")
        sb.AppendLine("  ,      DAIHYO_YAKU     = @DAIHYO_YAKU ")
        sb.AppendLine("  ,      DAIHYO_NAME     = @DAIHYO_NAME ")
        sb.AppendLine("  ,      POST_NUMBER     = @POST_NUMBER ")
        sb.AppendLine("  ,      ADDRESS1        = @ADDRESS1 ")
        sb.AppendLine("  ,      ADDRESS2        = @ADDRESS2 ")
        sb.AppendLine("  ,      ADDRESS3        = @ADDRESS3 ")
        sb.AppendLine(" WHERE   TDFK_ID         = @TDFK_ID ")
        sb.AppendLine(" AND     SETTISYA_KBN    = @SETTISYA_KBN ")
        sb.AppendLine(" AND     SETTISYA_ID     = @SETTISYA_ID ")
        dicParam("@SETTISYA_NAME") = csvData.strSettisyaName
        dicParam("@DAIHYO_YAKU") = csvData.strSettisyaDaihyoYaku
        dicParam("@DAIHYO_NAME") = csvData.strSettisyaDaihyoName
        dicParam("@POST_NUMBER") = csvData.strSettisyaPostNumber
        dicParam("@ADDRESS1") = csvData.strSettisyaAddress1
        dicParam("@ADDRESS2") = csvData.strSettisyaAddress2
        dicParam("@ADDRESS3") = csvData.strSettisyaAddress3
        dicParam("@TDFK_ID") = csvData.strSettisyaTdkfId
        dicParam("@SETTISYA_KBN") = csvData.strSettisyaKbn
        dicParam("@SETTISYA_ID") = csvData.strSettisyaId

        ExecuteMaster(sb.ToString, dicParam)
    End Sub

    ''' <summary>
    ''' 学校マスタ更新（CSVの学校情報レコード）
    ''' </summary>
    Private Sub UpdateSchool(ByVal p_objData As Object)
        ' The school record supplies the new values and the four keys (prefecture, school type,
        ' school ID, course); empty monthly or unit fees are stored as NULL through
        ' convNullToDBNull.
        Dim csvData As clsCsvCommon.csvInHenkouShinsei = DirectCast(p_objData, clsCsvCommon.csvInHenkouShinsei)
        Dim dicParam As New Dictionary(Of String, Object)
        Dim sb As New StringBuilder

        sb.AppendLine("UPDATE M_SCHOOL ")
        sb.AppendLine("SET     SCHOOL_NAME  = @SCHOOL_NAME ")
        sb.AppendLine(" ,      SETTISYA_KBN = @SETTISYA_KBN ")
        sb.AppendLine(" ,      SETTISYA_ID  = @SETTISYA_ID ")
        sb.AppendLine(" ,      YAKUSYOKU    = @YAKUSYOKU ")
        sb.AppendLine(" ,      DAIHYOSYA    = @DAIHYOSYA ")
        sb.AppendLine(" ,      ADDRESS1     = @ADDRESS1 ")
        sb.AppendLine(" ,      ADDRESS2     = @ADDRESS2 ")
        sb.AppendLine(" ,      ADDRESS3     = @ADDRESS3 ")
        sb.AppendLine(" ,      MONTH_FEES   = @MONTH_FEES ")
        sb.AppendLine(" ,      UNIT_FEES    = @UNIT_FEES ")
        sb.AppendLine(" ,      SCHOOL_INJI  = @SCHOOL_INJI ")
        sb.AppendLine(" WHERE  TDFK_ID      = @TDFK_ID ")
        sb.AppendLine(" AND    SCHOOL_SYU   = @SCHOOL_SYU ")
        sb.AppendLine(" AND    SCHOOL_ID    = @SCHOOL_ID ")
        sb.AppendLine(" AND    COURSE       = @COURSE ")
        dicParam("@SCHOOL_NAME") = csvData.strSchoolName
        dicParam("@SETTISYA_KBN") = csvData.strSchoolSettisyaKbn
        dicParam("@SETTISYA_ID") = csvData.strSchoolSettisyaId
        dicParam("@YAKUSYOKU") = csvData.strSchoolDaihyoYaku
        dicParam("@DAIHYOSYA") = csvData.strSchoolDaihyoName
        dicParam("@ADDRESS1") = csvData.strSchoolAddress1
        dicParam("@ADDRESS2") = csvData.strSchoolAddress2
        dicParam("@ADDRESS3") = csvData.strSchoolAddress3
        dicParam("@MONTH_FEES") = clsCommon.convNullToDBNull(csvData.strSchoolMonthFees)
        dicParam("@UNIT_FEES") = clsCommon.convNullToDBNull(csvData.strSchoolUnitFees)
        dicParam("@SCHOOL_INJI") = csvData.strSchoolInji
        dicParam("@TDFK_ID") = csvData.strSchoolTdkfId
        dicParam("@SCHOOL_SYU") = csvData.strSchoolSyu
        dicParam("@SCHOOL_ID") = csvData.strSchoolId
        dicParam("@COURSE") = csvData.strSchoolCourse

        ExecuteMaster(sb.ToString, dicParam)
    End Sub

    ''' <summary>
    ''' マスタDBへの更新（1文をトランザクションで実行）
    ''' </summary>
    Private Sub ExecuteMaster(ByVal p_strSQL As String, ByVal p_dicParam As Dictionary(Of String, Object))
        ' Each call opens the master database, runs one statement in its own transaction and
        ' closes it; a failure rolls back and is rethrown to the caller.
        Using dbAcr As New clsDBCommon
            Try
                dbAcr.Open(g_strMasterFile)
                dbAcr.BeginTransaction()
                dbAcr.ExecuteParam(p_strSQL, p_dicParam)
                dbAcr.Commit()
            Catch ex As Exception
                dbAcr.Rollback()
                Throw ex
            Finally
                dbAcr.Close()
            End Try
        End Using
    End Sub

#End Region

#Region "台帳の再計算"

    ''' <summary>
    ''' 計算開始年月（変更：支給開始日、限度額見直し：申請の開始年月。単位制は支給開始日）
    ''' </summary>
    Private Function getCalcStartYm(ByVal p_drShinseiInfo As DataRow, ByVal p_drBase As DataRow) As Date
        ' Only a per-period 07 application with a real start month uses that month. For example,
        ' flag "0", kind 07 and a set, non-dummy START_YM give START_YM; the same row in a
        ' per-credit file, or any 05 row, gives the ledger's START_DT. CDate throws if START_DT is
        ' null.
        If g_strCreditFlag = "0" _
            AndAlso p_drShinseiInfo.Item("APPLY_KUBUN").ToString = C_APPLY_KUBUN_GENDO _
            AndAlso clsCommon.CheckSetValue(p_drShinseiInfo.Item("START_YM")) _
            AndAlso Not IsDummyStartYm(p_drShinseiInfo.Item("START_YM")) Then
            Return CDate(p_drShinseiInfo.Item("START_YM"))
        End If
        Return CDate(p_drBase.Item("START_DT"))
    End Function

    ''' <summary>
    ''' 台帳の再計算（加算期間制）
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">T_SHINSEIINFOの行のインデックス</param>
    Private Sub CalcData(ByVal p_intShinseiRowIndex As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：開始", Nothing)

            ' Rows are addressed by index in T_SHINSEIINFO order; the matching ledger is then
            ' found in both sets, with CSV values in g_dstData and database values in g_dstCopy.
            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strShinseiId As String = drShinseiInfo.Item("CERTIFICATION_ID").ToString()
            Dim drJksDaityoBase() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strShinseiId) & "'")
            Dim drCopyBase() As DataRow = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(strShinseiId) & "'")
            Dim strRowId As String = drJksDaityoBase(0).Item("ROW_ID").ToString()
            Dim strApplyType As String = drShinseiInfo.Item("APPLY_KUBUN").ToString
            Dim dtmStartDate As Date = CDate(drJksDaityoBase(0).Item("START_DT"))
            ' ZANKIKAN comes from the CSV-updated ledger; CInt throws if the CSV left it empty.
            Dim intZankikan As Integer = CInt(drJksDaityoBase(0).Item("ZANKIKAN"))
            ' The current end date is derived from the database DATE2 together with the start date
            ' and the remaining period.
            Dim dtmEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(drCopyBase(0).Item("DATE2").ToString(), dtmStartDate, intZankikan)
            '限度額見直しは授業料変更として計算する
            Dim boolIsMaster1161Nashi As Boolean = (strApplyType = C_APPLY_KUBUN_GENDO)
            Dim dtmStartYMForData As Date = getCalcStartYm(drShinseiInfo, drJksDaityoBase(0))

            '料金（変更前：DB、変更後：CSV）
            Dim decFees As Decimal = CDec(drCopyBase(0).Item("FEES"))
            ' Old fees and reduction come from g_dstCopy and new ones from g_dstData; CDec throws
            ' on a null in any of them.
            Dim decReduceAmount As Decimal = CDec(drCopyBase(0).Item("REDUCE_AMOUNT"))
            Dim decPlanFees As Decimal = CDec(drJksDaityoBase(0).Item("FEES"))
            Dim decPlanReduceAmount As Decimal = CDec(drJksDaityoBase(0).Item("REDUCE_AMOUNT"))
            Dim decGendogaku As Decimal = CDec(g_strGendogaku)

            ' The monthly state, addition and stop-flag tables are read fresh from the school
            ' database by ID, not from the loaded data set.
            Dim htJukyuState As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strShinseiId)
            Dim htKasan As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strShinseiId)
            Dim htHoikuTeishiFlg As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strShinseiId)
            ' The end date used for the change is worked out from start, current end, calculation
            ' month, remaining period, kind and stop flags, and every later step uses it.
            Dim dtmEndDateForHenkou As Date = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtmStartDate, dtmEndDate, dtmStartYMForData, intZankikan, strApplyType, htHoikuTeishiFlg)

            '変更（支給期間の変更あり）は支給終了日を置き換える
            If strApplyType = C_APPLY_KUBUN_HENKOU Then
                ' Only the 05 kind stores the new end date; for 07, DATE2 keeps the database
                ' value.
                drJksDaityoBase(0).Item("DATE2") = dtmEndDateForHenkou
            End If

            '受給状態に対する調整
            clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmStartYMForData, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)

            ' Both hashtables start empty and are filled by the call below, then drive the yearly
            ' calculation.
            Dim htTekiyou As New Hashtable '適用ID
            Dim htNendo As New Hashtable '年度ID
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strShinseiId, _
                                                                      dtmStartDate, dtmEndDateForHenkou, dtmStartYMForData, _
                                                                      decFees, decReduceAmount, decPlanFees, decPlanReduceAmount, boolIsMaster1161Nashi, _
                                                                      htTekiyou, htNendo)

            '年額計算
            Dim dtTarget As DataTable = clsCalcCommon.funcCalcJKSDaityoDetailForHenkou(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), dtmStartYMForData, dtmEndDateForHenkou, htTekiyou, htNendo, decGendogaku, htJukyuState, htHoikuTeishiFlg, htKasan, strShinseiId)

            '計画額
            drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 3)
            ' Options 3, 4 and 5 read the calculated table at the calculation month; CalcDataUnit
            ' and the before-change amounts read the same options.
            drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 4)
            drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmStartYMForData, dtTarget, 5)

            '受給状態・明細・停止フラグを計算結果に置き換え
            DeleteCalcRows(strShinseiId, New String() {"T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_TEISHI"})
            ' The three tables for this ID are emptied and rebuilt from the calculation, so
            ' recalculating an ID does not accumulate rows; addition rows stay as loaded.
            AddMonthRows(htJukyuState, "T_JKSDAITYO_STATE", "JUKYU_STATE_", strShinseiId, strRowId)
            For r As Integer = 0 To dtTarget.Rows.Count - 1
                ' Each calculated detail row is stamped with the ledger's ROW_ID and ID before
                ' ImportRow copies it into g_dstData.
                dtTarget.Rows(r).Item("ROW_ID") = strRowId
                dtTarget.Rows(r).Item("CERTIFICATION_ID") = strShinseiId
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtTarget.Rows(r))
            Next
            AddMonthRows(htHoikuTeishiFlg, "T_JKSDAITYO_TEISHI", "TEISHI_FLG_", strShinseiId, strRowId)

            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 台帳の再計算（加算単位制）
    ''' </summary>
    ''' <param name="p_intShinseiRowIndex">T_SHINSEIINFOの行のインデックス</param>
    Private Sub CalcDataUnit(ByVal p_intShinseiRowIndex As Integer)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcDataUnit：開始", Nothing)

            Dim drShinseiInfo As DataRow = g_dstData.Tables("T_SHINSEIINFO").Rows(p_intShinseiRowIndex)
            Dim strCertificationID As String = drShinseiInfo.Item("CERTIFICATION_ID").ToString()
            ' One filter string serves every Select on this ID below.
            Dim strIdFilter As String = "CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationID) & "'"
            Dim drJksDaityoBase() As DataRow = g_dstData.Tables("T_JKSDAITYO_BASE").Select(strIdFilter)
            Dim drCopyBase() As DataRow = g_dstCopy.Tables("T_JKSDAITYO_BASE").Select(strIdFilter)
            Dim strRowId As String = drJksDaityoBase(0).Item("ROW_ID").ToString()

            'CSVのグループ情報（計算前）
            Dim dstWork As DataSet = g_dstData.Copy
            ' The working copy keeps only this applicant's group rows, so funcCalcGroup sees none
            ' of the other IDs' groups.
            dstWork.Tables("T_GROUP_INFO").Clear()
            For Each drGroup As DataRow In g_dstData.Tables("T_GROUP_INFO").Select(strIdFilter)
                dstWork.Tables("T_GROUP_INFO").ImportRow(drGroup)
            Next

            Dim strApplyType As String = drShinseiInfo.Item("APPLY_KUBUN").ToString
            Dim dtmStartDate As Date = CDate(drJksDaityoBase(0).Item("START_DT"))
            Dim intZankikan As Integer = CInt(drJksDaityoBase(0).Item("ZANKIKAN"))
            Dim dtmEndDate As Date = clsCalcCommon.funcGetJukyuEndDate(drCopyBase(0).Item("DATE2").ToString(), dtmStartDate, intZankikan)
            ' For per-credit files getCalcStartYm returns the ledger's START_DT, so this equals
            ' dtmStartDate.
            Dim dtmAdjustYMFor43 As Date = getCalcStartYm(drShinseiInfo, drJksDaityoBase(0))

            Dim decCreditFees As Decimal = CDec(drCopyBase(0).Item("CREDIT_UNIT_FEES"))
            ' Old unit fee and reduction come from g_dstCopy and new ones from g_dstData, as in
            ' CalcData.
            Dim decCreditReduceAmount As Decimal = CDec(drCopyBase(0).Item("CREDIT_REDUCE_FEES"))
            Dim decPlanCreditFees As Decimal = CDec(drJksDaityoBase(0).Item("CREDIT_UNIT_FEES"))
            Dim decPlanCreditReduceAmount As Decimal = CDec(drJksDaityoBase(0).Item("CREDIT_REDUCE_FEES"))
            ' Unit limit and yearly unit limit come from row 0 of the limit master read at load.
            Dim decUnitGendo As Decimal = CDec(g_drGendoMaster(0).Item("UNIT_GENDO").ToString())
            Dim intYearGendoUnits As Integer = CInt(g_drGendoMaster(0).Item("YEAR_GENDO_UNITS").ToString())

            Dim htJukyuState As Hashtable = clsCalcCommon.funcCreateJKSDaityoState(g_strSchoolFile, strCertificationID)
            Dim htKasan As Hashtable = clsCalcCommon.funcCreateJKSDaityoKasan(g_strSchoolFile, strCertificationID)
            Dim htHoikuTeishiFlg As Hashtable = clsCalcCommon.funcCreateJKSDaityoTeishi(g_strSchoolFile, strCertificationID)
            Dim dtmEndDateForHenkou As Date = clsCalcCommon.funcGetJukyuEndDateForHenkou(dtmStartDate, dtmEndDate, dtmAdjustYMFor43, intZankikan, strApplyType, htHoikuTeishiFlg)

            '変更（支給期間の変更あり）は支給終了日を置き換える
            If strApplyType = C_APPLY_KUBUN_HENKOU Then
                ' Same rule as in CalcData: only the 05 kind stores the new end date.
                drJksDaityoBase(0).Item("DATE2") = dtmEndDateForHenkou
            End If

            '受給状態に対する調整
            clsCalcCommon.funcModJKSDaityoStateForHenkou(dtmStartDate, dtmEndDateForHenkou, dtmAdjustYMFor43, strApplyType, htJukyuState, htKasan, htHoikuTeishiFlg)

            Dim htTekiyou As New Hashtable '適用ID
            Dim htNendo As New Hashtable '年度ID
            clsCalcCommon.funcCreateShinseiInfo_JugyoryoAndGenmengaku(g_strSchoolFile, strCertificationID, _
                                                                      dtmStartDate, dtmEndDateForHenkou, dtmAdjustYMFor43, _
                                                                      decCreditFees, decCreditReduceAmount, _
                                                                      decPlanCreditFees, decPlanCreditReduceAmount, False, _
                                                                      htTekiyou, htNendo)

            'グループ計算
            Dim dtTarget As DataTable = clsCalcCommon.funcCalcGroup(decPlanCreditFees, decPlanCreditReduceAmount, decUnitGendo, _
                                                                    CInt(drJksDaityoBase(0).Item("ALL_UNITS")), intYearGendoUnits, _
                                                                    dstWork.Tables("T_GROUP_INFO"))

            '単位計算
            Dim dtTargetUnit As DataTable = clsCalcCommon.funcCalcJKSDaityoUnitsForHenkou(g_dstData.Tables("T_JKSDAITYO_UNITS"), dtTarget, _
                                                                                          htJukyuState, htHoikuTeishiFlg, htKasan, _
                                                                                          dtmStartDate, dtmEndDateForHenkou, decUnitGendo, _
                                                                                          CInt(drJksDaityoBase(0).Item("ALL_UNITS")), intYearGendoUnits, _
                                                                                          htTekiyou, htNendo)
            '年額計算
            Dim dtTarget_tani As DataTable = clsCalcCommon.funcCalcJKSDaityoDetail_TaniForHenkou(g_dstData.Tables("T_JKSDAITYO_DETAIL"), dtTargetUnit, _
                                                                                                 htJukyuState, htHoikuTeishiFlg, htKasan, _
                                                                                                 dtmStartDate, dtmEndDateForHenkou, strCertificationID)

            '月額（授業料・減免額）
            drJksDaityoBase(0).Item("FEES") = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 1)
            ' Options 1 and 2 at the calculation month give the per-credit ledger its monthly fees
            ' and reduction, replacing the database values the import left in FEES and
            ' REDUCE_AMOUNT.
            drJksDaityoBase(0).Item("REDUCE_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 2)

            '計画額（単位数0の場合は0）
            If decPlanCreditFees >= decPlanCreditReduceAmount Then
                ' Planned amounts are read only when the new unit fee is at least the new unit
                ' reduction; a unit fee of 4,800 with a reduction of 5,000 sets all three to 0.
                drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 3)
                drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 4)
                drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = clsCalcCommon.funcGetSikyuGetsugaku(dtmAdjustYMFor43, dtTarget_tani, 5)
            Else
                drJksDaityoBase(0).Item("PLAN_BASE_AMOUNT") = 0
                drJksDaityoBase(0).Item("PLAN_ADD_AMOUNT") = 0
                drJksDaityoBase(0).Item("PLAN_PAY_AMOUNT") = 0
            End If

            '受給状態・明細・単位数・停止フラグを計算結果に置き換え
            DeleteCalcRows(strCertificationID, New String() {"T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_UNITS", "T_JKSDAITYO_TEISHI"})
            AddMonthRows(htJukyuState, "T_JKSDAITYO_STATE", "JUKYU_STATE_", strCertificationID, strRowId)
            For r As Integer = 0 To dtTarget_tani.Rows.Count - 1
                dtTarget_tani.Rows(r).Item("CERTIFICATION_ID") = strCertificationID
                dtTarget_tani.Rows(r).Item("ROW_ID") = strRowId
                g_dstData.Tables("T_JKSDAITYO_DETAIL").ImportRow(dtTarget_tani.Rows(r))
            Next

            'グループ情報を計算結果に置き換え
            If g_dstData.Tables("T_GROUP_INFO").Select(strIdFilter).Length <> 0 Then
                ' Group rows exist here only when the CSV supplied them for this ID, since
                ' DataSearch does not load groups during import; without any, nothing from
                ' dtTarget is imported.
                DeleteCalcRows(strCertificationID, New String() {"T_GROUP_INFO"})
                For r As Integer = 0 To dtTarget.Rows.Count - 1
                    ' Rows are imported as funcCalcGroup returned them, without stamping ID or
                    ' ROW_ID here.
                    g_dstData.Tables("T_GROUP_INFO").ImportRow(dtTarget.Rows(r))
                Next
            End If

            ' Unit rows are stamped with the ID and ROW_ID like the detail rows, so ReplaceRows
            ' finds them by ID.
            For r As Integer = 0 To dtTargetUnit.Rows.Count - 1
                dtTargetUnit.Rows(r).Item("CERTIFICATION_ID") = strCertificationID
                dtTargetUnit.Rows(r).Item("ROW_ID") = strRowId
                g_dstData.Tables("T_JKSDAITYO_UNITS").ImportRow(dtTargetUnit.Rows(r))
            Next

            '累積単位数・総単位数・利用期間
            Dim intRuisekiUnits As Integer = 0
            Dim intUnits As Integer = 0
            ' Totals are taken from the recalculated group rows now in g_dstData.
            Dim drGroupAfter() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select(strIdFilter)
            For Each drGroup As DataRow In drGroupAfter
                ' Groups with UNITS 10 and 6 and CREDIT_REGISTER_UNITS 30 and 20 give
                ' RUISEKI_UNITS 50 and CREDIT_REGISTER_UNITS 16; CInt throws on a null in either
                ' column.
                intRuisekiUnits += CInt(drGroup.Item("CREDIT_REGISTER_UNITS"))
                intUnits += CInt(drGroup.Item("UNITS"))
            Next
            drJksDaityoBase(0).Item("RUISEKI_UNITS") = intRuisekiUnits
            ' With no groups, RUISEKI_UNITS becomes 0 while the registered units and period become
            ' NULL.
            If drGroupAfter.Length = 0 Then
                drJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = DBNull.Value
                drJksDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = DBNull.Value
            Else
                drJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS") = intUnits
                drJksDaityoBase(0).Item("CREDIT_REGISTER_KIKAN") = clsCommon.funcCalcRisyuuKikan(dtTarget_tani)
            End If

            ' Stop-flag rows are rebuilt from the hashtable as adjusted by
            ' funcModJKSDaityoStateForHenkou.
            AddMonthRows(htHoikuTeishiFlg, "T_JKSDAITYO_TEISHI", "TEISHI_FLG_", strCertificationID, strRowId)

            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]CalcDataUnit：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 受給者の計算対象行を削除する
    ''' </summary>
    Private Sub DeleteCalcRows(ByVal p_strCertificationId As String, ByVal p_strTableNames() As String)
        ' Delete marks Unchanged rows as Deleted and removes Added rows at once; Select then skips
        ' them, and the next AcceptChanges drops them, so the rows imported afterwards are the
        ' only current rows for the ID.
        For Each strTableName As String In p_strTableNames
            For Each dr As DataRow In g_dstData.Tables(strTableName).Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(p_strCertificationId) & "'")
                dr.Delete()
            Next
        Next
    End Sub

    ''' <summary>
    ''' 月別の計算結果（年度→1～12月）を T_JKSDAITYO_STATE（JUKYU_STATE_n）または T_JKSDAITYO_TEISHI（TEISHI_FLG_n）に追加する
    ''' </summary>
    Private Sub AddMonthRows(ByVal p_htMonth As Hashtable, ByVal p_strTableName As String, ByVal p_strColumnPrefix As String, _
                             ByVal p_strCertificationId As String, ByVal p_strRowId As String)
        Dim drNew As DataRow
        ' One row per year key in the hashtable; each value is indexed late-bound by month 1 to
        ' 12. Hashtable order is unspecified, so rows are not added in year order.
        For Each objYear As Object In p_htMonth.Keys
            drNew = g_dstData.Tables(p_strTableName).NewRow()
            drNew.Item("TARGET_YEAR") = CInt(objYear)
            For intTuki As Integer = 1 To 12
                drNew.Item(p_strColumnPrefix & intTuki.ToString()) = p_htMonth(objYear)(intTuki)
            Next
            drNew.Item("ROW_ID") = p_strRowId
            drNew.Item("CERTIFICATION_ID") = p_strCertificationId
            g_dstData.Tables(p_strTableName).Rows.Add(drNew)
        Next
    End Sub

#End Region

#Region "データ検索"

    ''' <summary>
    ''' データ取得
    ''' </summary>
    ''' <param name="p_dstData">データセット</param>
    ''' <param name="p_intDispMode">表示モード</param>
    ''' <param name="p_strCreditFlag">単位制フラグ</param>
    ''' <param name="p_alCertificationId">CSV取込み時の検索対象の証明書ID</param>
    Private Overloads Sub DataSearch(ByRef p_dstData As DataSet, _
                                     ByVal p_intDispMode As Integer, _
                                     ByVal p_strCreditFlag As String, _
                                     ByVal p_alCertificationId As ArrayList)
        ' Opens the school database just for this read; UpdateDB calls the other overload with its
        ' own open connection.
        Using dbAcr As New clsDBCommon
            Try
                dbAcr.Open(g_strSchoolFile)
                Call DataSearch(dbAcr, p_dstData, p_intDispMode, p_strCreditFlag, p_alCertificationId)
            Catch ex As Exception
                Throw ex
            Finally
                dbAcr.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' データ取得（開いているDBで）
    ''' </summary>
    Private Overloads Sub DataSearch(ByRef dbAcr As clsDBCommon, _
                                     ByRef p_dstData As DataSet, _
                                     ByVal p_intDispMode As Integer, _
                                     ByVal p_strCreditFlag As String, _
                                     ByVal p_alCertificationId As ArrayList)
        Dim dicParam As Dictionary(Of String, Object)

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：開始", Nothing)

            '申請情報
            dicParam = New Dictionary(Of String, Object)
            ' Application rows are read first; when none match, the ledger tables are not queried,
            ' yet the snapshot at the end is still replaced with the current contents.
            dbAcr.FillParam(CreateSQL_SelectShinseiInfo(p_intDispMode, p_alCertificationId, dicParam), p_dstData.Tables("T_SHINSEIINFO"), dicParam)

            If p_dstData.Tables("T_SHINSEIINFO").Rows.Count <> 0 Then

                '受給者台帳（基本情報）
                dicParam = New Dictionary(Of String, Object)
                dbAcr.FillParam(CreateSQL_SelectJksDaityo_Base(p_intDispMode, p_alCertificationId, dicParam), p_dstData.Tables("T_JKSDAITYO_BASE"), dicParam)

                '受給者台帳（受給状態・明細・停止フラグ・加算）
                For Each strTableName As String In New String() {"T_JKSDAITYO_STATE", "T_JKSDAITYO_DETAIL", "T_JKSDAITYO_TEISHI", "T_JKSDAITYO_KASAN"}
                    dicParam = New Dictionary(Of String, Object)
                    ' Each table is ordered by ID and TARGET_YEAR.
                    dbAcr.FillParam(CreateSQL_SelectJksDaityo(strTableName, "TARGET_YEAR", p_intDispMode, p_alCertificationId, dicParam), p_dstData.Tables(strTableName), dicParam)
                Next

                '単位制（CSV取込み時はCSVのグループ情報を使う）
                If p_strCreditFlag = "1" AndAlso p_intDispMode <> enDispMode.eCsvIn Then
                    dicParam = New Dictionary(Of String, Object)
                    ' Outside import, per-credit data also reloads groups and units; during import
                    ' they stay empty, since groups come from the CSV and units are computed by
                    ' CalcDataUnit.
                    dbAcr.FillParam(CreateSQL_SelectJksDaityo("T_GROUP_INFO", "GROUP_ID", p_intDispMode, p_alCertificationId, dicParam), p_dstData.Tables("T_GROUP_INFO"), dicParam)
                    dicParam = New Dictionary(Of String, Object)
                    dbAcr.FillParam(CreateSQL_SelectJksDaityo("T_JKSDAITYO_UNITS", "TARGET_YEAR", p_intDispMode, p_alCertificationId, dicParam), p_dstData.Tables("T_JKSDAITYO_UNITS"), dicParam)
                End If
            End If

            'DB上の値を保持
            g_dstCopy = p_dstData.Copy()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]DataSearch：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 対象の申請の条件（確定後：今回の状態管理シリアル№、表示：処理対象年度）
    ''' </summary>
    Private Function CreateSQL_WhereShinsei(ByVal p_intDispMode As Integer, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        ' State-management rows are matched on the logged-in prefecture, school, course and
        ' processing year, and applications on kind 05/07 with registered status.
        sb.AppendLine("WHERE ")
        sb.AppendLine("     T_STATE_MANAGE.TDFK_ID      = @TDFK_ID ")
        sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_SYU   = @SCHOOL_SYU ")
        sb.AppendLine(" AND T_STATE_MANAGE.SCHOOL_ID    = @SCHOOL_ID ")
        sb.AppendLine(" AND T_STATE_MANAGE.COURSE       = @COURSE ")
        sb.AppendLine(" AND T_STATE_MANAGE.TARGET_YEAR  = @TARGET_YEAR ")
        ' In eDecide the rows are narrowed to the serial number just written, so only the
        ' confirmed file's applications come back; eDisp spans every serial number of the year.
        If p_intDispMode = enDispMode.eDecide Then
            sb.AppendLine(" AND T_STATE_MANAGE.SERIAL_NUMBER = @STATE_SERIAL_NUMBER ")
            dicParam("@STATE_SERIAL_NUMBER") = g_intStateSerialNo
        End If
        sb.AppendLine(" AND T_SHINSEIINFO.APPLY_KUBUN IN (@APPLY_KUBUN_HENKOU, @APPLY_KUBUN_GENDO) ")
        sb.AppendLine(" AND T_SHINSEIINFO.STATUS       = @SHINSEI_STATUS ")

        dicParam("@TDFK_ID") = clsDefine._strTDFKCode
        dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
        dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode
        dicParam("@COURSE") = clsDefine._strSchoolCource
        ' The year is bound as text.
        dicParam("@TARGET_YEAR") = clsDefine._intShoriNendo.ToString
        dicParam("@APPLY_KUBUN_HENKOU") = C_APPLY_KUBUN_HENKOU
        dicParam("@APPLY_KUBUN_GENDO") = C_APPLY_KUBUN_GENDO
        dicParam("@SHINSEI_STATUS") = clsDefine.clsShinseiStatus.TOUROKU

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 対象の受給者の条件（CSV取込み：CSVの証明書ID、確定後・表示：対象の申請の証明書ID）
    ''' </summary>
    Private Function CreateSQL_WhereTarget(ByVal p_intDispMode As Integer, ByVal p_alCertificationId As ArrayList, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder
        Dim strNames As New List(Of String)

        sb.AppendLine("WHERE ")
        ' Import mode binds one named parameter per ID: three IDs give IN (@CERTIFICATION_ID0,
        ' @CERTIFICATION_ID1, @CERTIFICATION_ID2). The 100-ID batches in CsvFileInput keep the
        ' list to at most 100 names.
        If p_intDispMode = enDispMode.eCsvIn Then
            For i As Integer = 0 To p_alCertificationId.Count - 1
                strNames.Add("@CERTIFICATION_ID" & i.ToString)
                dicParam("@CERTIFICATION_ID" & i.ToString) = CStr(p_alCertificationId(i))
            Next
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN (" & String.Join(", ", strNames.ToArray) & ") ")
        Else
            ' Other modes select IDs through a subquery that joins applications to state
            ' management on SCHOOL_SERIAL_NUMBER and reuses the application filter.
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID IN ( ")
            sb.AppendLine("         SELECT T_SHINSEIINFO.CERTIFICATION_ID ")
            sb.AppendLine("         FROM T_SHINSEIINFO ")
            sb.AppendLine("         INNER JOIN T_STATE_MANAGE ")
            sb.AppendLine("          ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            ' The nested clause binds into the same dicParam as the outer statement, so its
            ' parameter names must not clash with the caller's.
            sb.Append(CreateSQL_WhereShinsei(p_intDispMode, dicParam))
            sb.AppendLine("     ) ")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 申請情報取得SQL（CSV取込み時は受給者ごとの空の申請行）
    ''' </summary>
    Private Function CreateSQL_SelectShinseiInfo(ByVal p_intDispMode As Integer, ByVal p_alCertificationId As ArrayList, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        ' In eCsvIn the rows come from the ledger, giving one application row per existing ledger
        ' with only ID and ROW_ID set, for CsvFileInput to fill.
        If p_intDispMode = enDispMode.eCsvIn Then
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            sb.Append(CreateSQL_WhereTarget(p_intDispMode, p_alCertificationId, dicParam))
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
        Else
            ' Other modes return the stored applications with the ledger ROWID, ordered by state
            ' serial number and then ID.
            sb.AppendLine("SELECT ")
            sb.AppendLine("     T_SHINSEIINFO.* ")
            sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sb.AppendLine("FROM ")
            sb.AppendLine("     T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_SHINSEIINFO ")
            sb.AppendLine(" ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("     T_STATE_MANAGE ")
            sb.AppendLine(" ON  T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER ")
            sb.Append(CreateSQL_WhereShinsei(p_intDispMode, dicParam))
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("     T_STATE_MANAGE.SERIAL_NUMBER, T_JKSDAITYO_BASE.CERTIFICATION_ID ")
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 受給者台帳（基本情報）取得SQL
    ''' </summary>
    Private Function CreateSQL_SelectJksDaityo_Base(ByVal p_intDispMode As Integer, ByVal p_alCertificationId As ArrayList, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        sb.AppendLine("SELECT ")
        sb.AppendLine("     T_JKSDAITYO_BASE.* ")
        sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
        ' A constant that fills the STATUS column added to the base table in InitMakeTable.
        sb.AppendLine("    ,'1' AS STATUS ")
        sb.AppendLine("FROM ")
        sb.AppendLine("     T_JKSDAITYO_BASE ")
        sb.Append(CreateSQL_WhereTarget(p_intDispMode, p_alCertificationId, dicParam))
        sb.AppendLine("ORDER BY ")
        sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 受給者台帳の各テーブル取得SQL（台帳（基本情報）のROWIDをROW_IDとして付ける）
    ''' </summary>
    ''' <param name="p_strTableName">テーブル名</param>
    ''' <param name="p_strOrderColumn">証明書IDの次の並び順</param>
    Private Function CreateSQL_SelectJksDaityo(ByVal p_strTableName As String, ByVal p_strOrderColumn As String, _
                                               ByVal p_intDispMode As Integer, ByVal p_alCertificationId As ArrayList, _
                                               ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        sb.AppendLine("SELECT ")
        ' Table and order column names are concatenated as text; the callers here pass fixed table
        ' names. The join attaches the ledger ROWID as ROW_ID.
        sb.AppendLine("     " & p_strTableName & ".* ")
        sb.AppendLine("    ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
        sb.AppendLine("FROM ")
        sb.AppendLine("     T_JKSDAITYO_BASE ")
        sb.AppendLine("INNER JOIN ")
        sb.AppendLine("     " & p_strTableName & " ")
        sb.AppendLine(" ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = " & p_strTableName & ".CERTIFICATION_ID ")
        sb.Append(CreateSQL_WhereTarget(p_intDispMode, p_alCertificationId, dicParam))
        sb.AppendLine("ORDER BY ")
        sb.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID, " & p_strTableName & "." & p_strOrderColumn & " ")

        Return sb.ToString
    End Function

#End Region

#Region "確定（DB更新）"

    ''' <summary>
    ''' 確定：状態管理、申請情報（変更前金額を含む）、受給者台帳を更新する
    ''' </summary>
    ''' <param name="p_intUpdateCount">更新した受給者数</param>
    ''' <returns>True:更新成功</returns>
    Private Function UpdateDB(ByRef p_intUpdateCount As Integer) As Boolean
        Dim blnRet As Boolean = False
        Dim dicParam As Dictionary(Of String, Object)
        Dim strCertificationId As String
        Dim strIdFilter As String
        Dim intSerialNumber As Integer
        Dim dtmStartYm As Date
        Dim drBase() As DataRow

        Using dbAcr As New clsDBCommon

            Try
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDB：開始", Nothing)

                ' All writes share one transaction on the school database, and the reload after
                ' them uses the same connection, so it sees the rows not yet committed.
                dbAcr.Open(g_strSchoolFile)
                dbAcr.BeginTransaction()

                '状態管理（同じシリアル№を置き換え）
                dicParam = New Dictionary(Of String, Object)
                dicParam("@SERIAL_NUMBER") = g_intStateSerialNo
                ' Deleting any state row with the same serial number first lets the same file be
                ' confirmed again without a duplicate row.
                dbAcr.ExecuteParam("DELETE FROM T_STATE_MANAGE WHERE SERIAL_NUMBER = @SERIAL_NUMBER", dicParam)
                dicParam = New Dictionary(Of String, Object)
                dbAcr.ExecuteParam(CreateSQL_InsertStateManage(dicParam), dicParam)

                ' After an import T_SHINSEIINFO holds one row per applicant, so each pass writes
                ' one applicant.
                For Each drShinseiInfo As DataRow In g_dstData.Tables("T_SHINSEIINFO").Rows

                    strCertificationId = drShinseiInfo.Item("CERTIFICATION_ID").ToString
                    strIdFilter = "CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCertificationId) & "'"
                    drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select(strIdFilter)
                    ' The application serial number from the CSV; CInt throws if it is empty.
                    intSerialNumber = CInt(drShinseiInfo.Item("SERIAL_NUMBER"))
                    ' The same calculation month as in recalculation picks the before-change month
                    ' amounts and the addition kind.
                    dtmStartYm = getCalcStartYm(drShinseiInfo, drBase(0))

                    '申請情報
                    DeleteByCertificationId(dbAcr, "T_SHINSEIINFO", strCertificationId, intSerialNumber, True)
                    dicParam = New Dictionary(Of String, Object)
                    ' The application row with the same ID, serial number and state serial number
                    ' was deleted just before, so confirming again replaces it.
                    dbAcr.ExecuteParam(CreateSQL_InsertSinseiInfo(drShinseiInfo, dicParam), dicParam)

                    '申請情報_変更前金額（DB上の明細から）
                    DeleteByCertificationId(dbAcr, "T_SHINSEIINFO_BEF_KINGAKU", strCertificationId, intSerialNumber, False)
                    ' Before-change amounts are built from g_dstCopy, which still holds the
                    ' database detail from before recalculation; the new rows go into g_dstData
                    ' and are selected back by ID and serial number for insertion.
                    setShinseiInfo_BefKingaku(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSerialNumber, dtmStartYm)
                    For Each drData As DataRow In g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Select(strIdFilter & " AND SERIAL_NUMBER = " & intSerialNumber.ToString)
                        InsertDataRow(dbAcr, "T_SHINSEIINFO_BEF_KINGAKU", drData, getBefKingakuColumns(False))
                    Next

                    '申請情報_変更前金額内訳
                    DeleteByCertificationId(dbAcr, "T_SHINSEIINFO_BEF_KINGAKU_DTL", strCertificationId, intSerialNumber, False)
                    setShinseiInfo_BefKingakuDtl(g_dstCopy.Tables("T_JKSDAITYO_DETAIL"), strCertificationId, intSerialNumber)
                    For Each drData As DataRow In g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Select(strIdFilter & " AND SERIAL_NUMBER = " & intSerialNumber.ToString)
                        InsertDataRow(dbAcr, "T_SHINSEIINFO_BEF_KINGAKU_DTL", drData, getBefKingakuColumns(True))
                    Next

                    '受給者台帳（基本情報）
                    dicParam = New Dictionary(Of String, Object)
                    dbAcr.ExecuteParam(CreateSQL_UpdateJksDaityo_Base(drBase(0), drShinseiInfo, dicParam), dicParam)

                    '受給者台帳（受給状態・明細・停止フラグ）を置き換え
                    ReplaceRows(dbAcr, "T_JKSDAITYO_STATE", strCertificationId, getYearColumns("JUKYU_STATE_"))
                    ReplaceRows(dbAcr, "T_JKSDAITYO_DETAIL", strCertificationId, getDetailColumns())
                    ReplaceRows(dbAcr, "T_JKSDAITYO_TEISHI", strCertificationId, getYearColumns("TEISHI_FLG_"))

                    '単位制（グループ情報・単位数）を置き換え
                    If g_strCreditFlag = "1" Then
                        ' Group rows are written with a fixed column list, so ROW_ID and any other
                        ' data-set-only columns are left out.
                        ReplaceRows(dbAcr, "T_GROUP_INFO", strCertificationId, New String() {"CERTIFICATION_ID", "GROUP_ID", "GROUP_NAME", "UNITS", "START_YM", _
                                                                                             "REGISTER_KIKAN", "CREDIT_REGISTER_UNITS", "PLAN_BASE_AMOUNT", "FEES", _
                                                                                             "REDUCE_MONTH", "YEAR_UNITS_KIKANSTART", "YEAR_UNITS_KIKANEND", _
                                                                                             "RUISEKI_UNITS", "BIKOU"})
                        ReplaceRows(dbAcr, "T_JKSDAITYO_UNITS", strCertificationId, getUnitsColumns())
                    End If

                    p_intUpdateCount += 1
                Next

                '確定後のデータ取得
                g_dstData.Clear()
                g_dstCopy.Clear()
                ' The mode is switched before the reload because the query builders use it to
                ' limit rows to g_intStateSerialNo.
                g_intDispMode = enDispMode.eDecide
                Call DataSearch(dbAcr, g_dstData, g_intDispMode, g_strCreditFlag, Nothing)

                ' The success message appears while the transaction is still open; Commit follows
                ' after it is dismissed.
                If p_intUpdateCount > 0 Then
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_016", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                End If

                dbAcr.Commit()
                blnRet = True

            Catch ex As Exception
                ' Any failure undoes every write of this confirmation and is rethrown to
                ' btnDecide_Click's handler.
                dbAcr.Rollback()
                Throw ex
            Finally
                dbAcr.Close()
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]UpdateDB：終了", Nothing)
            End Try
        End Using

        Return blnRet
    End Function

    ''' <summary>
    ''' 証明書ID（とシリアル№）が一致する行を削除する
    ''' </summary>
    ''' <param name="p_blnSchoolSerial">状態管理シリアル№も条件にする（申請情報）</param>
    Private Sub DeleteByCertificationId(ByRef dbAcr As clsDBCommon, ByVal p_strTableName As String, ByVal p_strCertificationId As String, _
                                        ByVal p_intSerialNumber As Integer, ByVal p_blnSchoolSerial As Boolean)
        Dim dicParam As New Dictionary(Of String, Object)
        Dim sb As New StringBuilder

        ' The table name is concatenated; every caller here passes a fixed name.
        sb.AppendLine("DELETE FROM " & p_strTableName & " WHERE CERTIFICATION_ID = @CERTIFICATION_ID ")
        dicParam("@CERTIFICATION_ID") = p_strCertificationId
        ' A negative serial number drops that condition: ReplaceRows passes -1 to delete every row
        ' of the ID, while the application and before-change tables pass the application serial
        ' number.
        If p_intSerialNumber >= 0 Then
            sb.AppendLine(" AND SERIAL_NUMBER = @SERIAL_NUMBER ")
            dicParam("@SERIAL_NUMBER") = p_intSerialNumber
        End If
        ' Only the application table also matches the state serial number, so the same applicant's
        ' applications under other state serial numbers remain.
        If p_blnSchoolSerial Then
            sb.AppendLine(" AND SCHOOL_SERIAL_NUMBER = @SCHOOL_SERIAL_NUMBER ")
            dicParam("@SCHOOL_SERIAL_NUMBER") = g_intStateSerialNo
        End If

        dbAcr.ExecuteParam(sb.ToString, dicParam)
    End Sub

    ''' <summary>
    ''' 受給者のDB上の行を、データセットの行で置き換える
    ''' </summary>
    Private Sub ReplaceRows(ByRef dbAcr As clsDBCommon, ByVal p_strTableName As String, ByVal p_strCertificationId As String, ByVal p_strColumns() As String)
        ' Deletes every database row of the ID and inserts the current data-set rows; with none in
        ' the data set, the ID ends up with no rows in that table.
        DeleteByCertificationId(dbAcr, p_strTableName, p_strCertificationId, -1, False)
        For Each drData As DataRow In g_dstData.Tables(p_strTableName).Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(p_strCertificationId) & "'")
            InsertDataRow(dbAcr, p_strTableName, drData, p_strColumns)
        Next
    End Sub

    ''' <summary>
    ''' データ行を登録する（作成・更新日時、ユーザー、削除フラグ0を付ける）
    ''' </summary>
    Private Sub InsertDataRow(ByRef dbAcr As clsDBCommon, ByVal p_strTableName As String, ByVal p_drRow As DataRow, ByVal p_strColumns() As String)
        Dim dicParam As New Dictionary(Of String, Object)
        Dim sbColumn As New StringBuilder
        Dim sbValue As New StringBuilder
        Dim objValue As Object

        ' Parameters are numbered by column position: three columns give @P0, @P1 and @P2 in the
        ' same order as the column list.
        For i As Integer = 0 To p_strColumns.Length - 1
            objValue = p_drRow.Item(p_strColumns(i))
            '停止フラグの「0」はNULLで登録する
            If p_strColumns(i).StartsWith("TEISHI_FLG_") AndAlso objValue.ToString = "0" Then
                objValue = DBNull.Value
            End If
            sbColumn.Append(p_strColumns(i) & ", ")
            sbValue.Append("@P" & i.ToString & ", ")
            dicParam("@P" & i.ToString) = objValue
        Next
        dicParam("@USER_ID") = clsDefine._strUserID

        ' Audit columns follow the data columns and take SQLite's local current time and the
        ' logged-in user; DELETE_FLG is always 0.
        dbAcr.ExecuteParam("INSERT INTO " & p_strTableName & " (" & sbColumn.ToString & _
                           "CREATE_DATE, CREATE_USER_ID, UPDATE_DATE, UPDATE_USER_ID, DELETE_FLG) VALUES (" & sbValue.ToString & _
                           "datetime('now' , 'localtime'), @USER_ID, datetime('now' , 'localtime'), @USER_ID, 0)", dicParam)
    End Sub

    ''' <summary>
    ''' 証明書ID・年度と、1～12月の列名
    ''' </summary>
    Private Function getYearColumns(ByVal p_strPrefix As String) As String()
        ' The prefix "TEISHI_FLG_" gives CERTIFICATION_ID, TARGET_YEAR and TEISHI_FLG_1 to
        ' TEISHI_FLG_12, 14 names in all.
        Dim lstColumns As New List(Of String) From {"CERTIFICATION_ID", "TARGET_YEAR"}
        For i As Integer = 1 To 12
            lstColumns.Add(p_strPrefix & i.ToString)
        Next
        Return lstColumns.ToArray
    End Function

    ''' <summary>
    ''' 受給者台帳（明細）の列名
    ''' </summary>
    Private Function getDetailColumns() As String()
        ' Two keys, five amounts for each of 12 months (60) and five totals give 67 names; ROW_ID
        ' is not among them.
        Dim lstColumns As New List(Of String) From {"CERTIFICATION_ID", "TARGET_YEAR"}
        For i As Integer = 1 To 12
            For Each strName As String In New String() {"FEES_AMOUNT_", "REDUCE_AMOUNT_", "PAY_AMOUNT_", "ADD_AMOUNT_", "TOTAL_AMOUNT_"}
                lstColumns.Add(strName & i.ToString)
            Next
        Next
        lstColumns.AddRange(New String() {"FEES_TOTAL", "REDUCE_TOTAL", "PAY_TOTAL", "ADD_TOTAL", "ALL_TOTAL"})
        Return lstColumns.ToArray
    End Function

    ''' <summary>
    ''' 受給者台帳（単位数）の列名
    ''' </summary>
    Private Function getUnitsColumns() As String()
        ' Three keys, three amounts for each of 12 months (36) and BIKOU give 40 names.
        Dim lstColumns As New List(Of String) From {"CERTIFICATION_ID", "GROUP_ID", "TARGET_YEAR"}
        For i As Integer = 1 To 12
            For Each strName As String In New String() {"FEES_AMOUNT_", "REDUCE_AMOUNT_", "PAY_AMOUNT_"}
                lstColumns.Add(strName & i.ToString)
            Next
        Next
        lstColumns.Add("BIKOU")
        Return lstColumns.ToArray
    End Function

    ''' <summary>
    ''' 申請情報_変更前金額（内訳は12か月分）の列名
    ''' </summary>
    Private Function getBefKingakuColumns(ByVal p_blnDtl As Boolean) As String()
        Dim lstColumns As New List(Of String) From {"CERTIFICATION_ID", "SERIAL_NUMBER", "TARGET_YEAR"}
        ' With p_blnDtl False the loop runs once, giving only the _1 columns and 3 + 5 + 5 = 13
        ' names; with True it gives 3 + 60 + 5 = 68.
        For i As Integer = 1 To If(p_blnDtl, 12, 1)
            For Each strName As String In New String() {"FEES_AMOUNT_", "REDUCE_AMOUNT_", "PAY_AMOUNT_", "ADD_AMOUNT_", "TOTAL_AMOUNT_"}
                lstColumns.Add(strName & i.ToString)
            Next
        Next
        lstColumns.AddRange(New String() {"FEES_TOTAL", "REDUCE_TOTAL", "PAY_TOTAL", "ADD_TOTAL", "ALL_TOTAL"})
        Return lstColumns.ToArray
    End Function

    ''' <summary>
    ''' 状態管理登録SQL
    ''' </summary>
    Private Function CreateSQL_InsertStateManage(ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        sb.AppendLine("INSERT INTO T_STATE_MANAGE ")
        ' One state row per confirmed file, holding school, year, serial number, processing kind,
        ' modification count and source CSV name.
        sb.AppendLine("( TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE, TARGET_YEAR, SERIAL_NUMBER, DELETE_FLG, SYORI_KBN, MODIFY_TIMES, STATUS ")
        sb.AppendLine(" , SHINSEI_CSV_FILE_NAME, CREATE_DATE, CREATE_USER_ID, UPDATE_DATE, UPDATE_USER_ID ) ")
        sb.AppendLine("VALUES ")
        sb.AppendLine("( @TDFK_ID, @SCHOOL_SYU, @SCHOOL_ID, @COURSE, @TARGET_YEAR, @SERIAL_NUMBER, 0, @SYORI_KBN, @MODIFY_TIMES, @STATUS ")
        sb.AppendLine(" , @SHINSEI_CSV_FILE_NAME, datetime('now' , 'localtime'), @USER_ID, datetime('now' , 'localtime'), @USER_ID ) ")

        dicParam("@TDFK_ID") = clsDefine._strTDFKCode
        dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
        dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode
        dicParam("@COURSE") = clsDefine._strSchoolCource
        dicParam("@TARGET_YEAR") = clsDefine._intShoriNendo.ToString
        dicParam("@SERIAL_NUMBER") = g_intStateSerialNo
        dicParam("@SYORI_KBN") = g_strSyoriKbn
        dicParam("@MODIFY_TIMES") = g_intModifyNo.ToString
        dicParam("@STATUS") = clsDefine.clsShinseiStatus.TOUROKU
        dicParam("@SHINSEI_CSV_FILE_NAME") = g_strInCsvName
        dicParam("@USER_ID") = clsDefine._strUserID

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 申請情報登録SQL（開始年月のない申請はダミー開始年月で登録）
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfo(ByVal p_drRow As DataRow, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder

        sb.AppendLine("INSERT INTO T_SHINSEIINFO ")
        sb.AppendLine("( CERTIFICATION_ID, SERIAL_NUMBER, DELETE_FLG, APPLY_DAY, APPLY_KUBUN, START_YM, STATUS ")
        sb.AppendLine(" , SETVALUE, SETVALUE2, SETVALUE3, SETVALUE4, SETVALUE5, SETVALUE6, SETVALUE7, SETVALUE8, SETVALUE9, SETVALUE10 ")
        sb.AppendLine(" , SCHOOL_SERIAL_NUMBER, BIKOU, CREATE_DATE, CREATE_USER_ID, UPDATE_DATE, UPDATE_USER_ID ) ")
        sb.AppendLine("VALUES ")
        sb.AppendLine("( @CERTIFICATION_ID, @SERIAL_NUMBER, 0, @APPLY_DAY, @APPLY_KUBUN, @START_YM, @STATUS ")
        sb.AppendLine(" , @SETVALUE, @SETVALUE2, @SETVALUE3, @SETVALUE4, @SETVALUE5, @SETVALUE6, @SETVALUE7, @SETVALUE8, @SETVALUE9, @SETVALUE10 ")
        sb.AppendLine(" , @SCHOOL_SERIAL_NUMBER, @BIKOU, datetime('now' , 'localtime'), @USER_ID, datetime('now' , 'localtime'), @USER_ID ) ")

        dicParam("@CERTIFICATION_ID") = p_drRow.Item("CERTIFICATION_ID").ToString
        dicParam("@SERIAL_NUMBER") = CInt(p_drRow.Item("SERIAL_NUMBER"))
        dicParam("@APPLY_DAY") = p_drRow.Item("APPLY_DAY")
        dicParam("@APPLY_KUBUN") = p_drRow.Item("APPLY_KUBUN").ToString
        ' A set start month is moved to the first day of its month; a missing one is stored as the
        ' dummy start month, which IsDummyStartYm later recognizes.
        If clsCommon.CheckSetValue(p_drRow.Item("START_YM")) Then
            dicParam("@START_YM") = clsCommon.funcStMonthFirst(CDate(p_drRow.Item("START_YM")))
        Else
            dicParam("@START_YM") = CDate(clsDefine.DUMMY_START_YM)
        End If
        dicParam("@STATUS") = clsDefine.clsShinseiStatus.TOUROKU
        dicParam("@SETVALUE") = p_drRow.Item("SETVALUE")
        For i As Integer = 2 To 10
            dicParam("@SETVALUE" & i.ToString) = p_drRow.Item("SETVALUE" & i.ToString)
        Next
        ' The state serial number is stored, not the CSV's school serial number, since the read
        ' queries join this column to T_STATE_MANAGE.SERIAL_NUMBER.
        dicParam("@SCHOOL_SERIAL_NUMBER") = g_intStateSerialNo
        dicParam("@BIKOU") = p_drRow.Item("BIKOU")
        dicParam("@USER_ID") = clsDefine._strUserID

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 受給者台帳（基本情報）更新SQL
    ''' </summary>
    Private Function CreateSQL_UpdateJksDaityo_Base(ByVal p_drRow As DataRow, ByVal p_drShinseiInfo As DataRow, ByRef dicParam As Dictionary(Of String, Object)) As String
        Dim sb As New StringBuilder
        Dim strCertificateStatus As String = p_drRow.Item("CERTIFICATE_STATUS").ToString
        ' The addition kind at the calculation month decides whether planned amounts are written
        ' at all.
        Dim strKasanKubun As String = getKasanKubun(p_drRow.Item("CERTIFICATION_ID").ToString, getCalcStartYm(p_drShinseiInfo, p_drRow))

        sb.AppendLine("UPDATE T_JKSDAITYO_BASE ")
        sb.AppendLine(" SET ")
        sb.AppendLine("   CERTIFICATE_STATUS = @CERTIFICATE_STATUS ")
        sb.AppendLine(" , NAME               = @NAME ")
        sb.AppendLine(" , NAME_KANA          = @NAME_KANA ")
        sb.AppendLine(" , BIRTHDAY           = @BIRTHDAY ")
        sb.AppendLine(" , ADDRESS            = @ADDRESS ")
        sb.AppendLine(" , ZANKIKAN           = @ZANKIKAN ")
        sb.AppendLine(" , DATE2              = @DATE2 ")
        sb.AppendLine(" , FEES               = @FEES ")
        sb.AppendLine(" , REDUCE_AMOUNT      = @REDUCE_AMOUNT ")
        dicParam("@CERTIFICATE_STATUS") = strCertificateStatus
        For Each strColumn As String In New String() {"NAME", "NAME_KANA", "BIRTHDAY", "ADDRESS", "ZANKIKAN", "DATE2", "FEES", "REDUCE_AMOUNT"}
            dicParam("@" & strColumn) = clsCommon.convNullToDBNull(p_drRow.Item(strColumn))
        Next

        '認定の場合　各金額項目もセット（所得制限・差止・停止等はNULL）
        If strKasanKubun <> "" Then
            ' When there is no addition row for that year, the kind is empty and the
            ' planned-amount columns keep their database values.
            sb.AppendLine(" , PLAN_BASE_AMOUNT = @PLAN_BASE_AMOUNT ")
            sb.AppendLine(" , PLAN_ADD_AMOUNT  = @PLAN_ADD_AMOUNT ")
            sb.AppendLine(" , PLAN_PAY_AMOUNT  = @PLAN_PAY_AMOUNT ")
            ' Option 0 is passed for base and payment and option 1 for addition, along with the
            ' kind and the new status.
            dicParam("@PLAN_BASE_AMOUNT") = ConvAllowValue(p_drRow.Item("PLAN_BASE_AMOUNT"), strKasanKubun, 0, strCertificateStatus)
            dicParam("@PLAN_ADD_AMOUNT") = ConvAllowValue(p_drRow.Item("PLAN_ADD_AMOUNT"), strKasanKubun, 1, strCertificateStatus)
            dicParam("@PLAN_PAY_AMOUNT") = ConvAllowValue(p_drRow.Item("PLAN_PAY_AMOUNT"), strKasanKubun, 0, strCertificateStatus)
        End If

        '加算単位制
        If g_strCreditFlag = "1" Then
            ' Credit columns are updated only for per-credit files; per-period files leave them
            ' unchanged.
            For Each strColumn As String In New String() {"CREDIT_UNIT_FEES", "CREDIT_REDUCE_FEES", "ALL_UNITS", "RUISEKI_UNITS", "CREDIT_REGISTER_KIKAN", "CREDIT_REGISTER_UNITS"}
                sb.AppendLine(" , " & strColumn & " = @" & strColumn & " ")
                dicParam("@" & strColumn) = clsCommon.convNullToDBNull(p_drRow.Item(strColumn))
            Next
        End If

        sb.AppendLine(" , UPDATE_DATE        = datetime('now' , 'localtime') ")
        sb.AppendLine(" , UPDATE_USER_ID     = @USER_ID ")
        sb.AppendLine(" WHERE CERTIFICATION_ID = @CERTIFICATION_ID ")
        sb.AppendLine("   AND SCHOOL_SYU       = @SCHOOL_SYU ")
        sb.AppendLine("   AND SCHOOL_ID        = @SCHOOL_ID ")
        dicParam("@USER_ID") = clsDefine._strUserID
        dicParam("@CERTIFICATION_ID") = p_drRow.Item("CERTIFICATION_ID").ToString
        dicParam("@SCHOOL_SYU") = clsDefine._strSchoolShu
        dicParam("@SCHOOL_ID") = clsDefine._strSchoolCode

        Return sb.ToString
    End Function

    ''' <summary>
    ''' 計画額の登録値（clsCommon.ConvAllowDBDataが「NULL」とする場合はNULL）
    ''' </summary>
    Private Function ConvAllowValue(ByVal p_objValue As Object, ByVal p_strKasanKubun As String, ByVal p_intOption As Integer, ByVal p_strStatus As String) As Object
        ' ConvAllowDBData returns the text "NULL" when the amount may not be stored; that becomes
        ' a DBNull parameter, and any other result stores the original value.
        If clsCommon.ConvAllowDBData(p_objValue.ToString, p_strKasanKubun, p_intOption, p_strStatus) = "NULL" Then
            Return DBNull.Value
        End If
        Return clsCommon.convNullToDBNull(p_objValue)
    End Function

    ''' <summary>
    ''' 加算区分取得（計算開始年月の月の T_JKSDAITYO_KASAN.KASAN_KBN_n）
    ''' </summary>
    Private Function getKasanKubun(ByVal p_strCertificationId As String, ByVal p_dtmStartYm As Date) As String
        ' The year key comes from funcDate2year and the column suffix from funcMh2MhNo; the
        ' addition rows searched are those loaded from the database.
        Dim intYear As Integer = clsCalcCommon.funcDate2year(p_dtmStartYm)
        Dim intMonth As Integer = clsCalcCommon.funcMh2MhNo(p_dtmStartYm.Month)
        ' TARGET_YEAR is compared as a quoted string in the filter.
        Dim drKasan() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(p_strCertificationId) & "' AND TARGET_YEAR = '" & intYear.ToString & "'")

        ' An empty string tells CreateSQL_UpdateJksDaityo_Base to skip the planned amounts.
        If drKasan.Length > 0 Then
            Return drKasan(0).Item("KASAN_KBN_" & intMonth.ToString).ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' 申請情報_変更前金額（計算開始年月の月額と処理対象年度の年額）を作成する
    ''' </summary>
    Private Sub setShinseiInfo_BefKingaku(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer, ByVal p_dtStartYm As Date)
        Dim drBefKingaku As DataRow = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").NewRow
        Dim intShinseiNendo As Integer = clsDefine._intShoriNendo

        drBefKingaku("CERTIFICATION_ID") = p_strCertificationId
        drBefKingaku("SERIAL_NUMBER") = p_intSerialNo
        drBefKingaku("TARGET_YEAR") = intShinseiNendo
        ' Month amounts at the calculation month go into the _1 columns (options 1 to 5), and
        ' yearly totals for the processing year come from funcGetSikyuNendogaku with the same
        ' options.
        drBefKingaku("FEES_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 1, p_strCertificationId)
        drBefKingaku("REDUCE_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 2, p_strCertificationId)
        drBefKingaku("PAY_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 3, p_strCertificationId)
        drBefKingaku("ADD_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 4, p_strCertificationId)
        drBefKingaku("TOTAL_AMOUNT_1") = clsCalcCommon.funcGetSikyuGetsugaku(p_dtStartYm, p_dtDetail, 5, p_strCertificationId)
        drBefKingaku("FEES_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 1, p_strCertificationId)
        drBefKingaku("REDUCE_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 2, p_strCertificationId)
        drBefKingaku("PAY_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 3, p_strCertificationId)
        drBefKingaku("ADD_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 4, p_strCertificationId)
        drBefKingaku("ALL_TOTAL") = clsCalcCommon.funcGetSikyuNendogaku(intShinseiNendo, p_dtDetail, 5, p_strCertificationId)
        g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").Rows.Add(drBefKingaku)
        g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU").AcceptChanges()
    End Sub

    ''' <summary>
    ''' 申請情報_変更前金額内訳（DB上の明細の写し）を作成する
    ''' </summary>
    Private Sub setShinseiInfo_BefKingakuDtl(ByVal p_dtDetail As DataTable, ByVal p_strCertificationId As String, ByVal p_intSerialNo As Integer)
        Dim drData As DataRow
        Dim strColumns() As String = getBefKingakuColumns(True)

        ' One row per database detail year of the applicant; every column but SERIAL_NUMBER is
        ' copied by name, so the detail table must hold the other 67 names.
        For Each drDetail As DataRow In p_dtDetail.Select("CERTIFICATION_ID = '" & clsDBCommon.RpKg(p_strCertificationId) & "'")
            drData = g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").NewRow
            For Each strColumn As String In strColumns
                If strColumn <> "SERIAL_NUMBER" Then
                    drData.Item(strColumn) = drDetail.Item(strColumn)
                End If
            Next
            drData.Item("SERIAL_NUMBER") = p_intSerialNo
            g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").Rows.Add(drData)
        Next
        g_dstData.Tables("T_SHINSEIINFO_BEF_KINGAKU_DTL").AcceptChanges()
    End Sub

#End Region

End Class
