' Shared helpers for a Windows Forms application whose settings, school context and cached master
' tables live in shared fields of clsDefine. subGetConfig reads the appSettings, resolves folders
' and ends by calling subGetSystemIniData. The set…Master methods then fill DataTables from
' MASTER.db in the configured DB folder. The combo builders, Conv… lookups, the income-limit
' calculation and the report string helpers read those cached tables, so configuration must load
' before any master. subSetCommonInfo must also run before helpers that build school-specific
' paths, SQL or numbers. Other members style DataGridViews, validate and convert input, build
' SQLite SQL text, derive fiscal periods and check folders, tables and columns.
Imports System.Configuration
Imports System.IO
Imports System.Text

''' <summary>
''' Every member is Shared and all state is kept in clsDefine, so callers use clsCommon.Member
''' directly, and a clsDefine field changed here is seen by all later callers.
''' </summary>
Public Class clsCommon

    '----------------------------------------------------------------------------------------------
    '　定数宣言
    '----------------------------------------------------------------------------------------------

    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    '　定数(各FORM名)
    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    Public Const INT_FORM_WINSTATUS_MAXIMIZED As Integer = 2   'Form表示方法(最大化)

    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    '　定数(文字設定関連数値　フォント、サイズ、ｶﾗｰ)
    '""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
    Public Const INT_BASE_CHAR_FONT As String = "ＭＳ ゴシック"
    Public Const INT_BASE_CHAR_SIZE As String = "9pt"
    Public Const INT_BASE_CHAR_COLOR As String = "Black"
    Public Const C_TDFK As String = "都道府県名："

    Public Const C_SYORINEN As String = "処理対象年度："
    Public Const C_SHOOLNAME As String = "学校名称："

    Public Const TYPE_JUGYORYO As Integer = 1
    Public Const TYPE_GENMENGAKU As Integer = 2
    Public Const TYPE_SIKYUGAKU As Integer = 3
    Public Const TYPE_KASANGAKU As Integer = 4
    Public Const TYPE_SIKYUGOKEI As Integer = 5

    Public Const REPORT_TYPE_PAGE As Integer = 1  '当項目を含んである帳票をオープンする際に初期化有。
    Public Const REPORT_TYPE_SECTION As Integer = 0  '当項目を含んである帳票をオープンする際に初期化無。


    ''' <summary>
    ''' This is the only TARGET_YEAR whose income-limit rows MakeComboSyotokuGendoMaster lists. It
    ''' is compared as quoted text in the DataTable filter, so it must match the stored column text
    ''' exactly.
    ''' </summary>
    Public Const M_SYOTOKU_GENDO_MIN_TARGET_YEAR As String = "201404" '所得制限マスタの最小データの対象年月


    ''' <summary>
    ''' These colors are Shared ReadOnly rather than Const because Visual Basic allows Const only
    ''' for primitive types, strings and enums, not for the Color structure.
    ''' </summary>
    Public Shared ReadOnly DGV_BACK_COLOR As Color = SystemColors.AppWorkspace '//DataGridView背景色
    Public Shared ReadOnly DEF_DGV_CHDCS_BACK_COLOR As Color = SystemColors.Control  '//DataGridView列ヘッダーの背景色
    Public Shared ReadOnly DEF_DGV_CHDCS_FORE_COLOR As Color = SystemColors.WindowText   '//DataGridView列ヘッダーの前景色
    'リスト
    Public Shared ReadOnly DEF_DGV_DCS_BACK_COLOR_LIST As Color = SystemColors.Window      '//DataGridViewセルのデフォルトの背景色
    Public Shared ReadOnly DEF_DGV_DCS_FORE_COLOR_LIST As Color = SystemColors.WindowText     '//DataGridViewセルのデフォルトの前景色
    ''' <summary>
    ''' In the LIST and INPUT sets the selection colors equal the normal colors, so a selected row
    ''' or cell looks the same as an unselected one. Only the SELECT set below paints selections
    ''' with the system highlight colors.
    ''' </summary>
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_BACK_COLOR_LIST As Color = SystemColors.Window '//DataGridViewの選択されているセルの背色
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_FORE_COLOR_LIST As Color = SystemColors.WindowText '//DataGridViewの選択されているセルの前景色
    '入力(列選択)
    Public Shared ReadOnly DEF_DGV_DCS_BACK_COLOR_INPUT As Color = SystemColors.Window      '//DataGridViewセルのデフォルトの背景色
    Public Shared ReadOnly DEF_DGV_DCS_FORE_COLOR_INPUT As Color = SystemColors.WindowText     '//DataGridViewセルのデフォルトの前景色
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_BACK_COLOR_INPUT As Color = SystemColors.Window '//DataGridViewの選択されているセルの背色
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_FORE_COLOR_INPUT As Color = SystemColors.WindowText '//DataGridViewの選択されているセルの前景色
    '選択
    Public Shared ReadOnly DEF_DGV_DCS_BACK_COLOR_SELECT As Color = SystemColors.Window      '//DataGridViewセルのデフォルトの背景色
    Public Shared ReadOnly DEF_DGV_DCS_FORE_COLOR_SELECT As Color = SystemColors.WindowText     '//DataGridViewセルのデフォルトの前景色
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_BACK_COLOR_SELECT As Color = SystemColors.Highlight '//DataGridViewの選択されているセルの背色
    Public Shared ReadOnly DEF_DGV_DCS_SELECTION_FORE_COLOR_SELECT As Color = SystemColors.HighlightText '//DataGridViewの選択されているセルの前景色
    '入力(列選択)
    Public Shared ReadOnly DGV_DCS_BACK_COLOR_READ_ONLY As Color = Color.LightGray         '//入力不可能なセル、列、行の背景色
    Public Shared ReadOnly DGV_DCS_FORE_COLOR_READ_ONLY As Color = SystemColors.WindowText     '//入力不可能なセル、列、行の前景色

    Public Shared ReadOnly DGV_BACK_COLOR_TEMPORARY As Color = Color.LightGray  '//一時データの背景色
    Public Shared ReadOnly DGV_FORE_COLOR_TEMPORARY As Color = SystemColors.WindowText  '//一時データの前景色

    Public Shared ReadOnly DGV_BACK_COLOR_WARNING As Color = Color.Yellow       '//エラーデータの背景色
    Public Shared ReadOnly DGV_FORE_COLOR_WARNING As Color = SystemColors.WindowText     '//エラーデータの前景色

    Public Shared ReadOnly DGV_BACK_COLOR_ERROR As Color = Color.LightPink       '//エラーデータの背景色
    Public Shared ReadOnly DGV_FORE_COLOR_ERROR As Color = SystemColors.WindowText       '//エラーデータの前景色

    ''' <summary>
    ''' These are the modes taken by the two-argument dgvInitialize. Any other value applies only
    ''' that method's common settings and leaves ReadOnly and the default cell colors as they were.
    ''' </summary>
    Public Const DGV_MODE_LIST As Integer = 1
    Public Const DGV_MODE_INPUT As Integer = 2
    Public Const DGV_MODE_SELECT As Integer = 3

    ''' <summary>
    ''' These row states are taken by dgvChangeRowsColor and dgvChangeCellsColor. A value outside 1
    ''' to 4 changes no colors.
    ''' </summary>
    Public Const DGV_ROWS_STATE_OK As Integer = 1    '//DataGridViewの行ステート　正常
    Public Const DGV_ROWS_STATE_ERROR As Integer = 2    '//DataGridViewの行ステート　エラー
    Public Const DGV_ROWS_STATE_WARNING As Integer = 3    '//DataGridViewの行ステート　警告
    Public Const DGV_ROWS_STATE_TEMPORARY As Integer = 4    '//DataGridViewの行ステート　一時保存

    Public Const MODE_READ_ONLY As Integer = 1
    Public Const MODE_INPUT As Integer = 2
    Public Const MODE_SELECT As Integer = 3

    Public Const CERTIFICATION_ID_FLG_OFF As Integer = 0
    Public Const CERTIFICATION_ID_FLG_ON As Integer = 1

    ''' <summary>
    ''' Unlike the certification flag pair above, this pair is inverted: ON is 0 and OFF is 1. Code
    ''' must therefore compare with these names rather than assume that 1 means on.
    ''' </summary>
    Public Const ALLOWANCE_FLG_ON As Integer = 0
    Public Const ALLOWANCE_FLG_OFF As Integer = 1

    ''' <summary>
    ''' This is the upper bound on the number of certification IDs that the two report SQL builders
    ''' put into an IN list. With more IDs than this, or with none, they add no WHERE clause and the
    ''' query returns every row of the table.
    ''' </summary>
    Public Const SQL_IN_MAX As Integer = 999    'IN句に指定できる最大数

    ''' <summary>
    ''' Table names in the plain-array form that funcCheckTable takes. That method reports False
    ''' when any listed table is missing from the SQLite file.
    ''' </summary>
    Public Shared chkSchTables() As String = {"T_SHINSEIINFO_BEF_KINGAKU_DTL", "W_SHINSEIINFO_BEF_KINGAKU_DTL"}
    ''' <summary>
    ''' Each entry has the form 'TABLE;COLUMN', which funcCheckTableField splits on the semicolon.
    ''' Every element holds exactly one table and one column.
    ''' </summary>
    Public Shared chkSchTableFields() As String = {"T_JKSDAITYO_SYUNYU;SHINSEI_SHINAI_FLG", "T_JKSDAITYO_SYUNYU;GUARDIAN_1_INCOME_2", "T_JKSDAITYO_SYUNYU;GUARDIAN_2_INCOME_2", "W_JKSDAITYO_SYUNYU;SHINSEI_SHINAI_FLG", "W_JKSDAITYO_SYUNYU;GUARDIAN_1_INCOME_2", "W_JKSDAITYO_SYUNYU;GUARDIAN_2_INCOME_2"}

    ''' <summary>
    ''' Runs the error path in a fixed order. The busy state is cleared first so the main form is
    ''' enabled again, then the exception is logged, then the message built from exc.Message is
    ''' shown, and finally the main form is closed. Any exception raised during these steps is
    ''' caught and dropped, so this handler itself does not throw back into its caller.
    ''' </summary>
    Public Shared Sub subException(ByRef frmForm As Form, ByVal exc As Exception)
        Try

            '////////////////////////////////////////////////////////////////
            'プログレス解除
            '////////////////////////////////////////////////////////////////
            subProgress(frmForm, clsCommon.C_PROGRESSBAR.ST_HIDE)

            '////////////////////////////////////////////////////////////////
            'エラーログ出力
            '////////////////////////////////////////////////////////////////
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", exc)

            '////////////////////////////////////////////////////////////////
            'エラーメッセージを表示する
            '////////////////////////////////////////////////////////////////
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage("clsCommon", "MSG_001", exc.Message.ToString, "", ""), System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)

            '////////////////////////////////////////////////////////////////
            '強制終了
            '////////////////////////////////////////////////////////////////
            mfmMain.GetInstance().close()

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' 設定ファイル読取処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub subGetConfig()

        ' Loads the settings from appSettings into clsDefine, then reads system.ini through
        ' subGetSystemIniData. All fields are reset first, so a missing or non-numeric key leaves
        ' a known value: -1 for numbers and String.Empty for text. Any exception, including one
        ' rethrown by subGetSystemIniData, is caught and dropped. Fields not yet reached keep
        ' these reset values, and the caller gets no signal.
        Try
            '////////////////////////////////////////////////////////////////
            '変数初期化
            '////////////////////////////////////////////////////////////////
            clsDefine._strConfSystemName = String.Empty
            clsDefine._strConfSystemVersion = String.Empty
            ' -1 is the "not configured" value for numeric settings. The folder steps below only
            ' test for kind 1, so a folder whose kind stays -1 is used exactly as written and is
            ' not combined with the base directory.
            clsDefine._intConfSystemMode = -1
            clsDefine._intConfLogSaveFolderKbn = -1
            clsDefine._strConfLogSaveFolder = String.Empty
            clsDefine._intConfLogMode = -1
            clsDefine._intConfLogSaveDay = -1

            clsDefine._intConfAccessLogMode = -1
            clsDefine._intConfAccessLogSaveDay = -1
            clsDefine._intConfErrorLogMode = -1
            clsDefine._intConfErrorLogSaveDay = -1
            clsDefine._intConfDebugLogMode = -1
            clsDefine._intConfDebugLogSaveDay = -1
            clsDefine._intConfDbFoldeKbn = -1
            clsDefine._strConfDbFolder = String.Empty
            clsDefine._strConfDbExtension = String.Empty
            clsDefine._intConfCsvOutFolderKbn = -1
            clsDefine._strConfCsvOutFolder = String.Empty
            clsDefine._intConfCsvInFolderKbn = -1
            clsDefine._strConfCsvInFolder = String.Empty
            clsDefine._intConfReportOutFolderKbn = -1
            clsDefine._strConfReportOutFolder = String.Empty
            clsDefine._intSetupFolderKbn = -1
            clsDefine._strSetupFolder = String.Empty
            clsDefine._intConfReportTemplateFolderKbn = -1
            clsDefine._strConfReportTemplateFolder = String.Empty
            clsDefine._intConfIniFileFolderKbn = -1
            clsDefine._strConfIniFileFolder = String.Empty
            clsDefine._intConfIconFolderKbn = -1
            clsDefine._strConfIconFolder = String.Empty

            '設定ファイルからデータ取得
            'ログ保存先区分
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("LogSaveFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("LogSaveFolderKbn")) Then
                ' The kind is read before the matching folder because the folder step below tests
                ' it. Swapping the two would leave every folder resolved as written.
                clsDefine._intConfLogSaveFolderKbn = CInt(ConfigurationManager.AppSettings("LogSaveFolderKbn"))
            End If

            'ログ保存先
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("LogSaveFolder")) Then
                clsDefine._strConfLogSaveFolder = ConfigurationManager.AppSettings("LogSaveFolder")
                ' Kind 1 means the folder is relative to the executable's base directory.
                ' Path.Combine joins the two, e.g. base 'C:\App\' and 'Log' give 'C:\App\Log'. If
                ' the configured folder is already rooted, Path.Combine returns it unchanged. Any
                ' other kind keeps the text as written.
                If clsDefine._intConfLogSaveFolderKbn = 1 Then
                    clsDefine._strConfLogSaveFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfLogSaveFolder)
                End If
            End If

            'ログ保存モード
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("LogMode")) AndAlso IsNumeric(ConfigurationManager.AppSettings("LogMode")) Then
                clsDefine._intConfLogMode = CInt(ConfigurationManager.AppSettings("LogMode"))
            End If

            'ログ保存日数
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("LogSaveDay")) AndAlso IsNumeric(ConfigurationManager.AppSettings("LogSaveDay")) Then
                ' IsNumeric also accepts decimals, and CInt then rounds half to even: '2.5'
                ' becomes 2 and '3.5' becomes 4. A value beyond Integer range passes IsNumeric but
                ' makes CInt throw, which ends the whole method through the outer Catch.
                clsDefine._intConfLogSaveDay = CInt(ConfigurationManager.AppSettings("LogSaveDay"))
            End If

            'アクセスログモード
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("AccessLogMode")) AndAlso IsNumeric(ConfigurationManager.AppSettings("AccessLogMode")) Then
                clsDefine._intConfAccessLogMode = CInt(ConfigurationManager.AppSettings("AccessLogMode"))
            End If
            'アクセスログ保存日数
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("AccessLogSaveDay")) AndAlso IsNumeric(ConfigurationManager.AppSettings("AccessLogSaveDay")) Then
                clsDefine._intConfAccessLogSaveDay = CInt(ConfigurationManager.AppSettings("AccessLogSaveDay"))
            End If

            'エラーログモード
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ErrorLogMode")) AndAlso IsNumeric(ConfigurationManager.AppSettings("ErrorLogMode")) Then
                clsDefine._intConfErrorLogMode = CInt(ConfigurationManager.AppSettings("ErrorLogMode"))
            End If
            'エラーログ保存日数
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ErrorLogSaveDay")) AndAlso IsNumeric(ConfigurationManager.AppSettings("ErrorLogSaveDay")) Then
                clsDefine._intConfErrorLogSaveDay = CInt(ConfigurationManager.AppSettings("ErrorLogSaveDay"))
            End If

            'デバックログモード
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("DebugLogMode")) AndAlso IsNumeric(ConfigurationManager.AppSettings("DebugLogMode")) Then
                clsDefine._intConfDebugLogMode = CInt(ConfigurationManager.AppSettings("DebugLogMode"))
            End If
            'デバッグログ保存日数
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("DebugLogSaveDay")) AndAlso IsNumeric(ConfigurationManager.AppSettings("DebugLogSaveDay")) Then
                clsDefine._intConfDebugLogSaveDay = CInt(ConfigurationManager.AppSettings("DebugLogSaveDay"))
            End If

            'DB
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("DBFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("DBFolderKbn")) Then
                clsDefine._intConfDbFoldeKbn = CInt(ConfigurationManager.AppSettings("DBFolderKbn"))
            End If
            ' The DB folder feeds every MASTER.db path in this class and the school DB path from
            ' getSchoolFilePath. An empty value makes those paths start with a bare backslash or a
            ' bare file name.
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("DBFolder")) Then
                clsDefine._strConfDbFolder = ConfigurationManager.AppSettings("DBFolder")
                If clsDefine._intConfDbFoldeKbn = 1 Then
                    clsDefine._strConfDbFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfDbFolder)
                End If
            End If
            ' The extension has no kind flag and is stored verbatim when present.
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("DBExtension")) Then
                clsDefine._strConfDbExtension = ConfigurationManager.AppSettings("DBExtension")
            End If

            '（出力用）CSV
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("CSVOutFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("CSVOutFolderKbn")) Then
                clsDefine._intConfCsvOutFolderKbn = CInt(ConfigurationManager.AppSettings("CSVOutFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("CSVOutFolder")) Then
                clsDefine._strConfCsvOutFolder = ConfigurationManager.AppSettings("CSVOutFolder")
                If clsDefine._intConfCsvOutFolderKbn = 1 Then
                    clsDefine._strConfCsvOutFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfCsvOutFolder)
                End If
            End If

            '（入力用）CSV
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("CSVInFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("CSVInFolderKbn")) Then
                clsDefine._intConfCsvInFolderKbn = CInt(ConfigurationManager.AppSettings("CSVInFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("CSVInFolder")) Then
                clsDefine._strConfCsvInFolder = ConfigurationManager.AppSettings("CSVInFolder")
                If clsDefine._intConfCsvInFolderKbn = 1 Then
                    clsDefine._strConfCsvInFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfCsvInFolder)
                End If
            End If

            'レポートCSV（出力用）
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ReportOutFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("ReportOutFolderKbn")) Then
                clsDefine._intConfReportOutFolderKbn = CInt(ConfigurationManager.AppSettings("ReportOutFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ReportOutFolder")) Then
                clsDefine._strConfReportOutFolder = ConfigurationManager.AppSettings("ReportOutFolder")
                If clsDefine._intConfReportOutFolderKbn = 1 Then
                    clsDefine._strConfReportOutFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfReportOutFolder)
                End If
            End If

            'インストールフォルダー
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("SetupFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("SetupFolderKbn")) Then
                clsDefine._intSetupFolderKbn = CInt(ConfigurationManager.AppSettings("SetupFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("SetupFolder")) Then
                clsDefine._strSetupFolder = ConfigurationManager.AppSettings("SetupFolder")
                If clsDefine._intSetupFolderKbn = 1 Then
                    clsDefine._strSetupFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strSetupFolder)
                End If
            End If

            'レポートテンプレート
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ReportTemplateFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("ReportTemplateFolderKbn")) Then
                clsDefine._intConfReportTemplateFolderKbn = CInt(ConfigurationManager.AppSettings("ReportTemplateFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("ReportTemplateFolder")) Then
                clsDefine._strConfReportTemplateFolder = ConfigurationManager.AppSettings("ReportTemplateFolder")
                If clsDefine._intConfReportTemplateFolderKbn = 1 Then
                    clsDefine._strConfReportTemplateFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfReportTemplateFolder)
                End If
            End If

            'イニシャルファイル
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("IniFileFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("IniFileFolderKbn")) Then
                clsDefine._intConfIniFileFolderKbn = CInt(ConfigurationManager.AppSettings("IniFileFolderKbn"))
            End If
            ' The ini folder must be resolved here, before the call at the end of this method,
            ' because subGetSystemIniData builds the system.ini path from _strConfIniFileFolder.
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("IniFileFolder")) Then
                clsDefine._strConfIniFileFolder = ConfigurationManager.AppSettings("IniFileFolder")
                If clsDefine._intConfIniFileFolderKbn = 1 Then
                    clsDefine._strConfIniFileFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfIniFileFolder)
                End If
            End If

            'アイコン
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("IconFolderKbn")) AndAlso IsNumeric(ConfigurationManager.AppSettings("IconFolderKbn")) Then
                clsDefine._intConfIconFolderKbn = CInt(ConfigurationManager.AppSettings("IconFolderKbn"))
            End If
            If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("IconFolder")) Then
                clsDefine._strConfIconFolder = ConfigurationManager.AppSettings("IconFolder")
                If clsDefine._intConfIconFolderKbn = 1 Then
                    clsDefine._strConfIconFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsDefine._strConfIconFolder)
                End If
            End If

            '初期設定ファイルから各種データの読込を行う。
            subGetSystemIniData()

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Reads system.ini line by line and copies the recognised keys into clsDefine. On each line
    ''' double quotes become spaces and the line is trimmed. The line is then claimed by the first
    ''' key in the ElseIf chain that occurs anywhere in it. That key and the one character after it
    ''' are removed, and the rest is the value. A failure while parsing a numeric or date key is
    ''' rethrown, which stops reading at that line.
    ''' </summary>
    Public Shared Sub subGetSystemIniData()

        Dim sr As StreamReader = Nothing
        Try
            Dim i As Integer
            Dim str, strSystemName, strSystemVersion, strSystemMode, _
                strGroupStartYmMin, strGroupStartYmMax, strTeishiExtendMonth, strMsgDspCertificaionIdCnt As String
            Dim strCsvInputChk As String
            Dim strFuninteiRiyuSyoruiFubi, strFuniteiRiyuSyotokuSeigen As String
            Dim strSyunyuDofukenminzeiStartYm As String
            Dim strSystemIniFilePath As String = ""
            Dim strPath As String = ""
            Dim strFuninteiRiyuShinseiNashi As String

            strPath = clsDefine._strConfIniFileFolder
            ' The file name is appended after a backslash, so an empty ini folder gives the
            ' root-relative path '\system.ini'.
            strSystemIniFilePath = strPath + "\system.ini"

            'ファイルの存在するか？
            If Not System.IO.File.Exists(strSystemIniFilePath) Then
                clsMsgCommon.funcShowMsgErr("システムファイルが存在しません。", System.Windows.Forms.MessageBoxIcon.Error, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            End If

            '////////////////////////////////////////////////////////////////////////////////////////////////////
            'システムiniファイルから、システム(実行形式)名を取得する
            '////////////////////////////////////////////////////////////////////////////////////////////////////
            i = 0
            ' The file is decoded as Shift-JIS, so it must be saved in that encoding for Japanese
            ' text values to read back unchanged.
            sr = New StreamReader(strSystemIniFilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
            str = Nothing

            strSystemName = "SystemName"
            strSystemVersion = "SystemVersion"
            strSystemMode = "SystemMode"
            strGroupStartYmMin = "GroupStartYmMin"
            strGroupStartYmMax = "GroupStartYmMax"
            strTeishiExtendMonth = "TeishiExtendMonth"
            strMsgDspCertificaionIdCnt = "MsgDspCertificaionIdCnt"
            strCsvInputChk = "CsvInputChk"
            strFuninteiRiyuShinseiNashi = "FuninteiRiyuShinseiNashi"
            strFuninteiRiyuSyoruiFubi = "FuninteiRiyuSyoruiFubi"
            strFuniteiRiyuSyotokuSeigen = "FuninteiRiyuSyotokuSeigen"
            strSyunyuDofukenminzeiStartYm = "SyunyuDofukenminzeiStartYm"

            While sr.EndOfStream = False
                str = sr.ReadLine()
                ' IndexOf returns -1 when '<!' is absent, so only lines without that marker are
                ' examined. A key written on the same line as '<!' is ignored.
                If 0 > str.IndexOf("<!") Then
                    str = str.Replace(""""c, " "c)
                    str = str.Trim()

                    'システム名称
                    If 0 <= str.IndexOf(strSystemName) Then
                        ' Worked example: 'SystemName="ABC"' becomes 'SystemName= ABC ' after the
                        ' quote replacement and 'SystemName= ABC' after Trim. Removing 10+1
                        ' characters at index 0 then leaves ' ABC', with a leading space, and that
                        ' is stored as is. The +1 expects exactly one separator character right
                        ' after the key.
                        str = str.Remove(str.IndexOf(strSystemName), strSystemName.Length + 1)
                        clsDefine._strConfSystemName = str
                    ElseIf 0 <= str.IndexOf(strSystemVersion) Then
                        'currentVersionを読み込む
                        str = str.Remove(str.IndexOf(strSystemVersion), strSystemVersion.Length + 1)
                        clsDefine._strConfSystemVersion = str
                    ElseIf 0 <= str.IndexOf(strSystemMode) Then
                        'システムモード読み込み
                        str = str.Remove(str.IndexOf(strSystemMode), strSystemMode.Length + 1)
                        ' Integer.Parse tolerates surrounding spaces, such as the leading one left
                        ' by the removal. It throws on empty or non-integer text, and the rest of
                        ' the file then stays unread.
                        clsDefine._intConfSystemMode = Integer.Parse(str)
                    ElseIf 0 <= str.IndexOf(strGroupStartYmMin) Then
                        'グループ開始年月の最小値
                        str = str.Remove(str.IndexOf(strGroupStartYmMin), strGroupStartYmMin.Length + 1)
                        ' Date.Parse reads the text with the current culture, so the date format
                        ' in the ini file must be one that culture accepts.
                        clsDefine._dtGroupStartYmMin = Date.Parse(str)
                    ElseIf 0 <= str.IndexOf(strGroupStartYmMax) Then
                        'グループ開始年月の最大値
                        str = str.Remove(str.IndexOf(strGroupStartYmMax), strGroupStartYmMax.Length + 1)
                        clsDefine._dtGroupStartYmMax = Date.Parse(str)
                    ElseIf 0 <= str.IndexOf(strTeishiExtendMonth) Then
                        '消滅始期延長可能月と、最大延長可能月数（例：法定休学期間開始月の延長は開始月から４ヶ月後まで）を設定
                        str = str.Remove(str.IndexOf(strTeishiExtendMonth), strTeishiExtendMonth.Length + 1)
                        clsDefine._intTeishiExtendMonth = Integer.Parse(str)
                    ElseIf 0 <= str.IndexOf(strMsgDspCertificaionIdCnt) Then
                        '認定ID単位でAdd、インタラプトにてメッセージ表示数を設定
                        str = str.Remove(str.IndexOf(strMsgDspCertificaionIdCnt), strMsgDspCertificaionIdCnt.Length + 1)
                        clsDefine._intMsgDspCertificaionIdCnt = Integer.Parse(str)
                    ElseIf 0 <= str.IndexOf(strCsvInputChk) Then
                        str = str.Remove(str.IndexOf(strCsvInputChk), strCsvInputChk.Length + 1)
                        clsDefine._strCsvInputChk = Integer.Parse(str)
                    ElseIf 0 <= str.IndexOf(strFuninteiRiyuShinseiNashi) Then
                        '審査不認定理由を関連項目で制御する。
                        str = str.Remove(str.IndexOf(strFuninteiRiyuShinseiNashi), strFuninteiRiyuShinseiNashi.Length + 1)
                        clsDefine._strFuninteiRiyuShinseiNashi = str
                    ElseIf 0 <= str.IndexOf(strFuninteiRiyuSyoruiFubi) Then
                        '審査不認定理由を関連項目で制御する。
                        str = str.Remove(str.IndexOf(strFuninteiRiyuSyoruiFubi), strFuninteiRiyuSyoruiFubi.Length + 1)
                        clsDefine._strFuninteiRiyuSyoruiFubi = str
                    ElseIf 0 <= str.IndexOf(strFuniteiRiyuSyotokuSeigen) Then
                        '審査不認定理由を関連項目で制御する。
                        str = str.Remove(str.IndexOf(strFuniteiRiyuSyotokuSeigen), strFuniteiRiyuSyotokuSeigen.Length + 1)
                        clsDefine._strFuninteiRiyuSyotokuSeigen = str
                    ElseIf 0 <= str.IndexOf(strSyunyuDofukenminzeiStartYm) Then
                        '科目追加（都道府県民税・市区町村民税）の開始年月
                        str = str.Remove(str.IndexOf(strSyunyuDofukenminzeiStartYm), strSyunyuDofukenminzeiStartYm.Length + 1)
                        ' IsDofukenminzeiUse compares target months against this date.
                        ' subGetConfig does not reset this field, so if the key is absent it keeps
                        ' whatever value it held before.
                        clsDefine._dtSyunyuDofukenminzeiStartYm = Date.Parse(str)
                    End If
                End If
            End While

            sr.Close()


        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is closed here as well, so it is released when a parse error leaves the
            ' loop early.
            If sr IsNot Nothing Then sr.Close()
        End Try

    End Sub


    ''' <summary>
    ''' アイコン読込
    ''' </summary>
    ''' <param name="sender">メニュー</param>
    ''' <remarks></remarks>
    Public Shared Sub getSystemIcon(ByVal sender As Object)
        ' Loads icon.ico from the configured icon folder and assigns it to sender.Icon. sender is
        ' typed Object, so the assignment is late bound and works for any object with a settable
        ' Icon property, such as a Form. An object without one, or a missing or invalid icon file,
        ' makes this throw to the caller.
        Dim objIcn As Icon
        Dim strPath As String = ""
        Dim strIconPath As String = ""

        Try

            strPath = clsDefine._strConfIconFolder
            strIconPath = strPath + "\icon.ico"

            objIcn = New System.Drawing.Icon(strIconPath)
            sender.Icon = objIcn

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' データを初期設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub subSetCommonInfo(ByVal strShoriNendo As String, ByVal strSchoolCode As String, ByVal strSchoolShu As String, _
                                       ByVal strSchoolCource As String, ByVal strSchoolName As String, ByVal strTDFKCode As String, ByVal iShoriNendo As Integer)
        ' Stores the selected school context in clsDefine for later helpers such as
        ' funcCertificationNum, getSchoolFilePath and getSchoolDbName. Each text field is cleared
        ' first and replaced only by a non-empty argument, so Nothing becomes String.Empty.
        ' iShoriNendo is stored unconditionally, including 0.
        Try
            '取得した現在認定-学校マスタの内容を設定
            '処理対象年度
            clsDefine._strShoriNendo = String.Empty
            'TDFCODE
            clsDefine._strTDFKCode = String.Empty
            '学校コード
            clsDefine._strSchoolCode = String.Empty
            '学校種コード
            clsDefine._strSchoolShu = String.Empty
            '課程コード
            clsDefine._strSchoolCource = String.Empty
            '学校名
            clsDefine._strSchoolName = String.Empty

            If Not String.IsNullOrEmpty(strShoriNendo) Then
                clsDefine._strShoriNendo = strShoriNendo
            End If
            If Not String.IsNullOrEmpty(strTDFKCode) Then
                clsDefine._strTDFKCode = strTDFKCode
            End If
            If Not String.IsNullOrEmpty(strSchoolCode) Then
                clsDefine._strSchoolCode = strSchoolCode
            End If
            If Not String.IsNullOrEmpty(strSchoolShu) Then
                clsDefine._strSchoolShu = strSchoolShu
            End If
            If Not String.IsNullOrEmpty(strSchoolCource) Then
                clsDefine._strSchoolCource = strSchoolCource
            End If
            If Not String.IsNullOrEmpty(strSchoolName) Then
                clsDefine._strSchoolName = strSchoolName
            End If

            clsDefine._intShoriNendo = iShoriNendo

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>プログレス表示モード（subProgress の iSyoriMode）</summary>
    Public Enum C_PROGRESSBAR As Integer
        ''' <summary>表示（開始）</summary>
        ST_SHOW = clsDefine.enmProgress.PROGRESS_ON
        ''' <summary>非表示（解除）</summary>
        ST_HIDE = clsDefine.enmProgress.PROGRESS_OFF
    End Enum

    ''' <summary>
    ''' プログレス処理(メイン画面)
    ''' </summary>
    ''' <param name="frmForm">フォーム</param>
    ''' <param name="iSyoriMode">1:開始（省略時） 2:解除</param>
    ''' <remarks></remarks>
    Public Shared Sub subProgress(ByRef frmForm As Form, Optional ByVal iSyoriMode As Integer = 1)
        ' Shows or clears a busy state: mode 1 sets the wait cursor and disables My.Forms.mfmMain,
        ' and mode 2 does the reverse. frmForm is only used when reporting an exception; the form
        ' whose Enabled flag changes is always the main one. Values other than 1 and 2 do nothing.
        Try
            If iSyoriMode = 1 Then
                Cursor.Current = Cursors.WaitCursor
                My.Forms.mfmMain.Enabled = False
            ElseIf iSyoriMode = 2 Then
                Cursor.Current = Cursors.Default
                My.Forms.mfmMain.Enabled = True
            End If

        Catch ex As Exception
            subException(frmForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' プログレス処理(指定画面)
    ''' </summary>
    ''' <param name="frmForm">フォーム</param>
    ''' <param name="iSyoriMode">1:開始 2:解除</param>
    ''' <remarks></remarks>
    Public Shared Sub subScreenProgress(ByRef frmForm As Form, ByVal iSyoriMode As Integer)
        ' Sets the same busy state as subProgress but on frmForm itself. There is no default mode
        ' here, so callers pass 1 before the work and 2 after it, or the form stays disabled.
        Try
            If iSyoriMode = 1 Then
                Cursor.Current = Cursors.WaitCursor
                frmForm.Enabled = False
            ElseIf iSyoriMode = 2 Then
                Cursor.Current = Cursors.Default
                frmForm.Enabled = True
            End If

        Catch ex As Exception
            subException(frmForm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' バイト数チェック
    ''' </summary>
    ''' <param name="argStrData">文字列</param>
    ''' <param name="argIntByte">最大バイト数</param>
    ''' <returns>True:範囲内 False:範囲外</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckByteCount(ByVal argStrData As String, ByVal argIntByte As Integer) As Boolean
        ' Counts bytes in code page 932 (Shift-JIS), where half-width ASCII takes 1 byte and
        ' full-width characters take 2. For example, 'AＢ' is 3 bytes, so it fits a limit of 3 but
        ' not a limit of 2. A Nothing string makes GetByteCount throw.
        Try
            If System.Text.Encoding.GetEncoding(932).GetByteCount(argStrData) <= argIntByte Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 値が設定されているかチェック
    ''' </summary>
    ''' <param name="argObjData">値</param>
    ''' <returns>True:設定あり False:設定なし</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckSetValue(ByVal argObjData As Object) As Boolean
        ' A string counts as set only if something remains after Trim, so '   ' is not set. Every
        ' other type is set unless it is Nothing or DBNull, which means a numeric 0 or False
        ' counts as set.
        Try
            If TypeOf argObjData Is String Then
                If Trim(CStr(argObjData)) <> "" Then
                    Return True
                End If
                Return False
            End If

            ' Only non-strings reach this point. A Nothing argument arrives here because TypeOf
            ' Nothing Is String is False, and it is reported as not set.
            If IsDBNull(argObjData) OrElse IsNothing(argObjData) Then
                Return False
            End If
            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 氏名が全角スペースで区切られているかチェック
    ''' </summary>
    ''' <param name="argStrData">氏名</param>
    ''' <returns>True:区切られている False:区切られていない</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckNameWithFullSpase(ByVal argStrData As String) As Boolean
        Try
            Dim strName() As String = Split(argStrData, "　")

            If strName.Length = 2 AndAlso Trim(strName(0)) <> "" AndAlso Trim(strName(1)) <> "" Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 数値範囲チェック
    ''' </summary>
    ''' <param name="argIntData">値</param>
    ''' <param name="argIntMin">最小値</param>
    ''' <param name="argIntMax">最大値</param>
    ''' <returns>True:範囲内 False:範囲外</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckNumRange(ByVal argIntData As String, ByVal argIntMin As Integer, ByVal argIntMax As Integer) As Boolean
        ' Returns True when the text parses as an Integer and lies between argIntMin and argIntMax
        ' inclusive. With limits 1 and 10, '5' and '10' pass, while '11', 'abc' and '' fail.
        Try
            Dim intData As Integer = -1

            If Integer.TryParse(argIntData, intData) Then
                If argIntMin <= argIntData AndAlso argIntData <= argIntMax Then
                    Return True
                End If
                Return False
            End If
            Return False

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 年齢を取得する
    ''' </summary>
    ''' <param name="BirthDate">生年月日</param>
    ''' <param name="Today">基準日</param>
    ''' <returns>年齢</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAge(ByVal BirthDate As Date, ByVal Today As Date) As Integer
        ' Subtracts the years, then takes one off if the birthday has not yet been reached in the
        ' base year. Example: born on the 20th of month 6, with a base date of the 19th of month 6
        ' thirty years later, gives 29; the 20th gives 30. A birthday on February 29 counts as
        ' reached only on March 1 in non-leap years.
        Dim intAge As Integer = Today.Year - BirthDate.Year

        Try
            If Today.Month < BirthDate.Month OrElse (Today.Month = BirthDate.Month AndAlso Today.Day < BirthDate.Day) Then
                intAge = intAge - 1
            End If

            Return intAge

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 指定桁数で切り捨てる
    ''' </summary>
    ''' <param name="decVal">値</param>
    ''' <param name="iDigits">小数桁数</param>
    ''' <returns>切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function ToRoundDown(ByVal decVal As Decimal, Optional ByVal iDigits As Integer = 2) As Double
        Try
            ' Drops digits beyond iDigits, rounding toward zero. The value is scaled by
            ' 10^iDigits, then Floor is used for positive values and Ceiling for the rest. With
            ' the default of 2, 1.239 gives 1.23 and -1.239 gives -1.23. The Decimal result is
            ' converted to Double on return.
            Dim decPow As Decimal = CDec(Math.Pow(10, iDigits))

            If decVal > 0 Then
                Return Convert.ToDouble(Math.Floor(decVal * decPow) / decPow)
            End If
            Return Convert.ToDouble(Math.Ceiling(decVal * decPow) / decPow)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' システムの初期化処理
    ''' </summary>
    ''' <param name="frmForm">フォーム</param>
    ''' <remarks></remarks>
    Public Shared Sub sysInitialize(ByRef frmForm As Form)

        Try
            ' Applies the fixed application background color to the form. A failure goes through
            ' subException, which also closes the main form.
            frmForm.BackColor = Color.FromArgb(255, 255, 238)

        Catch ex As Exception
            subException(frmForm, ex)
        End Try

    End Sub

    ''' <summary>
    ''' データグリッドビュー初期化処理(列を編集不可にする等)
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <remarks></remarks>
    Public Shared Function dgvInitialize(ByRef dgv As DataGridView) As DataGridView
        ' Applies a minimal list setup: read-only, no adding, deleting or row resizing, row
        ' headers hidden, single whole-row selection and centred headers. Only columns that exist
        ' at call time become NotSortable, so call this after the columns are created. The same
        ' grid instance is returned for chaining.
        Try
            dgv.ReadOnly = True
            dgv.AllowUserToAddRows = False
            dgv.RowHeadersVisible = False
            dgv.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter    'ヘッダー中央     
            dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            dgv.MultiSelect = False
            dgv.AllowUserToDeleteRows = False                                      '行の削除を不可
            dgv.AllowUserToResizeRows = False
            '全ての項目をプログラマティックソート(ユーザーがソートできないようにする)に設定
            Dim column As DataGridViewColumn
            For Each column In dgv.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            Return dgv

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' データグリッドビュー初期化処理(列を編集不可にする等)
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <remarks></remarks>
    Public Shared Function dgvInitialize(ByRef dgv As DataGridView, ByVal mode As Integer) As DataGridView
        ' Full grid setup: common settings first, then the read-only flag and colors for the
        ' chosen mode. Like the one-argument version, it only touches columns present at call
        ' time, so it belongs after the columns are created. ClearSelection removes any selection
        ' present at call time.
        Try

            With dgv

                '行追加を不可に設定
                .AllowUserToAddRows = False

                '行削除を不可に設定
                .AllowUserToDeleteRows = False

                '列のユーザーによる幅手動変更を可にする
                .AllowUserToResizeColumns = True

                '行をユーザーが手動で変更不可とする
                .AllowUserToResizeRows = False

                '列の幅を自動調整不可とする
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

                '行の高さを自動調整不可とする
                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None

                'データグリッドビューの背景色の設定
                .BackgroundColor = DGV_BACK_COLOR

                'クリップボードコピーを不可に設定
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable

                '列のヘッダーセルスタイル->配置を左に設定
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                '列のヘッダーセルスタイル->背色の設定
                .ColumnHeadersDefaultCellStyle.BackColor = DEF_DGV_CHDCS_BACK_COLOR

                '列のヘッダーセルスタイル->前景色の設定
                .ColumnHeadersDefaultCellStyle.ForeColor = DEF_DGV_CHDCS_FORE_COLOR

                '列のヘッダーセルスタイル->選択されているセルの背色
                .ColumnHeadersDefaultCellStyle.SelectionBackColor = DEF_DGV_CHDCS_BACK_COLOR

                '列のヘッダーセルスタイル->選択されているセルの前景色
                .ColumnHeadersDefaultCellStyle.SelectionForeColor = DEF_DGV_CHDCS_FORE_COLOR

                '列のヘッダーセルの高さの自動調節を行わない
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

                'デフォルトセルスタイルの配置を左に設定
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                'デフォルトセルスタイルの文字列の折り返しを行わない
                .DefaultCellStyle.WrapMode = DataGridViewTriState.False

                'Windowsビジュアルスタイルを適用しない
                .EnableHeadersVisualStyles = False

                'データグリッドビューで複数のセルや行を選択不可とする
                .MultiSelect = False

                '行ヘッダーを表示しない
                .RowHeadersVisible = False

                '行ヘッダーの幅の自動調節を行わない
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

                '行全体を選択する設定を行う
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect

                'TABでのセル移動を行わなくする
                .TabStop = False

                '選択セルの見た目をデフォルトにする
                .ClearSelection()

                '列ソートを不可とする
                For i As Integer = 0 To .Columns.Count - 1
                    .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' Combo box columns get the ComboBox display style with a Popup flat style, so
                    ' their drop-down look is set in one place.
                    If TypeOf (.Columns(i)) Is DataGridViewComboBoxColumn Then
                        Dim wkOJPARAMComboBoxColumn As DataGridViewComboBoxColumn = .Columns(i) 'DPHEAD_COMBO_S

                        'セルのスタイルの設定
                        wkOJPARAMComboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                        wkOJPARAMComboBoxColumn.FlatStyle = FlatStyle.Popup
                    End If

                Next

                '指定された初期化処理モードにより設定変更
                If mode = clsCommon.DGV_MODE_LIST Then
                    ' List mode keeps the whole-row selection set above, and its selection colors
                    ' equal the normal colors.
                    .ReadOnly = True
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_LIST
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_LIST
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_LIST
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_LIST
                ElseIf mode = clsCommon.DGV_MODE_INPUT Then
                    ' Input mode is the only mode that makes cells editable. It also switches to
                    ' single-cell selection, so the user works on one cell at a time.
                    .ReadOnly = False
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_INPUT
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_INPUT
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_INPUT
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_INPUT
                    .SelectionMode = DataGridViewSelectionMode.CellSelect

                ElseIf mode = clsCommon.DGV_MODE_SELECT Then
                    ' Select mode stays read-only but uses the system highlight colors, so the
                    ' chosen row is visibly marked.
                    .ReadOnly = True
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_SELECT
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_SELECT
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_SELECT
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_SELECT
                End If
            End With

            Return dgv
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' データグリッドビューの列について読取専用項目の設定をする処理
    ''' </summary>
    ''' <param name="dgv">フォーム</param>
    ''' <param name="index">列インデックス</param>
    ''' <remarks></remarks>
    Public Shared Function dgvReadOnlyColumn(ByRef dgv As DataGridView, ByVal index As Integer, Optional ByVal bReadOnly As Boolean = True) As DataGridView
        ' Switches one column between read-only and editable. When read-only, the selection colors
        ' match the LightGray normal colors, so selecting a locked cell shows no change. When
        ' editable, the INPUT colors are restored. An index outside the column range throws to the
        ' caller.
        Try
            With dgv.Columns(index)
                If bReadOnly = True Then

                    '列を編集不能に設定する
                    .ReadOnly = True

                    .DefaultCellStyle.BackColor = DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.ForeColor = DGV_DCS_FORE_COLOR_READ_ONLY
                    .DefaultCellStyle.SelectionBackColor = DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.SelectionForeColor = DGV_DCS_FORE_COLOR_READ_ONLY
                Else
                    '列を編集可に設定する
                    .ReadOnly = False
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_INPUT
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_INPUT
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_INPUT
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_INPUT
                End If

            End With

            Return dgv

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' データグリッドビューの列について読取専用項目の設定をする処理
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <remarks></remarks>
    Public Shared Function dgvReadOnly(ByRef dgv As DataGridView, Optional ByVal bReadOnly As Boolean = True) As DataGridView
        ' Does the same switch as dgvReadOnlyColumn, but on the grid's DefaultCellStyle. Column,
        ' row and cell styles set elsewhere take precedence over these colors under DataGridView
        ' style inheritance.
        Try
            With dgv
                If bReadOnly = True Then

                    '列を編集不能に設定する
                    .ReadOnly = True

                    .DefaultCellStyle.BackColor = DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.ForeColor = DGV_DCS_FORE_COLOR_READ_ONLY
                    .DefaultCellStyle.SelectionBackColor = DGV_DCS_BACK_COLOR_READ_ONLY
                    .DefaultCellStyle.SelectionForeColor = DGV_DCS_FORE_COLOR_READ_ONLY
                Else
                    '列を編集可に設定する
                    .ReadOnly = False
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_INPUT
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_INPUT
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_INPUT
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_INPUT
                End If

            End With

            Return dgv

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' データグリッドビューの行ステートにより背色を設定する処理
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <param name="index">行インデックス</param>
    ''' <param name="state">ステート1:正常 2:エラー 3:警告 4:一時</param>
    ''' <remarks></remarks>
    Public Shared Function dgvChangeRowsColor(ByRef dgv As DataGridView, ByVal index As Integer, ByVal state As Integer) As DataGridView
        ' Paints one row by setting its own DefaultCellStyle, which overrides the grid and column
        ' defaults for that row. For error, warning and temporary rows the selection colors match
        ' the normal ones, so the state color stays visible while the row is selected. OK restores
        ' the list colors, and any other state leaves the row unchanged.
        Try
            With dgv.Rows(index)
                If state = clsCommon.DGV_ROWS_STATE_OK Then
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_LIST
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_LIST
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_LIST
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_LIST
                ElseIf state = clsCommon.DGV_ROWS_STATE_ERROR Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_ERROR
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_ERROR
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_ERROR
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_ERROR
                ElseIf state = clsCommon.DGV_ROWS_STATE_WARNING Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_WARNING
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_WARNING
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_WARNING
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_WARNING
                ElseIf state = clsCommon.DGV_ROWS_STATE_TEMPORARY Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_TEMPORARY
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_TEMPORARY
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_TEMPORARY
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_TEMPORARY
                End If
            End With

            Return dgv

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' データグリッドビューの列により背色を設定する処理
    ''' </summary>
    ''' <param name="dgv">データグリッドビュー</param>
    ''' <param name="index">列インデックス</param>
    ''' <param name="state">ステート1:正常 2:エラー 3:警告 4:一時</param>
    ''' <remarks></remarks>
    Public Shared Function dgvChangeCellsColor(ByRef dgv As DataGridView, ByVal index As Integer, ByVal state As Integer) As DataGridView
        Try
            ' Applies the same state colors to a whole column's DefaultCellStyle. Where a row was
            ' also painted by dgvChangeRowsColor, the row style wins in the overlapping cells.
            With dgv.Columns(index)
                If state = clsCommon.DGV_ROWS_STATE_OK Then
                    .DefaultCellStyle.BackColor = DEF_DGV_DCS_BACK_COLOR_LIST
                    .DefaultCellStyle.ForeColor = DEF_DGV_DCS_FORE_COLOR_LIST
                    .DefaultCellStyle.SelectionBackColor = DEF_DGV_DCS_SELECTION_BACK_COLOR_LIST
                    .DefaultCellStyle.SelectionForeColor = DEF_DGV_DCS_SELECTION_FORE_COLOR_LIST
                ElseIf state = clsCommon.DGV_ROWS_STATE_ERROR Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_ERROR
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_ERROR
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_ERROR
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_ERROR
                ElseIf state = clsCommon.DGV_ROWS_STATE_WARNING Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_WARNING
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_WARNING
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_WARNING
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_WARNING
                ElseIf state = clsCommon.DGV_ROWS_STATE_TEMPORARY Then
                    .DefaultCellStyle.BackColor = DGV_BACK_COLOR_TEMPORARY
                    .DefaultCellStyle.ForeColor = DGV_FORE_COLOR_TEMPORARY
                    .DefaultCellStyle.SelectionBackColor = DGV_BACK_COLOR_TEMPORARY
                    .DefaultCellStyle.SelectionForeColor = DGV_FORE_COLOR_TEMPORARY
                End If
            End With

            Return dgv

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' コードマスターからデータを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <param name="categoryCode">カテゴリーコード</param>
    ''' <remarks></remarks>
    Public Shared Function subGetCodeMaster(Optional ByVal categoryCode As String = Nothing) As DataRow()
        ' Returns the cached code master rows whose CATEGORY_CODE equals categoryCode, or Nothing
        ' when setCodeMaster has not filled the cache. A Nothing argument is concatenated as empty
        ' text, so the filter becomes CATEGORY_CODE='' and matches only rows with an empty code.
        Dim drResult As DataRow() = Nothing

        Try
            If Not clsDefine._dtCodeMaster Is Nothing Then
                drResult = clsDefine._dtCodeMaster.Select("CATEGORY_CODE='" & categoryCode & "'")
            End If

            Return drResult
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' コードマスターからデータを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <param name="dlCodeMaster">データリンク</param>
    ''' <remarks></remarks>
    Public Shared Function subSetCodeMaster(ByVal dlCodeMaster As Object) As DataRow()
        ' Returns every row of the cached code master, in Select order, or Nothing if the master
        ' has not been loaded.
        Dim drResult As DataRow() = Nothing

        Try
            If Not clsDefine._dtCodeMaster Is Nothing Then
                drResult = clsDefine._dtCodeMaster.Select()
            End If

            Return drResult
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' コードマスターからデータを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setCodeMaster()
        ' Reloads the code master from M_CODE in MASTER.db. The path comes from _strConfDbFolder,
        ' so subGetConfig must have run first. A new DataTable is assigned before filling, so if
        ' the fill fails, readers see an empty table rather than the previous contents, and the
        ' error is passed on.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtCodeMaster = New DataTable
            '-----------------------------------------------------------------------
            'コードマスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_CODE ")

            ' The Using block disposes the clsDBCommon object even when Fill throws and the Close
            ' call is skipped.
            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtCodeMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' コンボボックス作成処理(処理対象年度)
    ''' </summary>
    ''' <param name="cmbBoxObj">コンボボックスオブジェクト</param>
    ''' <param name="iIndex">初期選択項目</param>
    ''' <param name="firstflg">１つ目に空白を入れるかどうか</param>
    ''' <remarks></remarks>
    Public Shared Function MakeComboShoriNendo(ByRef cmbBoxObj As Object, ByRef iIndex As Integer, Optional ByVal firstflg As Boolean = True) As ArrayList
        ' Fills a combo with fiscal-year entries, formatted by clsWarekiCommon.str2YyWareki, and
        ' puts the matching numeric years in the Tag list. The range comes from code master
        ' category '処理対象年度', which must hold at least three rows: row 0 is the span around the
        ' current year, row 1 the lowest year and row 2 the highest. cmbBoxObj is late bound and
        ' needs Items and Tag; existing items are not cleared.
        Dim arrInstance As New ArrayList
        Dim cnt As Integer = 0
        Dim drArr() As DataRow
        Dim strHenKey As String
        Dim iLoop As Integer
        Dim ifrom As Integer
        Dim iTo As Integer

        Try

            If firstflg = True Then
                ' Items and the returned ArrayList, which is also stored in Tag, stay parallel:
                ' position n of Items shows the text for value n. Here the blank item is paired
                ' with an empty string.
                cmbBoxObj.Items.Add(String.Empty)
                arrInstance.Add("")
            End If

            ' The range is centred on the clock's calendar year. The preselected entry below uses
            ' the fiscal year from funcGetYear, which is one lower from January to March.
            strHenKey = DateTime.Now.ToString("yyyy")

            drArr = clsDefine._dtCodeMaster.Select("CATEGORY_NAME = '" + "処理対象年度" + "'")

            ' Example: for current year Y and a span of 2 in row 0, the range runs from Y-2 to
            ' Y+2. The start is then raised to row 1's year if that is later, and the end lowered
            ' to row 2's year if that is earlier.
            ifrom = Integer.Parse(strHenKey) - Integer.Parse(drArr(0)("CODE_NAME").ToString)
            iTo = Integer.Parse(strHenKey) + Integer.Parse(drArr(0)("CODE_NAME").ToString)

            If Integer.Parse(drArr(1)("CODE_NAME").ToString) > ifrom Then
                ifrom = Integer.Parse(drArr(1)("CODE_NAME").ToString)

            End If

            If iTo > Integer.Parse(drArr(2)("CODE_NAME").ToString) Then
                iTo = Integer.Parse(drArr(2)("CODE_NAME").ToString)

            End If

            ' If clipping leaves the start after the end, the loop adds no years and iIndex keeps
            ' the value the caller passed in.
            For iLoop = ifrom To iTo
                cmbBoxObj.Items.Add(clsWarekiCommon.str2YyWareki(iLoop.ToString, clsWarekiCommon.enYearType.e03GanYaerDo))
                arrInstance.Add(iLoop)
                ' cnt counts only the year entries, starting at 0; the optional blank first item
                ' is not counted.
                If funcGetYear(DateTime.Now) = iLoop Then
                    iIndex = cnt
                End If
                cnt = cnt + 1
            Next
            cmbBoxObj.Tag = arrInstance

            Return arrInstance

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' コンボボックス作成処理(コードマスター )
    ''' </summary>
    ''' <param name="cmbBoxObj">コンボボックスオブジェクト</param>
    ''' <param name="categoryName">カテゴリー名称</param>
    ''' <param name="firstflg">１つ目に空白を入れるかどうか</param>
    ''' <remarks></remarks>
    Public Shared Function MakeComboCodeMaster(ByRef cmbBoxObj As Object, ByVal categoryName As String, Optional ByVal firstflg As Boolean = True) As ArrayList
        ' Lists every code of one category: CODE_NAME is shown and CODE_VALUE goes into the
        ' parallel Tag list, in the order DataTable.Select returns the rows. An unknown category
        ' leaves only the optional blank entry.
        Dim arrInstance As New ArrayList
        Dim drArr() As DataRow
        Dim iLoop As Integer
        Try
            If firstflg = True Then
                cmbBoxObj.Items.Add(String.Empty)
                arrInstance.Add("")
            End If

            drArr = clsDefine._dtCodeMaster.Select("CATEGORY_NAME = '" + categoryName + "'")

            For iLoop = 0 To drArr.Length - 1
                cmbBoxObj.Items.Add(drArr(iLoop)("CODE_NAME").ToString)
                arrInstance.Add(drArr(iLoop)("CODE_VALUE").ToString)
            Next
            cmbBoxObj.Tag = arrInstance

            Return arrInstance

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' コンボボックス作成処理(所得制限マスター)
    ''' </summary>
    ''' <param name="cmbBoxObj">コンボボックスオブジェクト</param>
    ''' <param name="firstflg">１つ目に空白を入れるかどうか</param>
    ''' <remarks></remarks>
    Public Shared Function MakeComboSyotokuGendoMaster(ByRef cmbBoxObj As Object, ByVal argSchoolShu As String, ByVal argCourse As String, Optional ByVal firstflg As Boolean = True, Optional ByVal bBan As Boolean = False) As ArrayList
        ' Lists the income-limit bonus kinds for one school type and course, taken only from rows
        ' whose TARGET_YEAR equals M_SYOTOKU_GENDO_MIN_TARGET_YEAR. The optional first item is the
        ' '選択してください' prompt, paired with an empty value in the Tag list.
        Dim arrInstance As New ArrayList
        Dim drArr() As DataRow
        Dim iLoop As Integer
        Try
            If firstflg = True Then
                cmbBoxObj.Items.Add("選択してください")
                arrInstance.Add("")
            End If

            drArr = clsDefine._dtSyotokuGendoMaster.Select("SCHOOL_SYU = '" + argSchoolShu + "' AND COURSE= '" + argCourse + "' AND TARGET_YEAR = '" + M_SYOTOKU_GENDO_MIN_TARGET_YEAR + "'")

            For iLoop = 0 To drArr.Length - 1
                ' Rows named '差止' are left out unless bBan is True.
                If drArr(iLoop)("KASAN_KBN_NAME").ToString <> "差止" OrElse bBan Then
                    cmbBoxObj.Items.Add(drArr(iLoop)("KASAN_KBN_NAME").ToString)
                    arrInstance.Add(drArr(iLoop)("KASAN_KBN_CODE").ToString)
                End If
            Next
            cmbBoxObj.Tag = arrInstance

            Return arrInstance

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 学校マスターより情報を取得する
    ''' </summary>
    ''' <param name="strTdfkId"></param>
    ''' <param name="strSchoolSyu"></param>
    ''' <param name="strSchoolId"></param>
    ''' <param name="strGetColumnsName"></param>
    ''' <remarks></remarks>
    Public Shared Function getSchoolInfo(ByVal strTdfkId As String, ByVal strSchoolSyu As String, ByVal strSchoolId As String, ByVal strGetColumnsName As String) As String

        ' Returns one column of the first school master row that matches prefecture, school type
        ' and school ID. If any key is empty, or the cached table lacks the requested column, an
        ' empty string is returned without filtering. When several rows match, the first in Select
        ' order is used.
        Dim strSchoolName As String = ""
        Dim drAryCtlMst As DataRow() = Nothing


        Try

            If Not String.IsNullOrEmpty(strGetColumnsName) Then
                If clsDefine._dtSchoolMaster.Columns.Contains(strGetColumnsName) Then


                    If Not String.IsNullOrEmpty(strTdfkId) Then
                        If Not String.IsNullOrEmpty(strSchoolSyu) Then
                            If Not String.IsNullOrEmpty(strSchoolId) Then
                                '学校マスターを取得
                                drAryCtlMst = clsDefine._dtSchoolMaster.Select("TDFK_ID = '" + strTdfkId + "' and SCHOOL_SYU = '" + strSchoolSyu + "' and SCHOOL_ID = '" + strSchoolId + "'")

                                If drAryCtlMst.Length > 0 Then
                                    strSchoolName = CType(drAryCtlMst(0).Item(strGetColumnsName), String)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return strSchoolName

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 変換(コードマスター)処理
    ''' </summary>
    ''' <param name="strCategoryName">カテゴリ名</param>
    ''' <param name="strCodeValue">コード</param>
    ''' <remarks></remarks>
    Public Shared Function ConvCodeMaster(ByVal strCategoryName As String, ByVal strCodeValue As String) As String
        ' Maps a code value to its display name within one category by a linear search, returning
        ' the first match or an empty string. String.CompareTo is culture-sensitive and expects
        ' the CODE_VALUE cell to hold a String.
        Dim rtnStr As String = ""
        Dim drAryKasanMst As DataRow() = Nothing

        Try
            drAryKasanMst = clsDefine._dtCodeMaster.Select("CATEGORY_NAME = '" + strCategoryName + "'")
            For CNT = 0 To drAryKasanMst.Length - 1
                If strCodeValue.CompareTo(drAryKasanMst(CNT)("CODE_VALUE")) = 0 Then
                    rtnStr = drAryKasanMst(CNT)("CODE_NAME")
                    Exit For
                End If
            Next

            Return rtnStr

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 変換(コードマスター)処理
    ''' </summary>
    ''' <param name="strCategoryName">カテゴリ名</param>
    ''' <param name="strCodeName">コード名称</param>
    ''' <remarks></remarks>
    Public Shared Function ConvCodeMasterValue(ByVal strCategoryName As String, ByVal strCodeName As String) As String
        ' The inverse of ConvCodeMaster: finds the first row of the category whose CODE_NAME
        ' equals strCodeName and returns its CODE_VALUE, or an empty string when nothing matches.
        Dim rtnStr As String = ""
        Dim drAryKasanMst As DataRow() = Nothing

        Try
            drAryKasanMst = clsDefine._dtCodeMaster.Select("CATEGORY_NAME = '" + strCategoryName + "'")
            For CNT = 0 To drAryKasanMst.Length - 1
                If strCodeName.CompareTo(drAryKasanMst(CNT)("CODE_NAME")) = 0 Then
                    rtnStr = drAryKasanMst(CNT)("CODE_VALUE")
                    Exit For
                End If
            Next

            Return rtnStr

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 変換(所得制限マスター)処理
    ''' </summary>
    ''' <param name="strValue">コード</param>
    ''' <remarks></remarks>
    Public Shared Function ConvSyotokuGendoCode(ByVal strValue As String, ByVal argSchoolShu As String, ByVal argCourse As String) As String
        ' Translates a bonus-kind name into its code for a school type and course. Unlike the
        ' combo builder, it searches rows of every TARGET_YEAR, so when several years share a
        ' name, the first row in Select order decides the code.
        Dim rtnStr As String = ""
        Dim drAryKasanMst As DataRow() = Nothing

        Try
            drAryKasanMst = clsDefine._dtSyotokuGendoMaster.Select("SCHOOL_SYU = '" + argSchoolShu + "' AND COURSE= '" + argCourse + "'")
            For CNT = 0 To drAryKasanMst.Length - 1
                If strValue.CompareTo(drAryKasanMst(CNT)("KASAN_KBN_NAME")) = 0 Then
                    rtnStr = drAryKasanMst(CNT)("KASAN_KBN_CODE")
                    Exit For
                End If
            Next

            Return rtnStr

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 変換(所得制限マスター)処理
    ''' </summary>
    ''' <param name="argValue">加算区分</param>
    ''' <remarks></remarks>
    Public Shared Function ConvSyotokuGendoName(ByVal argValue As String, ByVal argSchoolShu As String, ByVal argCourse As String) As String
        ' The reverse translation, from code to name, using the same search across all years.
        ' ConvAllowDBData calls it with the school type and course held in clsDefine.
        Dim rtnStr As String = ""
        Dim drAryKasanMst As DataRow() = Nothing

        Try
            drAryKasanMst = clsDefine._dtSyotokuGendoMaster.Select("SCHOOL_SYU = '" + argSchoolShu + "' AND COURSE= '" + argCourse + "'")
            For CNT = 0 To drAryKasanMst.Length - 1
                If argValue.CompareTo(drAryKasanMst(CNT)("KASAN_KBN_CODE")) = 0 Then
                    rtnStr = drAryKasanMst(CNT)("KASAN_KBN_NAME")
                    Exit For
                End If
            Next

            Return rtnStr

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Object型を数字に変換
    ''' </summary>
    ''' <param name="argStrData">文字列</param>
    ''' <remarks></remarks>
    Public Shared Function convArbchar(ByVal argStrData As String) As Object

        ' NumberStyles.Number allows thousands separators, a sign and surrounding spaces, so
        ' '1,234' returns the Integer 1234. Text with a non-zero fractional part, or a value
        ' outside Integer range, fails. Callers therefore get either an Integer or ''.
        Dim intData As Integer
        If Not IsNothing(argStrData) AndAlso Integer.TryParse(argStrData, System.Globalization.NumberStyles.Number, Nothing, intData) Then
            Return intData
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Object型の値を小数点数に変換
    ''' </summary>
    ''' <param name="argStrData">文字列</param>
    ''' <returns>数字</returns>
    ''' <remarks></remarks>
    Public Shared Function convArbcharDecimal(ByVal argStrData As String) As Object
        ' Parses with the default Decimal rules of the current culture. On success a Decimal is
        ' returned, otherwise an empty string, in the same way as convArbchar.
        Dim decData As Decimal = Nothing

        If Not IsNothing(argStrData) AndAlso Decimal.TryParse(argStrData, decData) Then
            Return decData
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Null・DBNullを0に変換
    ''' </summary>
    ''' <param name="argObjData">文字列</param>
    ''' <remarks></remarks>
    Public Shared Function convNullToZero(ByVal argObjData As Object) As Object
        ' Replaces Nothing or DBNull with the Integer 0 and returns anything else unchanged,
        ' including an empty string.
        Dim rtnObj As Object

        If IsDBNull(argObjData) OrElse IsNothing(argObjData) Then
            rtnObj = 0
        Else
            rtnObj = argObjData
        End If

        Return rtnObj
    End Function

    ''' <summary>
    ''' 未入力項目はＤＢ登録用にDBNullを返す
    ''' </summary>
    ''' <param name="argObjData">文字列</param>
    ''' <remarks></remarks>
    Public Overloads Shared Function convNullToDBNull(ByVal argObjData As Object) As Object
        ' Uses CheckSetValue, so Nothing, DBNull and blank strings all become DBNull.Value, while
        ' 0 and False pass through as values.
        Dim rtnObj As Object

        If CheckSetValue(argObjData) = False Then
            rtnObj = DBNull.Value
        Else
            rtnObj = argObjData
        End If

        Return rtnObj
    End Function

    ''' <summary>
    ''' 日付変換処理
    ''' </summary>
    ''' <param name="argStrDate">日付</param>
    ''' <remarks></remarks>
    Public Shared Function cnvDateTime(ByVal argStrDate As String) As Object

        ' In Visual Basic, comparing a Nothing string with String.Empty using = gives True, so
        ' Nothing also returns ''. Any other text is formatted as the current culture's short
        ' date. Text that is not a date makes FormatDateTime throw.
        If Not argStrDate = String.Empty Then
            Return FormatDateTime(argStrDate, DateFormat.ShortDate)
        Else : Return ""
        End If

    End Function

    ''' <summary>
    ''' 日付変換処理
    ''' </summary>
    ''' <param name="argStrDate">日付</param>
    ''' <remarks></remarks>
    Public Shared Function cnvDateYearMonth(ByVal argStrDate As String) As Object

        If Not argStrDate = String.Empty Then
            ' Formats a date as the year, 年, a two-digit month and 月, so a date in April of year Y
            ' gives 'Y年04月'; the day is dropped. Empty input returns ''.
            Return Format(CDate(argStrDate), "yyyy年MM月")
        Else : Return ""
        End If

    End Function

    ''' <summary>
    ''' 金額（Arbchar）計算処理(総額用)
    ''' </summary>
    ''' <param name="argStrData1">計算対象１</param>
    ''' <param name="argStrData2">計算対象２</param>
    ''' <param name="argStrData3">計算対象３</param>
    ''' <param name="argStrData4">計算対象４</param>
    ''' <remarks></remarks>
    Public Shared Function cnvMoneyArbcharTotal(ByVal argStrData1 As Object, ByVal argStrData2 As Object, ByVal argStrData3 As Object, ByVal argStrData4 As Object) As Object
        ' Sums up to four amounts, treating Nothing or non-numeric values as 0. ('100', '',
        ' Nothing, '50') returns 150. The empty string is returned only when all four are present
        ' and non-numeric, such as ('a', 'b', 'c', 'd'). Numeric text must also be a valid
        ' Integer, because Integer.Parse throws on text such as '1.5' that IsNumeric accepts.
        Dim intTotal1, intTotal2, intTotal3, intTotal4 As Integer
        Try
            If Not IsNothing(argStrData1) AndAlso Not IsNumeric(argStrData1) _
                AndAlso Not IsNothing(argStrData2) AndAlso Not IsNumeric(argStrData2) _
                AndAlso Not IsNothing(argStrData3) AndAlso Not IsNumeric(argStrData3) _
                AndAlso Not IsNothing(argStrData4) AndAlso Not IsNumeric(argStrData4) _
                Then
                Return ""
            End If


            If Not IsNothing(argStrData1) AndAlso IsNumeric(argStrData1) Then
                intTotal1 = Integer.Parse(argStrData1)
            Else
                intTotal1 = 0
            End If

            If Not IsNothing(argStrData2) AndAlso IsNumeric(argStrData2) Then
                intTotal2 = Integer.Parse(argStrData2)
            Else
                intTotal2 = 0
            End If

            If Not IsNothing(argStrData3) AndAlso IsNumeric(argStrData3) Then
                intTotal3 = Integer.Parse(argStrData3)
            Else
                intTotal3 = 0
            End If

            If Not IsNothing(argStrData4) AndAlso IsNumeric(argStrData4) Then
                intTotal4 = Integer.Parse(argStrData4)
            Else
                intTotal4 = 0
            End If

            Return intTotal1 + intTotal2 + intTotal3 + intTotal4

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 認定番号を作成する処理
    ''' </summary>
    ''' <returns>認定番号を返す 例)1309-01-1-0101-00001</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCertificationNum(ByVal argRegisterNum As String) As String
        ' Joins, with hyphens: the fiscal year from its third digit on, the prefecture code, the
        ' school type, the school code and the given sequence number. Example: year 2015,
        ' prefecture '01', type '1', code '0101' and '00001' give '15-01-1-0101-00001'.
        ' subSetCommonInfo must have set these fields first. A year shorter than two digits makes
        ' Substring(2) throw.
        Dim rtnStr As String = Nothing

        Try
            '処理対象年度の設定
            rtnStr = clsDefine._intShoriNendo.ToString().Substring(2)

            'ハイフン+都道府県コードの設定
            rtnStr = rtnStr & "-" & clsDefine._strTDFKCode & "-"

            '学校種の設定
            rtnStr = rtnStr & clsDefine._strSchoolShu & "-"

            '学校コードの設定
            rtnStr = rtnStr & clsDefine._strSchoolCode & "-"

            '連番の設定
            rtnStr += argRegisterNum

            Return rtnStr

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 都道府県マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setTDFKMaster()
        ' Loads M_TDFK into _dtTDFKMaster with the same pattern as setCodeMaster: a fresh table
        ' first, then a fill from MASTER.db.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtTDFKMaster = New DataTable

            '-----------------------------------------------------------------------
            '都道府県マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_TDFK ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtTDFKMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 設置者マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setSettishaMaster()
        ' Loads M_SCL_SETTISYA into _dtSettishaMaster using the same replace-then-fill pattern, so
        ' a failed fill leaves an empty table in the field.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtSettishaMaster = New DataTable

            '-----------------------------------------------------------------------
            '設置者マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_SCL_SETTISYA ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtSettishaMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 学校マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setSchoolMaster()
        ' Fills _dtSchoolMaster, which getSchoolInfo filters by TDFK_ID, SCHOOL_SYU and SCHOOL_ID.
        ' getSchoolInfo reads the field directly, so this must run before it.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtSchoolMaster = New DataTable

            '-----------------------------------------------------------------------
            '学校マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_SCHOOL ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtSchoolMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ユーザーマスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setUserMaster()
        ' Loads M_USER into _dtUserMaster with the same pattern. The path depends on
        ' _strConfDbFolder, which subGetConfig sets.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtUserMaster = New DataTable
            '-----------------------------------------------------------------------
            'ユーザーマスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_USER ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtUserMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 設定マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setSetteiMaster()
        ' Loads M_SETTEI into _dtSetteiMaster with the same pattern, replacing any earlier
        ' contents.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtSetteiMaster = New DataTable
            '-----------------------------------------------------------------------
            '設定マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_SETTEI ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtSetteiMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 限度額マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setGendoMaster()
        ' Fills _dtGendoMaster, which funcGetGendoMasterData reads. That method returns Nothing
        ' until this has run.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtGendoMaster = New DataTable
            '-----------------------------------------------------------------------
            '限度額マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_GENDO ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtGendoMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 和暦データを取得し保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setWarekiMaster()
        ' Loads M_WAREKI into _dtWarekiMaster with the same replace-then-fill pattern.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtWarekiMaster = New DataTable
            '-----------------------------------------------------------------------
            '和暦マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_WAREKI ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtWarekiMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 所得制限マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setSyotokuGendoMaster()
        ' Fills _dtSyotokuGendoMaster. The income-limit combo, both ConvSyotokuGendo lookups and
        ' funcRsltSyotokuGendo call Select on this field directly, so they throw if it has not
        ' been loaded.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtSyotokuGendoMaster = New DataTable
            '-----------------------------------------------------------------------
            '所得制限マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_SYOTOKU_GENDO ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtSyotokuGendoMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 帳票マスターを取得してデータテーブルに保持しておく処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub setReportMaster()
        ' Fills _dtReportMaster, which both ConvReportId overloads filter.
        Dim sql As StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル

        Try
            clsDefine._dtReportMaster = New DataTable
            '-----------------------------------------------------------------------
            '帳票マスターSQL
            '-----------------------------------------------------------------------
            sql = New StringBuilder
            sql.AppendLine("SELECT * ")
            sql.AppendLine("FROM M_REPORT ")

            Using db As clsDBCommon = New clsDBCommon
                Try
                    db.Open(filePath)
                    db.Fill(sql.ToString, clsDefine._dtReportMaster)
                    db.Close()
                Catch ex As Exception
                    Throw ex
                End Try
            End Using

            '-----------------------------------------------------------------------
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 引数条件に該当するマスターデータを返却する
    ''' </summary>
    ''' <param name="argSchoolSyu">検索対象-学校種コード</param>
    ''' <param name="argCourse">検索対象-課程コード</param>
    ''' <returns>該当データ配列</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetGendoMasterData( _
                                ByVal argSchoolSyu As String, _
                                ByVal argCourse As String _
                                ) As DataRow()

        ' Returns the limit master rows for a school type and course. The result is Nothing when
        ' the master is not loaded, and an empty array when nothing matches.
        Dim rtnDAryMst As DataRow() = Nothing
        Dim wkDAryMst As DataRow() = Nothing

        Try
            wkDAryMst = Nothing

            If clsDefine._dtGendoMaster IsNot Nothing Then
                '指定された条件で対象を抽出する。
                wkDAryMst = clsDefine._dtGendoMaster.Select( _
                                "SCHOOL_SYU='" & argSchoolSyu & "' AND " & _
                                "COURSE='" & argCourse & "'" _
                                )

            End If

            rtnDAryMst = wkDAryMst

        Catch ex As Exception
            Throw ex

        End Try

        Return rtnDAryMst

    End Function

    ''' <summary>
    ''' 日付を画面入力値からDB格納値に変換
    ''' </summary>
    ''' <param name="pDate">パラメーター</param>
    ''' <returns>DB格納用データ</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCnvDateToDBDate( _
                        ByVal pDate As String) As String

        ' Produces SQL text rather than a value. A valid date becomes datetime( 'yyyy-MM-dd' ) for
        ' SQLite to evaluate, and anything else becomes the literal NULL. The result is
        ' concatenated into SQL as is, so callers must not quote it again.
        Try
            If String.IsNullOrEmpty(pDate) = False AndAlso IsDate(pDate) = True Then
                Return "datetime( '" & Format(CDate(pDate), "yyyy-MM-dd") & "' )"
            Else
                Return "NULL"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 画面入力値からDB格納値に変換
    ''' </summary>
    ''' <param name="argObjData"></param>
    ''' <returns>DB格納用データ</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCnvToDBData(ByVal argObjData As Object) As Object
        ' Returns the keyword text 'NULL' for an empty string, Nothing or DBNull, and the value
        ' itself otherwise. Strings come back without quotes, so callers add quoting and escaping
        ' when they build SQL.
        Try
            If TypeOf (argObjData) Is System.String Then

                If String.IsNullOrEmpty(argObjData) Then
                    Return "NULL"
                Else
                    Return argObjData
                End If

            Else

                If IsDBNull(argObjData) OrElse IsNothing(argObjData) Then
                    Return "NULL"
                Else
                    Return argObjData
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' DBテーブルのスキーマデータ取得
    ''' </summary>
    ''' <param name="DBFILE">DBファイル</param>
    ''' <param name="pTBLName">テーブル名称</param>
    ''' <returns>スキーマデータ</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetDBTableSchema(ByVal DBFILE As String, _
                                                ByVal pTBLName As String) As DataTable

        '--- 変数宣言＆初期化 ------------------------------------------------------------------------------------------
        Dim DTBASE As New DataSet
        ' Returns an empty DataTable that carries the columns of pTBLName: it runs a query that
        ' matches no rows and clones the filled table. The DataSet table is named after pTBLName
        ' so it can be found again by name. Clone copies the structure without any rows.
        Dim dtReturn As DataTable = Nothing
        '---------------------------------------------------------------------------------------------------------------

        Try

            'DBコネクション開設
            Using db As clsDBCommon = New clsDBCommon

                db.Open(DBFILE)
                db.Fill(CreateSQL_DBTableSchema(pTBLName), DTBASE, pTBLName)
                db.Close()

            End Using

            dtReturn = DTBASE.Tables(pTBLName).Clone

            Return dtReturn

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' スキーマデータ取得用SQL生成
    ''' </summary>
    ''' <param name="pTBLName">テーブル名</param>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_DBTableSchema(ByVal pTBLName As String) As String

        ' The WHERE 0=1 condition is always false, so the statement reads only the column list.
        ' pTBLName is inserted verbatim, so it must be a plain table name.
        Dim sbSQL As System.Text.StringBuilder
        Try

            sbSQL = New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("  * ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" " & pTBLName)

            'データは取得しない
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine(" 0=1")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 所得制限などを計算する (結果コピー)
    ''' </summary>
    ''' <param name="argSchool">学校種</param>
    ''' <param name="argCourse">課程</param>
    ''' <param name="argTargetYear">対象年月</param>
    ''' <param name="arg1Kaku">1学期/1_2学期額選択</param>
    ''' <param name="arg1Money">1学期額</param>
    ''' <param name="arg1_2Money">1学期額(2学期分)</param>
    ''' <param name="arg2Kaku">2学期/4学期額選択</param>
    ''' <param name="arg2Money">2学期額</param>
    ''' <param name="arg2_2Money">4学期額</param>
    ''' <returns>計算結果</returns>
    ''' <remarks></remarks>
    Public Shared Function funcRsltSyotokuGendo( _
                            ByVal argSchool As String, _
                            ByVal argCourse As String, _
                            ByVal argTargetYear As String, _
                            ByVal arg1Kaku As String, _
                            ByVal arg1Money As Object, _
                            ByVal arg1_2Money As Object, _
                            ByVal arg2Kaku As String, _
                            ByVal arg2Money As Object, _
                            ByVal arg2_2Money As Object, _
                            Optional ByVal argCertIdFlg As String = "1" _
                            ) As ArrayList
        ' Works out the income-limit bonus kind for one applicant. It takes the newest limit rows
        ' for the school type and course not after argTargetYear, zeroes the amounts the period
        ' selections exclude, sums the four amounts and finds the band containing the sum. The
        ' returned list always has five items: the four adjusted amounts, then the kind code,
        ' which the selection rules at the end may overwrite.
        Dim wkAryGokei As New ArrayList

        Dim wkDRAryMst As DataRow()
        Dim wkDRAryMst2 As DataRow()
        Dim wkDR As DataRow

        Dim wkIGokei As Integer
        Dim wkSTargetYear As String

        Dim wkIRow3 As Integer

        Try

            'マスタよりサーチ条件該当データを取得
            Dim rtnAryResult As New ArrayList
            wkIGokei = 0
            wkSTargetYear = String.Empty

            '--- 所得制限対象年月の最新のデータを取得する。
            wkDRAryMst2 = clsDefine._dtSyotokuGendoMaster.Select( _
                            "SCHOOL_SYU = '" & argSchool & "' AND COURSE= '" & argCourse & _
                            "' AND TARGET_YEAR <= " & argTargetYear)

            ' Finds the largest TARGET_YEAR among the candidate rows by numeric comparison.
            ' argTargetYear is inserted without quotes, so it must be a bare number in the same
            ' year-month form as the column. Example: master years 201404 and 201904 with
            ' argTargetYear 201707 select 201404.
            For Each wkDR In wkDRAryMst2
                If String.IsNullOrEmpty(wkSTargetYear) Then
                    wkSTargetYear = wkDR("TARGET_YEAR").ToString
                Else
                    If CLng(wkSTargetYear) < CLng(wkDR("TARGET_YEAR").ToString) Then
                        '取得対象年月よりも前で取得対象年月に最も近いものを算出する。
                        wkSTargetYear = wkDR("TARGET_YEAR").ToString
                    End If
                End If
            Next

            ' If no row is at or before the target, all rows for the school type and course are
            ' used regardless of year.
            If Not String.IsNullOrEmpty(wkSTargetYear) Then
                wkDRAryMst = clsDefine._dtSyotokuGendoMaster.Select( _
                                "SCHOOL_SYU = '" & argSchool & "' AND COURSE= '" & argCourse & _
                                "' AND TARGET_YEAR = '" & wkSTargetYear & "'")
            Else
                wkDRAryMst = clsDefine._dtSyotokuGendoMaster.Select( _
                                "SCHOOL_SYU = '" & argSchool & "' AND COURSE= '" & argCourse & "'")
            End If

            '片方無しはゼロ
            If arg1Kaku = "2" Then
                ' A selection of '2' removes that side entirely: both of its amounts become 0
                ' before the sum.
                arg1Money = 0
                arg1_2Money = 0
            End If
            If arg2Kaku = "2" Then
                arg2Money = 0
                arg2_2Money = 0
            End If

            ' Blank strings, Nothing and DBNull count as 0, so Integer.Parse below always receives
            ' a value.
            If CheckSetValue(arg1Money) = False Then
                arg1Money = 0
            End If

            If CheckSetValue(arg2Money) = False Then
                arg2Money = 0
            End If
            If CheckSetValue(arg1_2Money) = False Then
                arg1_2Money = 0
            End If
            If CheckSetValue(arg2_2Money) = False Then
                arg2_2Money = 0
            End If

            '都道府県民税支給期間前か判断する。
            If Not IsDofukenminzeiUse(argTargetYear) Then
                ' Before the start month read from system.ini, the second amount of each side is
                ' dropped. With amounts 10000, 5000, 8000 and 2000, the sum is 25000 from the
                ' start month onward and 18000 before it.
                arg1_2Money = 0
                arg2_2Money = 0
            End If

            '//////////////////////////////////////////////////////////////////////////////////
            ' 合計額を求める
            '//////////////////////////////////////////////////////////////////////////////////
            wkIGokei = Integer.Parse(arg1Money) + Integer.Parse(arg1_2Money) + Integer.Parse(arg2Money) + Integer.Parse(arg2_2Money)

            ' Bands are tested in Select order with both ends inclusive, and the first band
            ' containing the sum wins; e.g. a sum of 25000 falls in a band of 0 to 30000. Each
            ' amount must be integer text or an integer, because other text makes Integer.Parse
            ' throw to the caller.
            For wkIRow3 = 0 To wkDRAryMst.Length - 1
                wkDR = wkDRAryMst(wkIRow3)

                '////////////////////////////////////////////////////////////////////////////////
                ' 所得制限マスタの所得額範囲内で該当する加算区分を取得
                '////////////////////////////////////////////////////////////////////////////////
                If (CType(wkDR("SYOTOKU_FROM"), Integer) <= wkIGokei And wkIGokei <= CType(wkDR("SYOTOKU_TO"), Integer)) Then

                    wkAryGokei.Add(arg1Money)
                    wkAryGokei.Add(arg1_2Money)
                    wkAryGokei.Add(arg2Money)
                    wkAryGokei.Add(arg2_2Money)
                    wkAryGokei.Add(wkDRAryMst(wkIRow3)("KASAN_KBN_CODE").ToString)
                    Exit For
                End If
                wkDR = Nothing
            Next

            ' When no band matched, the amounts are still returned, with an empty kind code.
            If wkAryGokei.Count = 0 Then
                wkAryGokei.Add(arg1Money)
                wkAryGokei.Add(arg1_2Money)
                wkAryGokei.Add(arg2Money)
                wkAryGokei.Add(arg2_2Money)
                wkAryGokei.Add("")
            End If

            '学期選択：両方、両方を選択した場合は、総額認定・総額交付・所得制限は無しとする。
            If arg1Kaku = "2" And arg2Kaku = "2" Then
                ' Both sides '2' give kind '2' whatever the band was, and the remaining rules are
                ' skipped through END_LOOP.
                wkAryGokei.Item(4) = "2"
                GoTo END_LOOP
            End If

            '学期選択：片方一方 OR 片方一方の場合は、所得条件で額を見る
            If (arg1Kaku = "1" And arg2Kaku = "2") _
                Or _
               (arg1Kaku = "2" And arg2Kaku = "1") _
               Then

                ' When one side is '1' and the other '2', a band code of '1' is kept and any other
                ' code becomes '2'.
                If wkAryGokei.Item(4) = "1" Then
                    GoTo END_LOOP
                Else
                    wkAryGokei.Item(4) = "2"
                    GoTo END_LOOP
                End If
            End If

            ' A '3' on either side, reached only when no earlier rule applied, replaces the kind:
            ' '99' when argCertIdFlg is '0', otherwise an empty string. Other combinations, such
            ' as '1' with '1', keep the band code.
            If arg1Kaku = "3" Or arg2Kaku = "3" Then

                If argCertIdFlg.Equals(0.ToString) Then

                    '紐付区分　0:紐付対象(紐付の存在する認定対象)の場合
                    wkAryGokei.Item(4) = "99"

                Else

                    wkAryGokei.Item(4) = ""

                End If

            End If

        Catch ex As Exception
            Throw ex

        End Try

END_LOOP:

        Return wkAryGokei

    End Function

    ''' <summary>
    ''' Returns '01' for a date in months 4 to 6 and '02' for every other month, using the
    ''' clsKikanKbn constants.
    ''' </summary>
    Public Shared Function funcGetKikanKbn(ByVal pStDt As Date) As String
        Try
            If pStDt.Month >= 4 And pStDt.Month <= 6 Then
                Return clsKikanKbn.KIKAN_4_6
            ElseIf pStDt.Month >= 7 And pStDt.Month <= 12 Then
                Return clsKikanKbn.KIKAN_7_6
            ElseIf pStDt.Month >= 1 And pStDt.Month <= 3 Then
                Return clsKikanKbn.KIKAN_7_6
            End If

            Return String.Empty

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 収入状況届出期間（画面用）取得
    ''' </summary>
    ''' <param name="pStDt">復職日</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcGeIncomeKikan(ByVal pStDt As Date) As String
        ' Builds a 'yyMM-yyMM' label running from pStDt's month to the following June. Months 1 to
        ' 6 pair with June of the same year, and months 7 to 12 with June of the next year. For
        ' month 8, for example, the result is that year's two digits plus 08, a hyphen, then the
        ' next year's two digits plus 06.
        Try
            Dim wkStDtStr As String
            Dim wkEnDtStr As String
            Dim wkStDt As Date
            Dim wkEnDt As Date

            If pStDt.Month >= 4 And pStDt.Month <= 6 Then
                wkEnDt = pStDt
                ' The string is turned into a Date by Visual Basic's implicit conversion, which
                ' parses it with the current culture.
                wkStDt = CStr(pStDt.Year) & "/" & "6/1"
            ElseIf pStDt.Month >= 7 And pStDt.Month <= 12 Then
                wkEnDt = pStDt
                wkStDt = CStr(DateAdd(DateInterval.Year, 1, pStDt).Year) & "/" & "6/1"
            ElseIf pStDt.Month >= 1 And pStDt.Month <= 3 Then
                wkEnDt = pStDt
                wkStDt = CStr(pStDt.Year) & "/" & "6/1"
            End If

            wkStDtStr = wkEnDt.ToString("yyMM")
            wkEnDtStr = wkStDt.ToString("yyMM")

            Return wkStDtStr & "-" & wkEnDtStr

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the first day of the period that contains pStDt: April 1 for months 4 to 6, July 1
    ''' of the same year for months 7 to 12, and July 1 of the previous year for months 1 to 3. The
    ''' result is Date.ToString, so its text, including a time part, follows the current culture.
    ''' </summary>
    Public Shared Function funcStartKikan(ByVal pStDt As Date) As String
        Try
            Dim wkStDt As Date

            If pStDt.Month >= 4 And pStDt.Month <= 6 Then
                wkStDt = CStr(pStDt.Year) & "/" & "4/1"
            ElseIf pStDt.Month >= 7 And pStDt.Month <= 12 Then
                wkStDt = CStr(pStDt.Year) & "/" & "7/1"
            ElseIf pStDt.Month >= 1 And pStDt.Month <= 3 Then
                wkStDt = CStr(DateAdd(DateInterval.Year, -1, pStDt).Year) & "/" & "7/1"
            End If

            Return wkStDt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the June 1 that ends the period containing pStDt: in the same year for months 1 to
    ''' 6, in the next year for months 7 to 12. Paired with funcStartKikan, a date in month 2 gives
    ''' July 1 of the previous year through June 1 of its own year.
    ''' </summary>
    Public Shared Function funcEndKikan(ByVal pStDt As Date) As String
        Try
            Dim wkEnDt As Date
            Dim wkSKst As Date

            If pStDt.Month >= 4 And pStDt.Month <= 6 Then
                wkSKst = pStDt
                wkEnDt = CStr(pStDt.Year) & "/" & "6/1"
            ElseIf pStDt.Month >= 7 And pStDt.Month <= 12 Then
                wkSKst = pStDt
                wkEnDt = CStr(DateAdd(DateInterval.Year, 1, pStDt).Year) & "/" & "6/1"
            ElseIf pStDt.Month >= 1 And pStDt.Month <= 3 Then
                wkSKst = pStDt
                wkEnDt = CStr(pStDt.Year) & "/" & "6/1"
            End If


            Return wkEnDt.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' レポートIDより帳票マスターの帳票名を返します。
    ''' </summary>
    ''' <param name="strReportID">レポートID</param>
    ''' <returns>帳票名 (REPORT_NM)</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvReportId(ByVal strReportID As String) As String
        ' Looks up the report name by ID in the cached report master. It returns the first
        ' matching row's REPORT_NM, or an empty string when the ID is unknown.
        Dim rtnStr As String = ""
        Dim drAryRepMst As DataRow() = Nothing

        Try

            '帳票IDより取得
            drAryRepMst = clsDefine._dtReportMaster.Select("REPORT_ID = '" + strReportID + "'")

            '取得件数補正（キーなので複数存在する事はない？）
            If drAryRepMst.Length <> 0 Then
                rtnStr = CType(drAryRepMst(0)("REPORT_NM"), String)
            End If

            Return rtnStr

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' フォルダーパス配下のファイル名が検索パターンに一致
    ''' する最後(降順)に検索されたファイルパスを返します。
    ''' </summary>
    ''' <param name="argStrFolderPath">対象フォルダーパス</param>
    ''' <param name="argStrSearchPattern">検索パターン</param>
    ''' <returns>対象ファイルパス</returns>
    ''' <remarks></remarks>
    Public Shared Function getLatestFilePath( _
                                ByVal argStrFolderPath As String, _
                                ByVal argStrSearchPattern As String _
                                ) As String

        ' Returns the entry in the folder matching the pattern whose full path sorts highest as a
        ' string, or an empty string when none match. This gives the newest file only when names
        ' embed a sortable sequence: 'rep_001.csv' and 'rep_002.csv' return the latter. Matching
        ' directories are included, and a missing folder throws.
        Dim rtnStrLatestFilePath As String = ""
        Dim wkStrSearchPath As String
        Try

            If System.IO.Directory.GetFileSystemEntries( _
                    argStrFolderPath, argStrSearchPattern).Count > 0 Then
                rtnStrLatestFilePath = System.IO.Directory.GetFileSystemEntries( _
                                            argStrFolderPath, argStrSearchPattern)(0)
            End If

            For Each wkStrSearchPath In System.IO.Directory.GetFileSystemEntries( _
                                                                argStrFolderPath, argStrSearchPattern)

                ' String comparison with > follows the file's Option Compare setting, which
                ' defaults to Binary, so uppercase letters sort before lowercase.
                If wkStrSearchPath > rtnStrLatestFilePath Then
                    rtnStrLatestFilePath = wkStrSearchPath
                End If

            Next

        Catch ex As Exception
            Throw ex

        End Try

        Return rtnStrLatestFilePath

    End Function

    ''' <summary>
    ''' レポートＩＤを返却する 
    ''' </summary>
    ''' <param name="strValue">帳票名</param>
    ''' <param name="argSchoolShu">学校種ID</param>
    ''' <param name="argReportKbn">認定結果</param>
    ''' <returns>レポートＩＤを返却する</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvReportId(ByVal strValue As String _
                                             , ByVal argSchoolShu As String _
                                             , ByVal argReportKbn As String _
                                            ) As String
        ' Finds a report ID by report name, school type and result kind. Only the first matching
        ' row is read, and '' is returned when nothing matches.
        Dim rtnStr As String = ""
        Dim drAryKasanMst As DataRow() = Nothing


        Try
            drAryKasanMst = clsDefine._dtReportMaster.Select( _
                                  "REPORT_NM = '" & strValue & "' AND " & _
                                  "SCHOOL_SYU= '" & argSchoolShu & "' AND " & _
                                  "REPORT_KBN='" & argReportKbn & "'")
            For CNT = 0 To drAryKasanMst.Length - 1
                rtnStr = CType(drAryKasanMst(CNT)("REPORT_ID"), String)
                Exit For
            Next

            '戻り値
            Return rtnStr
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' DBに登録する値を変換する
    ''' </summary>
    ''' <param name="argValue">値</param>
    ''' <param name="argCode">加算区分</param>
    ''' <param name="fOption">変換パターン　０:適用区分、１:適用区分以外</param>
    ''' <param name="fStatus">受給ステータス区分</param>
    ''' <returns>変換後の値の文字列を返す</returns>
    ''' <remarks>設定値とDBデータを比較：値が加算なしは「NULL」を返す</remarks>
    Public Shared Function ConvAllowDBData(ByVal argValue As String _
                                                , ByVal argCode As String _
                                                , ByVal fOption As Integer _
                                                , Optional ByVal fStatus As String = "" _
                                                ) As String

        ' Decides whether an amount is stored or replaced by the SQL keyword NULL. The bonus-kind
        ' name is looked up from argCode using the school type and course in clsDefine. fOption 0
        ' clears the value for '所得制限', '差止', or an empty code with no name; fOption 1 also clears
        ' it for '加算なし' and '○'. Any other fOption returns Nothing.
        Dim rtnStr As String = Nothing
        Dim SyotokuGendoValue As String = ConvSyotokuGendoName(argCode, clsDefine._strSchoolShu, clsDefine._strSchoolCource)

        Try
            '０：加算区分と金額のみ取消
            If fOption = 0 Then
                ' And binds tighter than Or in Visual Basic, so the last term reads (argCode = ""
                ' And SyotokuGendoValue = "").
                If SyotokuGendoValue = "所得制限" Or SyotokuGendoValue = "差止" Or argCode = "" And SyotokuGendoValue = "" Then
                    rtnStr = "NULL"
                ElseIf fStatus = "99" Or _
                       fStatus = "11" Or _
                       fStatus = "21" Or _
                       fStatus = "22" Or _
                       fStatus = "23" Or _
                       fStatus = "24" Or _
                       fStatus = "70" Or _
                       fStatus = "81" Or _
                       fStatus = "98" Then
                    ' Status codes 99, 11, 21, 22, 23, 24, 70, 81 and 98 clear the value under
                    ' both options. Codes are compared as exact text, so '011' does not match.
                    rtnStr = "NULL"
                Else
                    rtnStr = argValue
                End If

                '１：総額認定なら加算額と金額もクリア。加算区分をクリア
            ElseIf fOption = 1 Then
                If SyotokuGendoValue = "所得制限" Or _
                   SyotokuGendoValue = "加算なし" Or _
                   SyotokuGendoValue = "○" Or _
                   SyotokuGendoValue = "差止" Or _
                  argCode = "" And SyotokuGendoValue = "" Then
                    rtnStr = "NULL"
                ElseIf fStatus = "99" Or _
                       fStatus = "11" Or _
                       fStatus = "21" Or _
                       fStatus = "22" Or _
                       fStatus = "23" Or _
                       fStatus = "24" Or _
                       fStatus = "70" Or _
                       fStatus = "81" Or _
                       fStatus = "98" Then
                    rtnStr = "NULL"
                Else
                    rtnStr = argValue
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return rtnStr

    End Function

    ''' <summary>
    ''' 学校DBファイル名の取得
    ''' </summary>
    ''' <returns>DBファイル名</returns>
    ''' <remarks></remarks>
    Public Shared Function getSchoolDbName() As String

        ' Reads DATABASE_NAME from M_DATABASE_INFO in MASTER.db for the school context in
        ' clsDefine, matching prefecture, school type, school ID and course. Single quotes in each
        ' value are doubled so they stay inside the SQL literals. Returns the first row's name, or
        ' an empty string when no row matches.
        Dim dtSchoolDb As DataTable
        Dim sbSQL As System.Text.StringBuilder
        Dim filePath As String = clsDefine._strConfDbFolder & "\MASTER.db"   'マスターファイル
        Dim strSchoolDbName As String = ""

        Try

            dtSchoolDb = New DataTable

            '// 学校DB名取得SQL生成
            sbSQL = New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT DATABASE_NAME ")
            sbSQL.AppendLine("FROM M_DATABASE_INFO ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     TDFK_ID     =  '" & Replace(clsDefine._strTDFKCode, "'", "''") & "'")
            sbSQL.AppendLine("AND  SCHOOL_SYU  =  '" & Replace(clsDefine._strSchoolShu, "'", "''") & "'")
            sbSQL.AppendLine("AND  SCHOOL_ID   =  '" & Replace(clsDefine._strSchoolCode, "'", "''") & "'")
            sbSQL.AppendLine("AND  COURSE      =  '" & Replace(clsDefine._strSchoolCource, "'", "''") & "'")

            Using db As clsDBCommon = New clsDBCommon

                Try
                    db.Open(filePath)
                    db.Fill(sbSQL.ToString, dtSchoolDb)

                Catch ex As Exception
                    ' If the query fails, the wrapper's Rollback is called before the exception is
                    ' passed on. Close runs in the Finally on both paths.
                    db.Rollback()
                    Throw ex
                Finally
                    db.Close()
                End Try

            End Using

            If dtSchoolDb.Rows.Count > 0 Then
                strSchoolDbName = dtSchoolDb.Rows(0).Item("DATABASE_NAME").ToString
            End If

        Catch ex As Exception
            Throw ex

        Finally

        End Try

        Return strSchoolDbName

    End Function

    ''' <summary>
    ''' 学校DBファイルフルパスの取得
    ''' </summary>
    ''' <returns>学校DBファイルフルパス</returns>
    ''' <remarks></remarks>
    Public Shared Function getSchoolFilePath() As String

        ' Builds the school DB path by joining the prefecture code, school type and school code
        ' without separators; '13', '4' and '001' give '134001.db' in the DB folder. Unlike the
        ' lookup in getSchoolDbName, the course is not part of the name.
        Dim rtnfilePath As String = ""

        Try

            rtnfilePath = System.IO.Path.Combine( _
                                clsDefine._strConfDbFolder, _
                                String.Format("{0}{1}{2}.db", _
                                                clsDefine._strTDFKCode, _
                                                clsDefine._strSchoolShu, _
                                                clsDefine._strSchoolCode _
                                              ) _
                                )


        Catch ex As Exception
            Throw ex

        End Try

        Return rtnfilePath

    End Function

    ''' <summary>
    ''' MASTER.dbフルパスの取得
    ''' </summary>
    ''' <returns>MASTER.dbフルパス</returns>
    ''' <remarks></remarks>
    Public Shared Function getMasterFilePath() As String

        ' Returns the same MASTER.db path that the set…Master methods build by concatenation, here
        ' through Path.Combine.
        Dim rtnfilePath As String = ""

        Try

            rtnfilePath = System.IO.Path.Combine( _
                                clsDefine._strConfDbFolder, _
                                "MASTER.db" _
                                )

        Catch ex As Exception
            Throw ex

        End Try

        Return rtnfilePath

    End Function

    ''' <summary>
    ''' 授業料・減免額・資格認定額・交付額・【実績】支出額の期間（月数）を計算する処理
    ''' </summary>
    ''' <param name="pJKSDaityoUnits">授業料・減免額・資格認定額・交付額・【実績】支出額情報</param>
    ''' <returns>計算した期間（月数）</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCalcRisyuuKikan(ByVal pJKSDaityoUnits As DataTable) As Integer

        ' Counts the months that hold a fee amount across all years in the table. It first finds
        ' the lowest and highest TARGET_YEAR. Then, for each year and month 1 to 12, the month
        ' counts once if any row of that year has a non-empty FEES_AMOUNT_n that converts to True.
        ' Example: one row for year Y with amounts in months 1, 2 and 5 gives 3.
        Dim intMhNo As Integer

        ' 9999 and 0 are starting bounds that any real year replaces. With no rows they stay as
        ' they are, the year loop does not run, and the result is 0.
        Dim intMinTargetYear As Integer = 9999    '存在する１年データの最も古い年度
        Dim intMaxTargetYear As Integer = 0       '存在する１年データの最も新しい年度
        Dim intTargetYear As Integer              '現在ループ中の年度
        Dim totalMonth As Integer = 0             '計算対象期間の月数

        Try

            '最も古い年、新しい年を算出
            For i As Integer = 0 To pJKSDaityoUnits.Rows.Count - 1
                With pJKSDaityoUnits.Rows(i)
                    If intMinTargetYear > CInt(.Item("TARGET_YEAR")) Then
                        intMinTargetYear = .Item("TARGET_YEAR")
                    End If
                    If intMaxTargetYear < CInt(.Item("TARGET_YEAR")) Then
                        intMaxTargetYear = .Item("TARGET_YEAR")
                    End If
                End With
            Next

            '存在する年／月それぞれの値についてチェックする。
            For intTargetYear = intMinTargetYear To intMaxTargetYear
                ' Each year between the bounds is visited, even one with no row, and such a year
                ' adds nothing.
                For intMhNo = 1 To 12
                    For i As Integer = 0 To pJKSDaityoUnits.Rows.Count - 1
                        If pJKSDaityoUnits.Rows(i).Item("TARGET_YEAR").ToString = intTargetYear Then
                            ' The amount is used as a Boolean through implicit conversion, so 0
                            ' does not count, and text that is neither numeric nor True/False
                            ' makes the conversion throw. Exit For stops at the first qualifying
                            ' row, so duplicate rows for the same year and month still add only 1.
                            If Not String.IsNullOrEmpty(pJKSDaityoUnits.Rows(i).Item("FEES_AMOUNT_" & intMhNo).ToString) AndAlso pJKSDaityoUnits.Rows(i).Item("FEES_AMOUNT_" & intMhNo) Then
                                totalMonth = totalMonth + 1
                                Exit For
                            End If
                        End If
                    Next
                Next
            Next

            Return totalMonth

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' 終期日取得(呼出し元は消滅開始年月日と在学終了日)
    ''' </summary>
    ''' <param name="pEnDt">在学終了日</param>
    ''' <param name="pSkDt">休学開始日</param>
    ''' <returns>終期</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCompEndKikan(ByVal pEnDt As Date, ByVal pSkDt As Date) As Date

        ' Returns the earlier of the two dates. When they are equal, pSkDt is returned, which
        ' holds the same value.
        Try
            Dim ret As New Integer
            Dim reDt As Date


            ret = DateTime.Compare(pEnDt, pSkDt)

            If ret = -1 Then
                reDt = pEnDt
            Else
                reDt = pSkDt
            End If


            Return reDt

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' 開始月の１日を作成する
    ''' </summary>
    ''' <param name="pStDt">開始日</param>
    ''' <returns>作成した日付（１日固定）</returns>
    ''' <remarks></remarks>
    Public Shared Function funcStMonthFirst(ByVal pStDt As Date) As Date
        ' Builds day 1 of pStDt's month from a 'Y/M/1' string, using Visual Basic's implicit,
        ' culture-dependent date conversion. The time part is dropped.
        Try
            Dim wkStDt As Date

            wkStDt = CStr(pStDt.Year) & "/" & CStr(pStDt.Month) & "/1"

            Return wkStDt

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 年度の開始日（４月１日）を作成する
    ''' </summary>
    ''' <param name="iNendo">年度</param>
    ''' <returns>作成した開始日（４月１日固定）</returns>
    ''' <remarks></remarks>
    Public Shared Function funcStartDay(ByVal iNendo As Integer) As Date
        ' Returns April 1 of iNendo, the first day of that fiscal year, built the same way from
        ' text.
        Try
            Dim wkStDt As Date

            wkStDt = CStr(iNendo) & "/" & CStr(4) & "/1"

            Return wkStDt

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 終期月の３１日を作成する
    ''' </summary>
    ''' <param name="iNendo">年度</param>
    ''' <returns>作成した終期末日（３１日固定）</returns>
    ''' <remarks></remarks>
    Public Shared Function funcEndDay(ByVal iNendo As Integer) As Date
        ' Returns March 31 of the next calendar year, the last day of fiscal year iNendo; pairs
        ' with funcStartDay to span the whole fiscal year.
        Try
            Dim wkEndDt As Date

            wkEndDt = CStr(iNendo + 1) & "/" & CStr(3) & "/31"

            Return wkEndDt

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フォルダーの存在チェックを行う処理
    ''' </summary>
    ''' <param name="pStrFolderPath">対象のフォルダパス(省略時は既定のフォルダをチェックする)</param>
    ''' <returns>True:問題なし False:問題有り</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCheckFolder(Optional ByVal pStrFolderPath As String = "") As Boolean

        ' With a path, checks only that folder and warns with its name if it is missing. Without a
        ' path, checks the full set of expected working folders and shows one warning listing
        ' every missing path, one per line. Returns False when anything is missing; no folder is
        ' created.
        Dim blnRtn As Boolean = True

        Try
            ' Because of Trim, a path made only of spaces is treated as omitted and triggers the
            ' full check.
            If Trim(pStrFolderPath) <> "" Then
                'フォルダーの存在チェックを行う
                'フォルダーが存在しない場合、警告メッセージを表示し処理を終了する。
                If System.IO.Directory.Exists(pStrFolderPath) = False Then
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCommon", "MSG_002", pStrFolderPath, "", ""), Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If
            Else

                ' Four groups are checked. The first is 20 input subfolders under the CSV input
                ' folder, each with its own '99_取込済みCSV' subfolder (40 paths). Then come 22 paths
                ' under the CSV output folder, then the setup folder and its '99_取込済みCSV'
                ' subfolder, and finally the report output folder. That is 65 paths in total.
                Dim jikkouFolderArr As New ArrayList
                Dim naibuFolderArr As New ArrayList
                Dim csvImportFolderArr As New ArrayList
                Dim reportOutFolderArr As New ArrayList
                Dim folderArr As New ArrayList
                Dim wkFolderArr As New ArrayList
                Dim strMsg As String = ""
                Dim naibuJyouhouFolder As String

                ''1.実行時用フォルダをチェック---------------------------------------
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "02_資格認定結果"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "03_収入状況届出申請"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "04_収入状況届出結果"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "06_交付申請_学校_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "07_交付決定_県_学校"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "08_支払請求_学校_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "11_交付申請_県_国"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "12_交付決定_国_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "13_支払請求_県_国"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "14_変更交付_学校_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "15_変更交付決定_県_学校"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "16_変更交付_県_国"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "17_変更交付決定_国_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "31_実績報告_学校_県"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "32_実績決定_県_学校"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "33_実績報告_県_国"))
                jikkouFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "34_実績決定_国_県"))

                'CSV取込済みフォルダチェック用処理
                wkFolderArr.Clear()
                ' The list is copied before the loop because adding to an ArrayList while For Each
                ' enumerates that same list throws InvalidOperationException.
                wkFolderArr = CType(jikkouFolderArr.Clone(), ArrayList)

                For Each folderPath As Object In wkFolderArr
                    jikkouFolderArr.Add(System.IO.Path.Combine(CStr(folderPath), "99_取込済みCSV"))
                Next

                folderArr.Add(jikkouFolderArr)

                ''2.内部処理用フォルダをチェック-------------------------------------
                naibuJyouhouFolder = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報")
                naibuFolderArr.Add(naibuJyouhouFolder)
                naibuFolderArr.Add(System.IO.Path.Combine(naibuJyouhouFolder, "99_消滅前情報"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "01_資格認定申請"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "02_資格認定結果"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "03_収入状況届出申請"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "04_収入状況届出結果"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "06_交付申請_学校_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "07_交付決定_県_学校"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "08_支払請求_学校_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "11_交付申請_県_国"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "12_交付決定_国_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "13_支払請求_県_国"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "14_変更交付_学校_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "15_変更交付決定_県_学校"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "16_変更交付_県_国"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "17_変更交付決定_国_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "31_実績報告_学校_県"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "32_実績決定_県_学校"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "33_実績報告_県_国"))
                naibuFolderArr.Add(System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "34_実績決定_国_県"))

                folderArr.Add(naibuFolderArr)

                ''3.セットアップフォルダをチェック--------------------------------
                csvImportFolderArr.Add(clsDefine._strSetupFolder)
                csvImportFolderArr.Add(System.IO.Path.Combine(clsDefine._strSetupFolder, "99_取込済みCSV"))

                folderArr.Add(csvImportFolderArr)

                ''4.レポート出力用フォルダをチェック-------------------------------
                reportOutFolderArr.Add(clsDefine._strConfReportOutFolder)

                folderArr.Add(reportOutFolderArr)

                'フォルダの存在チェックを行う
                For Each fA As ArrayList In folderArr
                    For Each f As String In fA
                        ' Every path is checked, even after a miss, so the warning can name all
                        ' missing folders at once.
                        If Not System.IO.Directory.Exists(f) Then
                            strMsg = strMsg & f & vbCrLf
                            blnRtn = False
                        End If
                    Next
                Next

                'フォルダ存在チェック　不一致＝False
                If blnRtn = False Then
                    'MSGを表示
                    Call clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCommon", "MSG_002", strMsg, "", ""), Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

            End If

            Return blnRtn

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' コントロール配下のテキストボックスにタブコードが含まれていないかを確認する処理
    ''' </summary>
    ''' <param name="p_objControls">対象のコントロールオブジェクト</param>
    ''' <param name="p_bolDataGridViewCheck">データグリッドビューについて含まれているかを見るか</param>
    ''' <returns>True:含まれている False:含まれていない</returns>
    ''' <remarks></remarks>
    Public Shared Function ContainsVbTabInTextControl(ByRef p_objControls As Control, _
                                                      Optional p_bolDataGridViewCheck As Boolean = True) As Boolean

        ' Looks for a tab character in the direct child controls of p_objControls; controls nested
        ' inside panels or group boxes are not searched. Editable DataGridView cells are checked
        ' when p_bolDataGridViewCheck is True, and visible TextBoxes are always checked. On the
        ' first tab found, it shows a warning and returns True; otherwise it returns False.
        Dim blnReturnValue As Boolean = False

        Try
            'コントロールごとに確認する
            For Each objCtlrl As Control In p_objControls.Controls

                'コントロールがデータグリッドビューの時
                If TypeOf (objCtlrl) Is DataGridView Then
                    If p_bolDataGridViewCheck Then 'データグリッドビューについて確認する時

                        Dim DGV As DataGridView = DirectCast(objCtlrl, DataGridView)

                        '行ごと列ごとで確認する
                        For Each Row As DataGridViewRow In DGV.Rows
                            For Each Cell As DataGridViewCell In Row.Cells
                                '空文字でもタブが入るケースがあるので空文字でないことで確認する
                                If Cell.ReadOnly = False Then
                                    ' Read-only cells were skipped above. Here, values that
                                    ' CheckSetValue reports as not set, such as Nothing or DBNull,
                                    ' are passed over before the tab test.
                                    If CheckSetValue(Cell.Value) = True Then
                                        If Cell.Value.ToString.Contains(vbTab) Then
                                            clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCommon", "MSG_003", "", "", ""), Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                                            blnReturnValue = True
                                            Return blnReturnValue
                                        End If
                                    End If
                                End If
                                '----------------------------------------------
                            Next
                        Next

                    Else
                        ' With the grid check off, a DataGridView is skipped entirely, including
                        ' its editable cells.
                        Continue For
                    End If


                    'コントロールがテキストボックスの時
                ElseIf TypeOf (objCtlrl) Is TextBox Then

                    '非表示には適用せすに中身があって、その中身にタブが含まれていた場合
                    If objCtlrl.Visible Then
                        If CheckSetValue(objCtlrl.Text) = True Then
                            If objCtlrl.Text.Contains(vbTab) Then
                                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("clsCommon", "MSG_003", "", "", ""), Windows.Forms.MessageBoxIcon.Warning, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
                                blnReturnValue = True
                                Return blnReturnValue
                            End If
                        End If
                    End If

                End If

            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return blnReturnValue

    End Function

    ''' <summary>
    ''' 年取得関数(起：4月 終：3月)
    ''' </summary>
    ''' <param name="pDt">日付</param>
    ''' <returns>(起：4月 終：3月)</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetYear(ByVal pDt As Date) As Integer
        ' Returns the fiscal year that starts in April. Months 4 to 12 give their own year and
        ' months 1 to 3 the previous year, so month 2 of year Y belongs to fiscal year Y-1.
        Try

            If pDt.Month >= 4 Then
                Return pDt.Year
            Else
                Return pDt.Year - 1
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 受給ステータスによりNullをゼロ金額に変換する処理
    ''' </summary>
    ''' <param name="p_strJukyuStatus"></param>
    ''' <param name="p_strAmount"></param>
    ''' <param name="p_strKasanKubunValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvNullToZeroByJukyuStatus(ByVal p_strJukyuStatus As String, _
                                                      ByVal p_strAmount As String, _
                                                      Optional ByVal p_strKasanKubunValue As String = "", _
                                                      Optional ByVal p_strKasanKubun As String = "") As String

        ' Fills a missing amount with '0' when the status is '2' or '21'. A non-empty amount, or
        ' any other status, is returned unchanged.
        Dim strReturnValue As String = ""

        Try

            '金額が入っていなくて、ステータスが交付決定/却下ならNullをゼロ金額にする
            If CheckSetValue(p_strAmount) = False Then
                If p_strJukyuStatus = "2" OrElse _
                   p_strJukyuStatus = "21" Then

                    '金額をゼロにする
                    strReturnValue = "0"

                    ' When a kind to match is given, the zero applies only if p_strKasanKubunValue
                    ' equals it; otherwise the original blank amount is returned. Example: status
                    ' '2', amount '' and kinds '1' and '1' give '0', while kinds '1' and '3' give
                    ' ''.
                    If CheckSetValue(p_strKasanKubun) = True Then
                        If p_strKasanKubunValue = p_strKasanKubun Then
                            strReturnValue = "0"
                        Else
                            strReturnValue = p_strAmount
                        End If
                    End If
                    '----------------------------------------------
                Else
                    strReturnValue = p_strAmount
                End If
            Else
                '受給ステータスによらず値があればなにもしない
                strReturnValue = p_strAmount
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return strReturnValue

    End Function

    ''' <summary>
    ''' データテーブルの認定IDの列から
    ''' 認定ID一覧を取得する処理
    ''' </summary>
    ''' <param name="p_dtTable">データテーブル</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getCertificationIdList(ByRef p_dtTable As Object) As ArrayList

        ' Collects the CERTIFICATION_ID of every row in order, duplicates included. p_dtTable is
        ' late bound, so anything whose Rows collection holds DataRow objects works, such as a
        ' DataTable.
        Dim aryIdList As New ArrayList

        Try
            For Each drRow As DataRow In p_dtTable.Rows
                aryIdList.Add(drRow("CERTIFICATION_ID"))
            Next

        Catch ex As Exception
            Throw ex
        End Try

        Return aryIdList

    End Function

    ''' <summary>
    ''' 改行文字で区切られた文字列を行最大数、項目内容最大バイト数、省略文言で分割し出力を行う処理
    ''' </summary>
    ''' <param name="p_strMultiLineText">改行文字で区切られた文字列</param>
    ''' <param name="p_intMaxRowCount">帳票に表示しきれる行数</param>
    ''' <param name="p_intRowMaxBytes">行の最大バイト数</param>
    ''' <param name="p_bolOmissionText">省略文言を使用するかどうか</param>
    ''' <param name="p_strOmissionText">省略文言</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSplitMultiLineText(ByVal p_strMultiLineText As String, _
                                                 ByVal p_intMaxRowCount As Integer, _
                                                 ByVal p_intRowMaxBytes As Integer, _
                                                 Optional p_bolOmissionText As Boolean = False, _
                                                 Optional ByVal p_strOmissionText As String = "") As String

        ' Prepares multi-line text for a fixed report area. Lines are split on CRLF, and each line
        ' longer than p_intRowMaxBytes in Shift-JIS is cut into chunks by GetByteText. At most
        ' p_intMaxRowCount rows are then kept. When rows were dropped and p_bolOmissionText is
        ' True, an omission line is appended; it defaults to '（以下略）'.
        Dim strReturnText As String = ""
        Dim aryStrRowsList As ArrayList = Nothing
        Dim strSplitText() As String
        Dim strOmissionTextInit As String = "（以下略）"
        Dim strRowText As String = ""
        Dim bolOmission As Boolean = False

        Try

            aryStrRowsList = New ArrayList

            ' Only CRLF separates lines. A lone LF stays inside its line and counts toward that
            ' line's byte length.
            strSplitText = Split(p_strMultiLineText, vbCrLf, -1, CompareMethod.Binary)

            For i As Integer = 0 To strSplitText.Length - 1
                If Text.Encoding.GetEncoding(932).GetByteCount(strSplitText(i)) > p_intRowMaxBytes Then

                    strRowText = strSplitText(i)

                    '1行の最大バイト数を超えている時
                    Do While True

                        If Text.Encoding.GetEncoding(932).GetByteCount(strRowText) > p_intRowMaxBytes Then
                            ' GetByteText removes the chunk it returns from strRowText because the
                            ' argument is passed ByRef, so each pass continues with the remainder.
                            ' Example: a limit of 10 bytes and a 12-character full-width line give
                            ' chunks of 5, 5 and 2 characters.
                            aryStrRowsList.Add(GetByteText(strRowText, p_intRowMaxBytes))
                        Else
                            '最終行の時
                            aryStrRowsList.Add(strRowText)
                            Exit Do
                        End If

                    Loop
                    '----------------------------------------------
                Else
                    aryStrRowsList.Add(strSplitText(i).ToString)
                End If
            Next

            '先頭は無条件に入れる
            strReturnText = aryStrRowsList(0).ToString
            '次に帳票最大行数と配列の最大数を比較し
            '帳票行数の方が大きくて先頭を除く配列数が１つ以上ある場合に値を入れる
            '配列数以下の場合は何もしない（入れない）
            If p_intMaxRowCount > 1 AndAlso aryStrRowsList.Count > 1 Then
                ' The first row is always kept. With a limit of 3 and 5 rows, rows 0 to 2 are
                ' joined with CRLF, rows 3 and 4 are dropped, and the omission flag is set. With a
                ' limit of 1 or less, only the first row is returned and the flag stays False.
                For i As Integer = 1 To aryStrRowsList.Count - 1
                    If i < p_intMaxRowCount Then
                        strReturnText = strReturnText & vbCrLf & aryStrRowsList(i).ToString
                    Else
                        bolOmission = True
                        Exit For
                    End If
                Next
                '----------------------------------------------
            End If

            '省略文言を使う時
            If p_bolOmissionText Then
                '省略文言が空白でない時
                If p_strOmissionText <> "" Then
                    strOmissionTextInit = p_strOmissionText
                End If

                ' The omission line is added after the kept rows, so the result can have one line
                ' more than p_intMaxRowCount.
                If bolOmission Then
                    strReturnText = strReturnText & vbCrLf & strOmissionTextInit
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return strReturnText

    End Function

    ''' <summary>
    ''' 文字列を受け取りバイト数を計算し該当バイト数以下の文字を切り出す処理
    ''' </summary>
    ''' <param name="p_strText"></param>
    ''' <param name="p_intBytes"></param>
    ''' <param name="p_bolRemoveGetText">切り出した部分を切り落とすか</param>
    ''' <returns>文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetByteText(ByRef p_strText As String, _
                                        ByVal p_intBytes As Integer, _
                                        Optional ByVal p_bolRemoveGetText As Boolean = True) As String

        ' Takes characters from the front while the Shift-JIS byte total stays within p_intBytes,
        ' and returns them. A character that would cross the limit stops the loop, so a 2-byte
        ' character is never split. With p_bolRemoveGetText True, the caller's string is shortened
        ' to the part not taken. If the first character alone exceeds the limit, an empty string
        ' is returned and nothing is removed.
        Dim strReturnText As String = ""
        Dim strText As String = ""
        Dim strSingleText As String = ""

        Try

            strText = p_strText

            Do While strText <> ""

                strSingleText = Microsoft.VisualBasic.Left(strText, 1)

                '指定されたバイト数を超える時は切り出しを終了する
                If Text.Encoding.GetEncoding(932).GetByteCount(strReturnText) + _
                    Text.Encoding.GetEncoding(932).GetByteCount(strSingleText) > p_intBytes Then

                    Exit Do
                Else
                    strReturnText = strReturnText + strSingleText
                End If
                '----------------------------------------------

                strText = Mid(strText, 2)

            Loop

            '文字列を切り落とす時（切り出した文字を元の文字列から削除する処理）
            If p_bolRemoveGetText Then
                p_strText = strText
            End If
            '----------------------------------------------

        Catch ex As Exception
            Throw ex
        End Try

        Return strReturnText

    End Function

    ''' <summary>停止テーブルより帳票用停止情報を取得するメソッド</summary>
    ''' <param name="aryCertificationId">帳票出力対象の認定ID配列</param>
    ''' <returns>取得した停止情報を格納したデータテーブル</returns>
    ''' <remarks></remarks>
    Public Shared Function getTeishiForReports(Optional ByVal aryCertificationId As ArrayList = Nothing) As DataTable
        ' Reads suspension rows for the given certification IDs from the current school's database
        ' file (getSchoolFilePath), so the school context must be set first. The fill stores them
        ' under the name T_JKSDAITYO_TEISHI, and that table is returned.
        Dim dt_Teishi_So As New DataSet       '停止情報
        Dim str_DBFILE As String

        Try
            'パスの設定
            str_DBFILE = clsCommon.getSchoolFilePath()

            '停止情報データの取得
            '停止情報テーブルからデータ取得
            Using db As clsDBCommon = New clsDBCommon
                db.Open(str_DBFILE)
                db.Fill(CreateSQL_JKSDatyoTeishiSearchForReports(aryCertificationId), dt_Teishi_So, "T_JKSDAITYO_TEISHI")
                db.Close()
            End Using

            Return dt_Teishi_So.Tables("T_JKSDAITYO_TEISHI")

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>停止情報検索ＳＱＬを生成するメソッド</summary>
    ''' <param name="aryCertificationId">帳票出力対象の認定ID配列</param>
    ''' <returns>生成されたSQL文のコマンド文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_JKSDatyoTeishiSearchForReports(ByVal aryCertificationId As ArrayList) As String
        ' Builds a SELECT of CERTIFICATION_ID, TARGET_YEAR and the twelve TEISHI_FLG_n columns,
        ' sorted by ID and then year.
        Dim sbSQL As System.Text.StringBuilder
        Dim i As Integer
        Dim strCertificationId As String

        Try
            sbSQL = New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine(" T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,T_JKSDAITYO_TEISHI.TARGET_YEAR ")

            '停止（１月～１２月）
            For i = 1 To 12
                sbSQL.AppendLine(" ,T_JKSDAITYO_TEISHI.TEISHI_FLG_" & i.ToString & " ")
            Next

            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" T_JKSDAITYO_TEISHI ")

            ' Only a list of 1 to SQL_IN_MAX IDs becomes a WHERE clause. An empty list or a longer
            ' one reads every row, and per-ID filtering is then left to getTeishiInfoForReports.
            If Not IsNothing(aryCertificationId) AndAlso aryCertificationId.Count > 0 And aryCertificationId.Count <= SQL_IN_MAX Then
                strCertificationId = String.Empty

                For i = 0 To aryCertificationId.Count - 1
                    If Not String.IsNullOrEmpty(strCertificationId) Then
                        strCertificationId = strCertificationId & ","
                    End If
                    ' Each ID is turned into text, its single quotes are doubled, and it is
                    ' wrapped in quotes: IDs A1 and B'2 become 'A1','B''2'.
                    strCertificationId += "'" & Replace(aryCertificationId(i) & "", "'", "''") & "'"
                Next

                If Not String.IsNullOrEmpty(strCertificationId) Then
                    sbSQL.AppendLine("WHERE ")
                    sbSQL.AppendLine(" T_JKSDAITYO_TEISHI.CERTIFICATION_ID IN (" & strCertificationId & ") ")
                End If
            End If


            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine(" T_JKSDAITYO_TEISHI.CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,T_JKSDAITYO_TEISHI.TARGET_YEAR ")

            CreateSQL_JKSDatyoTeishiSearchForReports = sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>同一認定ＩＤの停止情報が格納された配列を返すメソッド</summary>
    ''' <param name="pDt">停止情報が格納されたデータテーブル</param>
    ''' <param name="pCertificationId">検索対象の認定ＩＤ</param>
    ''' <returns>同一認定ＩＤの停止情報のシリアル配列</returns>
    ''' <remarks></remarks>
    Public Shared Function getTeishiInfoForReports(ByVal pDt As DataTable, ByVal pCertificationId As String) As DataRow()
        ' Picks the rows of one certification ID from a table returned by getTeishiForReports,
        ' sorted by TARGET_YEAR ascending. Returns Nothing when the table has no rows, and an
        ' empty array when the ID is absent.
        Dim drTeishiInfoForReports() As DataRow = Nothing

        Try
            If pDt.Rows.Count > 0 AndAlso Not IsNothing(pDt) AndAlso pDt.Rows.Count > 0 Then
                drTeishiInfoForReports = pDt.Select("CERTIFICATION_ID='" & pCertificationId & "'", "TARGET_YEAR ASC")
            End If

            Return drTeishiInfoForReports

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用停止期間の文字列を返すメソッド</summary>
    ''' <param name="pDr">対象のシリアル配列</param>
    ''' <param name="pZaigakuEndDt">該当児童生徒の在学終末日時</param>
    ''' <returns>停止期間を表す文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function getTeishiStrForReports(ByVal pDr() As DataRow, ByVal pZaigakuEndDt As String) As String
        ' Turns suspension flags into a report label. Months are walked year by year through slots
        ' 1 to 12, and consecutive flagged months form a run, even across a year boundary. Only
        ' the first run is printed, as two clsWarekiCommon dates joined by '～'. When there are
        ' more runs, '、他（計Nか月）' adds the total of all flagged months. No flagged month, or no
        ' rows, gives '-'.
        Dim strTeishiForReports As String = String.Empty

        Dim in_Row As Integer
        Dim blnStart As Boolean
        Dim aryKikan() As String
        Dim hashTable_Kaikei As Hashtable
        Dim stuKikanListIdx As Integer
        Dim stuMonthCount As Integer
        Dim stuStrTargetYear As String
        Dim stuIntMhNo As Integer
        Dim blnOutOfKikan As Boolean
        Dim stuStrZaigakuStDt As String
        Dim stuStrZaigakuEndDt As String

        Try
            If Not IsNothing(pDr) AndAlso pDr.Length > 0 Then
                blnStart = False
                stuKikanListIdx = 0
                stuMonthCount = 0
                ' aryKikan holds the start and end of the run in progress. A new array is created
                ' after each stored run because the Hashtable keeps a reference to the stored one.
                aryKikan = New String(1) {}
                hashTable_Kaikei = New Hashtable

                For in_Row = 0 To pDr.Length - 1
                    With pDr(in_Row)
                        stuStrTargetYear = .Item("TARGET_YEAR").ToString

                        If Not String.IsNullOrEmpty(stuStrTargetYear) AndAlso IsNumeric(stuStrTargetYear) Then
                            blnOutOfKikan = False

                            stuIntMhNo = 1
                            Do Until stuIntMhNo > 12
                                ' A slot after the enrolment end month stops the whole walk:
                                ' DateDiff is negative when the slot's date falls in a later month
                                ' than pZaigakuEndDt. Without a valid end date every slot is
                                ' examined. clsCalcCommon.funcYearMhNo2Date gives the date used
                                ' for each year and slot.
                                If Not String.IsNullOrEmpty(pZaigakuEndDt) AndAlso IsDate(pZaigakuEndDt) AndAlso _
                                   DateDiff(DateInterval.Month, clsCalcCommon.funcYearMhNo2Date(CInt(stuStrTargetYear), stuIntMhNo), CDate(pZaigakuEndDt)) < 0 Then

                                    blnOutOfKikan = True
                                    Exit Do
                                Else
                                    If .Item("TEISHI_FLG_" & stuIntMhNo.ToString).ToString = "1" Then
                                        'if true then 停止フラグが立っている。

                                        stuMonthCount = stuMonthCount + 1
                                        If blnStart = False Then
                                            ' A run's start is recorded only on its first flagged
                                            ' month, and the run counter advances at that moment,
                                            ' so the first run is stored under key 1.
                                            aryKikan(0) = clsCalcCommon.funcYearMhNo2Date(CInt(stuStrTargetYear), stuIntMhNo)
                                            stuKikanListIdx = stuKikanListIdx + 1
                                        End If

                                        aryKikan(1) = clsCalcCommon.funcYearMhNo2Date(CInt(stuStrTargetYear), stuIntMhNo)
                                        If blnStart = False Then
                                            blnStart = True
                                        End If
                                    Else
                                        If blnStart = True Then
                                            ' An unflagged month closes the open run and stores
                                            ' it; each flagged month before it has already moved
                                            ' the run's end forward.
                                            hashTable_Kaikei.Add(stuKikanListIdx, aryKikan)
                                            aryKikan = New String(1) {}
                                            blnStart = False
                                        End If
                                    End If
                                End If
                                stuIntMhNo = stuIntMhNo + 1
                            Loop

                            If blnOutOfKikan = True Then
                                Exit For
                            End If
                        End If
                    End With
                Next

                ' A run still open at the end, whether after the last slot or cut off at the
                ' enrolment end, gets an empty end, which is later replaced by pZaigakuEndDt.
                If blnStart = True Then
                    aryKikan(1) = String.Empty
                    hashTable_Kaikei.Add(stuKikanListIdx, aryKikan)
                End If

                If stuKikanListIdx > 0 Then
                    stuStrZaigakuStDt = String.Empty
                    stuStrZaigakuEndDt = String.Empty

                    If hashTable_Kaikei.ContainsKey(1) = True Then
                        stuStrZaigakuStDt = hashTable_Kaikei(1)(0)
                        stuStrZaigakuEndDt = hashTable_Kaikei(1)(1)
                    End If
                    If String.IsNullOrEmpty(stuStrZaigakuEndDt) Then
                        stuStrZaigakuEndDt = pZaigakuEndDt
                    End If

                    If String.IsNullOrEmpty(stuStrZaigakuStDt) Then
                        strTeishiForReports = "-"
                    Else
                        If Not String.IsNullOrEmpty(stuStrZaigakuStDt) And IsDate(stuStrZaigakuStDt) Then
                            stuStrZaigakuStDt = clsWarekiCommon.str2Wareki(CDate(stuStrZaigakuStDt), clsWarekiCommon.enDateType.e02GgYyMm, False)
                        Else
                            stuStrZaigakuStDt = String.Empty
                        End If

                        If Not String.IsNullOrEmpty(stuStrZaigakuEndDt) And IsDate(stuStrZaigakuEndDt) Then
                            stuStrZaigakuEndDt = clsWarekiCommon.str2Wareki(CDate(stuStrZaigakuEndDt), clsWarekiCommon.enDateType.e02GgYyMm, False)
                        Else
                            stuStrZaigakuEndDt = String.Empty
                        End If
                        strTeishiForReports = stuStrZaigakuStDt & "　～　" & stuStrZaigakuEndDt
                        ' Example: flags in slots 3 and 4 of one year and in slot 7 form two runs,
                        ' so the label shows the first run and adds '、他（計3か月）'.
                        If stuKikanListIdx > 1 Then
                            strTeishiForReports = strTeishiForReports & "、他（計" & stuMonthCount.ToString & "か月）"
                        End If
                    End If
                Else
                    strTeishiForReports = "-"
                End If
            Else
                strTeishiForReports = "-"
            End If

            Return strTeishiForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>グループ情報を取得するメソッド</summary>
    ''' <param name="aryCertificationId">帳票出力対象の認定ID配列</param>
    ''' <returns>取得したグループ情報を格納したデータテーブル</returns>
    ''' <remarks></remarks>
    Public Shared Function getGroupForReports(Optional ByVal aryCertificationId As ArrayList = Nothing) As DataTable
        ' Follows the same pattern as getTeishiForReports, for T_GROUP_INFO. The group rows of the
        ' given IDs are read from the school database, or the rows of all IDs when the list is
        ' empty or longer than SQL_IN_MAX.
        Dim dtGroupInfo As New DataSet       'グループ情報
        Dim str_DBFILE As String

        Try
            'パスの設定
            str_DBFILE = clsCommon.getSchoolFilePath()

            'グループ情報データの取得
            'グループ情報テーブルからデータ取得
            Using db As clsDBCommon = New clsDBCommon
                db.Open(str_DBFILE)
                db.Fill(CreateSQL_GroupInfoSearchForReports(aryCertificationId), dtGroupInfo, "T_GROUP_INFO")
                db.Close()
            End Using

            Return dtGroupInfo.Tables("T_GROUP_INFO")

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>グループ情報検索ＳＱＬを生成するメソッド</summary>
    ''' <param name="aryCertificationId">帳票出力対象の認定ID配列</param>
    ''' <returns>生成されたSQL文のコマンド文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function CreateSQL_GroupInfoSearchForReports(ByVal aryCertificationId As ArrayList) As String
        ' Selects the group start month, registration period and credit units per certification ID
        ' and group, sorted by ID and GROUP_ID. It uses the same IN-list rules and quote doubling
        ' as the suspension query.
        Dim sbSQL As System.Text.StringBuilder
        Dim strCertificationId As String
        Dim i As Integer

        Try
            sbSQL = New System.Text.StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine(" T_GROUP_INFO.CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,T_GROUP_INFO.GROUP_ID ")
            sbSQL.AppendLine(" ,T_GROUP_INFO.START_YM ")
            sbSQL.AppendLine(" ,T_GROUP_INFO.REGISTER_KIKAN ")
            sbSQL.AppendLine(" ,T_GROUP_INFO.CREDIT_REGISTER_UNITS ")

            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine(" T_GROUP_INFO ")

            If Not IsNothing(aryCertificationId) AndAlso aryCertificationId.Count > 0 And aryCertificationId.Count <= SQL_IN_MAX Then
                strCertificationId = String.Empty

                For i = 0 To aryCertificationId.Count - 1
                    If Not String.IsNullOrEmpty(strCertificationId) Then
                        strCertificationId = strCertificationId & ","
                    End If
                    strCertificationId += "'" & Replace(aryCertificationId(i) & "", "'", "''") & "'"
                Next

                If Not String.IsNullOrEmpty(strCertificationId) Then
                    sbSQL.AppendLine("WHERE ")
                    sbSQL.AppendLine(" T_GROUP_INFO.CERTIFICATION_ID IN (" & strCertificationId & ") ")
                End If
            End If

            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine(" T_GROUP_INFO.CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,T_GROUP_INFO.GROUP_ID ")

            CreateSQL_GroupInfoSearchForReports = sbSQL.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>同一認定ＩＤのグループ情報が格納された配列を返すメソッド</summary>
    ''' <param name="pDt">グループ情報が格納されたデータテーブル</param>
    ''' <param name="pCertificationId">検索対象の認定ＩＤ</param>
    ''' <returns>同一認定ＩＤのグループ情報のシリアル配列</returns>
    ''' <remarks></remarks>
    Public Shared Function getGroupInfoForReports(ByVal pDt As DataTable, ByVal pCertificationId As String) As DataRow()
        ' Returns the group rows of one certification ID sorted by GROUP_ID. The result is Nothing
        ' for an empty table and an empty array when the ID has no groups.
        Dim drGroupInfoForReports() As DataRow = Nothing

        Try
            If pDt.Rows.Count > 0 AndAlso Not IsNothing(pDt) AndAlso pDt.Rows.Count > 0 Then
                drGroupInfoForReports = pDt.Select("CERTIFICATION_ID='" & pCertificationId & "'", "GROUP_ID ASC")
            End If

            Return drGroupInfoForReports

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用履修単位の文字列を返すメソッド</summary>
    ''' <param name="pDr">対象のシリアル配列</param>
    ''' <param name="pZaigakuEndDt">該当児童生徒の在学終末日時</param>
    ''' <returns>履修単位を表す文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function getRishuTaniStrForReports(ByVal pDr() As DataRow, ByVal pZaigakuEndDt As String) As String
        ' Adds up CREDIT_REGISTER_UNITS of the groups that finish by the enrolment end month and
        ' returns the total followed by '単位', e.g. '12単位'. No rows, or no qualifying group, give
        ' '0単位'. Non-numeric unit values are skipped.
        Dim strRishuTaniForReports As String = String.Empty
        Dim intTotalTaniSu As Integer = 0
        Dim blnStartJudge As Boolean
        Dim strEndDtAdd As String
        Dim in_Row As Integer

        Try
            If Not IsNothing(pDr) AndAlso pDr.Length > 0 Then
                For in_Row = 0 To pDr.Length - 1
                    With pDr(in_Row)
                        blnStartJudge = False

                        If Not String.IsNullOrEmpty(pZaigakuEndDt) AndAlso IsDate(pZaigakuEndDt) Then
                            If Not String.IsNullOrEmpty(.Item("START_YM").ToString) AndAlso IsDate(.Item("START_YM").ToString) AndAlso _
                               Not String.IsNullOrEmpty(.Item("REGISTER_KIKAN").ToString) AndAlso IsNumeric(.Item("REGISTER_KIKAN").ToString) Then

                                ' A group's last month is START_YM plus REGISTER_KIKAN minus 1
                                ' months, so a start in month 4 with 6 months of registration ends
                                ' in month 9.
                                strEndDtAdd = DateAdd(DateInterval.Month, CInt(.Item("REGISTER_KIKAN").ToString) - 1, CDate(.Item("START_YM").ToString)).ToString

                                ' The group counts when its last month is in or before the
                                ' enrolment end month. A later last month excludes it, and so does
                                ' an unreadable start or period while an end date is given.
                                If DateDiff(DateInterval.Month, CDate(pZaigakuEndDt), CDate(strEndDtAdd)) <= 0 Then
                                    blnStartJudge = True
                                Else
                                    blnStartJudge = False
                                End If
                            End If
                        Else
                            ' Without a valid enrolment end date every group counts, even one with
                            ' no start month or period.
                            blnStartJudge = True
                        End If

                        If blnStartJudge = True Then
                            If Not String.IsNullOrEmpty(.Item("CREDIT_REGISTER_UNITS").ToString) AndAlso IsNumeric(.Item("CREDIT_REGISTER_UNITS").ToString) Then
                                intTotalTaniSu = intTotalTaniSu + CInt(.Item("CREDIT_REGISTER_UNITS").ToString)
                            End If
                        End If
                    End With
                Next
            End If

            strRishuTaniForReports = intTotalTaniSu.ToString & "単位"

            Return strRishuTaniForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用在学期間の文字列を返すメソッド</summary>
    ''' <param name="pStDt">在学開始日時</param>
    ''' <param name="pEdDt">在学終末日時</param>
    ''' <returns>在学期間を表す文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function getZaigakuStrForReports(ByVal pStDt As String, ByVal pEdDt As String) As String
        ' Formats enrolment as two clsWarekiCommon dates joined by '～'. Both dates must be valid,
        ' and the end must not fall in an earlier month than the start, or '-' is returned. Dates
        ' in the same month are accepted.
        Dim strZaigakuForReports As String = String.Empty

        Try
            If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) AndAlso _
               Not String.IsNullOrEmpty(pEdDt) AndAlso IsDate(pEdDt) Then
                If DateDiff(DateInterval.Month, CDate(pStDt), CDate(pEdDt)) < 0 Then
                    strZaigakuForReports = "-"
                Else
                    strZaigakuForReports = clsWarekiCommon.str2Wareki(CDate(pStDt), clsWarekiCommon.enDateType.e02GgYyMm, False) & "　～　" & clsWarekiCommon.str2Wareki(CDate(pEdDt), clsWarekiCommon.enDateType.e02GgYyMm, False)
                End If
            Else
                strZaigakuForReports = "-"
            End If

            Return strZaigakuForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用単位別（期・月）を表す文字列を返すメソッド</summary>
    ''' <param name="pKbn">課程</param>
    ''' <param name="pYear">該当年</param>
    ''' <param name="pStDt">在学開始日時</param>
    ''' <returns>単位別（期・月）を表す文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function getKikanStrForReports(ByVal pKbn As String, ByVal pYear As String, ByVal pStDt As String) As String
        Dim strKikanForReports As String = String.Empty
        Dim strFrDt As String
        Dim strToDt As String

        Try
            If Not String.IsNullOrEmpty(pYear) AndAlso IsNumeric(pYear) Then
                strFrDt = String.Empty
                strToDt = String.Empty

                ' For course '1', an empty or invalid pStDt leaves both ends empty, so the method
                ' returns an empty string. A non-numeric pYear does the same for every course.
                If pKbn = "1" Then
                    If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) Then
                        If CDate(pStDt).Month >= 4 And CDate(pStDt).Month <= 6 Then
                            strFrDt = pYear.ToString & "/04/01" 'FROM（４月：継続４～６月の場合）
                            strToDt = pYear.ToString & "/06/01" 'TO（６月：継続４～６月の場合）
                        Else
                            strFrDt = pYear.ToString & "/07/01" 'FROM（７月：継続７～３月の場合）
                            strToDt = (CInt(pYear) + 1).ToString & "/06/01" 'TO（翌年６月：継続７～３月の場合）
                        End If
                    End If
                Else
                    strFrDt = pYear.ToString & "/04/01" 'FROM（４月：全期の場合）
                    strToDt = (CInt(pYear) + 1).ToString & "/03/01" 'TO（翌年３月：全期の場合）
                End If

                If Not String.IsNullOrEmpty(strFrDt) AndAlso IsDate(strFrDt) AndAlso _
                   Not String.IsNullOrEmpty(strToDt) AndAlso IsDate(strToDt) Then
                    strKikanForReports = "（" & clsWarekiCommon.str2Wareki(CDate(strFrDt), clsWarekiCommon.enDateType.e02GgYyMm, False) & "　～　" & clsWarekiCommon.str2Wareki(CDate(strToDt), clsWarekiCommon.enDateType.e02GgYyMm, False) & "分）"
                End If
            End If

            Return strKikanForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用金額を表す値を返すメソッド</summary>
    ''' <param name="pKbn">課程</param>
    ''' <param name="pDr">対象のシリアル配列</param>
    ''' <param name="pStDt">在学開始日時</param>
    ''' <returns>金額を表す値</returns>
    ''' <remarks></remarks>
    Public Shared Function getSikyugakuForReports(ByVal pKbn As String, ByVal pDr As DataRow, ByVal pStDt As String) As Long
        ' Sums the TOTAL_AMOUNT_n columns that hold numbers, skipping blanks and text. Course '1'
        ' uses slots 1 to 3 when the start month is 4 to 6, and slots 4 to 15 otherwise; other
        ' courses use slots 1 to 12. Without a valid start date, course '1' gives 0. Example:
        ' slots holding 9900, blank and 9900 give 19800.
        Dim lngSikyugakuForReports As Long = 0
        Dim in_Mhno As Integer

        Try
            If pKbn = "1" Then
                If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) Then
                    If CDate(pStDt).Month >= 4 And CDate(pStDt).Month <= 6 Then
                        For in_Mhno = 1 To 3
                            If Not String.IsNullOrEmpty(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                                lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                            End If
                        Next
                    Else
                        ' Slots 4 to 15 make twelve columns, so the row must contain
                        ' TOTAL_AMOUNT_4 through TOTAL_AMOUNT_15, or Item throws.
                        For in_Mhno = 4 To 15
                            If Not String.IsNullOrEmpty(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                                lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                            End If
                        Next
                    End If
                End If
            Else
                For in_Mhno = 1 To 12
                    If Not String.IsNullOrEmpty(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                        lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                    End If
                Next
            End If

            Return lngSikyugakuForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>帳票印字用期間内の支給額（国公私区分）を表す値を返すメソッド</summary>
    ''' <param name="pDr">対象のシリアル配列</param>
    ''' <param name="pStDt">在学開始日時</param>
    ''' <returns>金額を表す値</returns>
    ''' <remarks></remarks>
    Public Shared Function getKiSikyugakuForReports(ByVal pDr As DataRow, Optional ByVal pStDt As String = "") As Long
        ' Applies the same slot rules as getSikyugakuForReports to the KI_TOTAL_AMOUNT_n columns,
        ' but without a course test. A valid start date picks slots 1 to 3 or 4 to 15, and no
        ' start date means slots 1 to 12.
        Dim lngSikyugakuForReports As Long = 0
        Dim in_Mhno As Integer

        Try
            If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) Then
                If CDate(pStDt).Month >= 4 And CDate(pStDt).Month <= 6 Then
                    For in_Mhno = 1 To 3
                        If Not String.IsNullOrEmpty(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                            lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                        End If
                    Next
                Else
                    For in_Mhno = 4 To 15
                        If Not String.IsNullOrEmpty(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                            lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                        End If
                    Next
                End If
            Else
                For in_Mhno = 1 To 12
                    If Not String.IsNullOrEmpty(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) AndAlso IsNumeric(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString) Then
                        lngSikyugakuForReports = lngSikyugakuForReports + CLng(pDr.Item("KI_TOTAL_AMOUNT_" & in_Mhno.ToString).ToString)
                    End If
                Next
            End If

            Return lngSikyugakuForReports
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>金額の内訳を返す</summary>
    ''' <param name="pKbn">課程</param>
    ''' <param name="pStDt">在学開始日時</param>
    ''' <param name="pMhNo">ループごとの月（数値0～12）</param>
    ''' <param name="pKingaku">該当月の金額（数値0～）</param>
    ''' <returns>ループごとの金額（数値or"-"）</returns>
    ''' <remarks></remarks>
    Public Shared Function cnvSikyuUchiwake(ByVal pKbn As String, ByVal pStDt As String, ByVal pMhNo As Integer, ByVal pKingaku As String) As String
        ' Decides whether a month slot shows its amount or '-'. For course '1', slots 1 to 3 show
        ' amounts only when the start month is 4 to 6, and the other slots only when it is not;
        ' without a valid start date, course '1' returns an empty string. Other courses show slots
        ' 1 to 12 and '-' for anything else, e.g. slot 13.
        Dim strSikyuUchiwake As String = String.Empty

        Try
            If pKbn = "1" Then
                If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) Then
                    If CDate(pStDt).Month >= 4 And CDate(pStDt).Month <= 6 Then
                        If pMhNo >= 1 And pMhNo <= 3 Then
                            strSikyuUchiwake = pKingaku
                        Else
                            strSikyuUchiwake = "-"
                        End If
                    Else
                        If pMhNo >= 1 And pMhNo <= 3 Then
                            strSikyuUchiwake = "-"
                        Else
                            strSikyuUchiwake = pKingaku
                        End If
                    End If
                End If
            Else
                If pMhNo >= 1 And pMhNo <= 12 Then
                    strSikyuUchiwake = pKingaku
                Else
                    strSikyuUchiwake = "-"
                End If
            End If

            Return strSikyuUchiwake
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' テーブルの存在をチェックする処理
    ''' </summary>
    ''' <param name="pStrTbls">存在をチェックするテーブル</param>
    ''' <param name="pStrDbFile">チェックを行うDBファイル</param>
    ''' <param name="pOutputMsg">エラーメッセージ出力モード(1は出力する)</param>
    ''' <returns>True:存在 False:存在せず</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCheckTable(ByVal pStrTbls() As String, _
                                          ByVal pStrDbFile As String, _
                                          Optional ByVal pOutputMsg As Integer = 0) As Boolean

        ' Checks that every listed table exists in the SQLite file by counting matching
        ' sqlite_master entries of type 'table'. Every name is checked, and the result is False if
        ' any one is missing. With pOutputMsg 1, a single error naming the DB file is then shown.
        ' An empty list returns True.
        Dim blnReturn As Boolean = True
        Dim dtTemp As New DataTable          '作業領域
        Dim sql As Text.StringBuilder       'SQL文

        Using db As clsDBCommon = New clsDBCommon
            Try
                dtTemp = New DataTable


                db.Open(pStrDbFile)

                For Each tbls As String In pStrTbls
                    dtTemp = New DataTable

                    sql = New Text.StringBuilder
                    ' SQLite compares text with '=' case-sensitively under the default collation,
                    ' so the table name must match its stored case.
                    sql.AppendLine("SELECT COUNT(*) AS COUNT")
                    sql.AppendLine("FROM SQLITE_MASTER ")
                    sql.AppendLine("WHERE TYPE = 'table' ")
                    sql.AppendLine("AND name = '" & Replace(tbls, "'", "''") & "' ")

                    db.Fill(sql.ToString, dtTemp)
                    ' COUNT(*) always returns one row, so Rows(0) exists; the count is compared
                    ' through implicit conversion.
                    If dtTemp.Rows(0).Item("COUNT") < 1 Then
                        blnReturn = False
                    End If
                Next

                db.Close()

            Catch ex As Exception
                Throw ex
            End Try

        End Using

        If blnReturn = False AndAlso pOutputMsg = 1 Then
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage("clsCommon", "MSG_004", pStrDbFile, "", ""), Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' テーブルとフィールドの存在をチェックする処理
    ''' </summary>
    ''' <param name="pStrTblFlds">存在をチェックする　テーブルとフィールド</param>
    ''' <param name="pStrDbFile">チェックを行うDBファイル</param>
    ''' <param name="pOutputMsg">エラーメッセージ出力モード(1は出力する)</param>
    ''' <returns>True:存在 False:存在せず</returns>
    ''' <remarks></remarks>
    Public Shared Function funcCheckTableField(ByVal pStrTblFlds() As String, _
                                          ByVal pStrDbFile As String, _
                                          Optional ByVal pOutputMsg As Integer = 0) As Boolean

        Dim blnReturn As Boolean = True
        Dim dtTemp As DataTable          '作業領域
        Dim sql As Text.StringBuilder       'SQL文
        Dim blnFind As Boolean

        Dim strTblFld As String
        Dim strTarget() As String
        Dim strTbl As String
        Dim strFld As String

        Using db As clsDBCommon = New clsDBCommon
            Try
                db.Open(pStrDbFile)

                For Each strTblFld In pStrTblFlds
                    blnFind = False

                    strTarget = Split(strTblFld, ";")
                    strTbl = strTarget(0)
                    strFld = strTarget(1)

                    dtTemp = New DataTable

                    sql = New Text.StringBuilder
                    sql.AppendLine("SELECT COUNT(*) AS COUNT")
                    sql.AppendLine("FROM SQLITE_MASTER ")
                    sql.AppendLine("WHERE TYPE = 'table' ")
                    sql.AppendLine("AND name = '" & Replace(strTbl, "'", "''") & "' ")

                    db.Fill(sql.ToString, dtTemp)

                    If dtTemp.Rows(0).Item("COUNT") > 0 Then
                        dtTemp = New DataTable

                        sql = New Text.StringBuilder
                        sql.AppendLine("PRAGMA table_info('" & Replace(strTbl, "'", "''") & "')")

                        db.Fill(sql.ToString, dtTemp)

                        If dtTemp.Rows.Count > 0 Then
                            For Each row As DataRow In dtTemp.Rows
                                If row.Item("name").ToString = strFld Then
                                    blnFind = True
                                    Exit For
                                End If
                            Next
                        End If

                        If blnFind = False Then
                            blnReturn = False
                            Exit For
                        End If
                    Else
                        blnReturn = False
                        Exit For
                    End If
                Next

                db.Close()

            Catch ex As Exception
                Throw ex
            End Try

        End Using

        If blnReturn = False AndAlso pOutputMsg = 1 Then
            clsMsgCommon.funcShowMsgErr(clsMsgCommon.GetMessage("clsCommon", "MSG_004", pStrDbFile, "", ""), Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxDefaultButton.Button1)
        End If

        Return blnReturn

    End Function

    ''' <summary>対象年月がINI「SyunyuDofukenminzeiStartYm」以降かどうかを返すメソッド</summary>
    ''' <param name="pStDt">対象の年月</param>
    ''' <returns>True:INI「SyunyuDofukenminzeiStartYm」以降/False:INI「SyunyuDofukenminzeiStartYm」以前</returns>
    ''' <remarks></remarks>
    Public Shared Function IsDofukenminzeiUse(ByVal pStDt As String) As Object
        ' Returns True when the target is on or after the start date read from system.ini, and
        ' False when it is earlier. pStDt may be any date text or a six-digit year-month such as
        ' '201407', which becomes '2014/07/01'. Text that fits neither form returns True.
        Dim blnFlg As Boolean = True  'True:INI「SyunyuDofukenminzeiStartYm」以降/False:INI「SyunyuDofukenminzeiStartYm」以前
        Dim strDt As String    '作業用

        Try
            If Not String.IsNullOrEmpty(pStDt) AndAlso IsDate(pStDt) Then
                ' The comparison uses full dates, so a pStDt that includes a day is compared with
                ' the stored date exactly, not only by month.
                If DateTime.Parse(pStDt) < DateTime.Parse(clsDefine._dtSyunyuDofukenminzeiStartYm) Then
                    blnFlg = False
                End If
            ElseIf pStDt.Length = 6 Then
                strDt = Mid(pStDt, 1, 4) & "/" & Mid(pStDt, 5, 2) & "/01"
                If IsDate(strDt) Then
                    If DateTime.Parse(strDt) < DateTime.Parse(clsDefine._dtSyunyuDofukenminzeiStartYm) Then
                        blnFlg = False
                    End If
                End If
            End If

            Return blnFlg

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region " clsKikanKbn ** 期間区分 定数定義クラス **************************************************************"
    ''' =============================================================================================================
    ''' <summary>
    ''' 期間区分 定数定義クラス
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' =============================================================================================================
    Public MustInherit Class clsKikanKbn
        ''-------------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' ４～６期
        ''' </summary>
        ''' <value>01</value>
        ''' <remarks></remarks>
        ''-------------------------------------------------------------------------------------------------------------
        Public Const KIKAN_4_6 As String = "01"

        ''-------------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' ７～３期
        ''' </summary>
        ''' <value>02</value>
        ''' <remarks></remarks>
        ''-------------------------------------------------------------------------------------------------------------
        Public Const KIKAN_7_6 As String = "02"

    End Class
#End Region

End Class
