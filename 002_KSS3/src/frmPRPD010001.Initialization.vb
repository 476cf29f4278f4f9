' Prepares the income-status review form when it loads and imports a CSV into its grid when the
' import button is pressed. On load, the form resets the display mode, sets up the grid and fills
' two form-level lists: one of report IDs and one of report parameters. It then builds g_dstData,
' an empty DataSet of database-schema tables, and applies the display mode. The import handler
' clears the grid and g_dstData, checks the input folder and its archive subfolder, and picks the
' newest matching CSV. It passes that file to SetCsv2DSet and SetDataGridView, so g_dstData must
' already exist from InitMakeTable before any import runs.
Option Strict On
Option Explicit On

Imports System.Data.SQLite
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document

Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

#Region "Load"

    '************************************************************************************************
    '* 機能           : 初期処理
    '************************************************************************************************
    Private Sub frmPRPD010001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any exception from the setup steps goes to clsCommon.subException with this form, and
        ' the Finally block writes the end trace whether or not setup succeeded.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                                  "[収入状況審査画面]frmPRPD010001_Load：開始")

            '画面モードに初期値を設定
            g_intDispMode = enDispMode.eDefault
            'ボタン、グリッドを非表示に設定
            Call SubInit()

            '画面共通設定
            clsCommon.sysInitialize(Me)

            ' The grid is initialized before its column at index 4 is frozen below, which keeps
            ' that column and every column to its left fixed during horizontal scrolling.
            clsCommon.dgvInitialize(dgvRegister, 1)

            'ユニットをフリーズする
            dgvRegister.Columns(4).Frozen = True

            ' The lookup is keyed by the school type and course held in clsDefine, and the result
            ' is kept in g_drGendoMaster.
            g_drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)

            'レポートID 設定
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN)) '勤務形態一覧表
            ' The IDs are appended in a fixed order, so list index 0 holds report 01 and index 12
            ' holds report 13. Each ID is built by ConvReportId from the base ID, the school type
            ' and C_REPORT_KBN.
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN)) '届出別一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN)) '勤務形態別人員配置一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_04, clsDefine._strSchoolShu, C_REPORT_KBN)) '機能強化加算状況確認表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_05, clsDefine._strSchoolShu, C_REPORT_KBN)) '職員別単位・要件チェック状況一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_06, clsDefine._strSchoolShu, C_REPORT_KBN)) '人員配置状況一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_07, clsDefine._strSchoolShu, C_REPORT_KBN)) '人員配置状況一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_08, clsDefine._strSchoolShu, C_REPORT_KBN)) '従業員数状況参考様式
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_09, clsDefine._strSchoolShu, C_REPORT_KBN)) '資格別人員配置一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_10, clsDefine._strSchoolShu, C_REPORT_KBN)) '勤務形態関連情報一覧表
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_11, clsDefine._strSchoolShu, C_REPORT_KBN)) '再提出が必要なグループ（届出単位番号）リスト
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_12, clsDefine._strSchoolShu, C_REPORT_KBN)) '適用開始月変更が必要なグループ（届出単位番号）リスト
            g_arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_13, clsDefine._strSchoolShu, C_REPORT_KBN)) 'ユニット人員配置一覧表

            ' These are seven positional entries, so the order of the Add calls sets each index:
            ' page is 4, report category "04" is 5 and the empty facility ID is 6.
            g_arReportsParam.Add(clsDefine._strTDFKCode)            'TDFK_CD
            g_arReportsParam.Add(clsDefine._strSchoolShu)           'SYURUI_CD
            g_arReportsParam.Add(clsDefine._strSchoolCode)          'JIGYOUSYO_NO
            g_arReportsParam.Add(clsDefine._strSchoolCource)        'SYURUI_NAME
            ' The page is added as an Integer 0, while the other six entries are strings.
            g_arReportsParam.Add(0)                                 'ページ
            g_arReportsParam.Add("04")                              'REPORT_KBN
            g_arReportsParam.Add(String.Empty)                      'SHISETSU_ID

            '帳票用テーブル作成
            Call InitMakeTable()

            '画面モードより各項目使用可否設定
            Call SetDisplayMode(g_intDispMode)

        Catch ex As Exception
            Call clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                      "[収入状況審査画面]frmPRPD010001_Load：終了")
        End Try
    End Sub

    '************************************************************************************************
    '* 機能        : 帳票テーブル用の空テーブルを作製する
    '************************************************************************************************
    Private Sub InitMakeTable()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                                  "[収入状況審査画面]InitMakeTable：開始")

            ' A new DataSet replaces any earlier one, so every table below starts with no rows.
            g_dstData = New DataSet

            ' Each schema is read from the g_strSchoolFile database. ROW_ID is then added as a
            ' Decimal column, because it is not part of the stored table.
            Dim dtManage As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_STATE_MANAGE")
            dtManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dt As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_SHINSEIINFO")
            ' The application table gets four columns beyond ROW_ID, which hold grid status, a
            ' serial number, the current apply category and a future-income flag.
            dt.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))
            dt.Columns.Add("DGV_STATUS", Type.GetType("System.Decimal"))
            dt.Columns.Add("JUKYU_SERIAL_NUMBER", Type.GetType("System.Decimal"))
            dt.Columns.Add("CURRENT_APPLY_KUBUN", Type.GetType("System.String"))
            dt.Columns.Add("FUTURE_SYUNYU_EXISTS_FLG", Type.GetType("System.String"))

            Dim dtsyu As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_SYUNYU")
            dtsyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtbs As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_BASE")
            dtbs.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtve As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_STATE")
            dtve.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtkasan As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_KASAN")
            dtkasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtjk As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_DETAIL")
            dtjk.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtteishi As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_TEISHI")
            dtteishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtgrp As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_GROUP_INFO")
            dtgrp.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            Dim dtunits As DataTable = clsCommon.funcGetDBTableSchema(g_strSchoolFile, "T_JKSDAITYO_UNITS")
            dtunits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))

            ' The order of these Add calls fixes each table's index in g_dstData, from 0 for
            ' management to 9 for the unit list.
            g_dstData.Tables.Add(dtManage) '管理
            g_dstData.Tables.Add(dt) '申請
            g_dstData.Tables.Add(dtsyu) '収入
            g_dstData.Tables.Add(dtbs) '基本
            g_dstData.Tables.Add(dtve) '地域区分
            g_dstData.Tables.Add(dtkasan) '加算
            g_dstData.Tables.Add(dtjk) '状況
            g_dstData.Tables.Add(dtteishi) '停止
            g_dstData.Tables.Add(dtgrp) 'グループ情報
            g_dstData.Tables.Add(dtunits) 'ユニットリスト

        Catch ex As Exception
            ' The exception is passed back to the caller; from Load it reaches subException.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                      "[収入状況審査画面]InitMakeTable：終了")
        End Try
    End Sub

#End Region

#Region "CSV取込"
    '************************************************************************************************
    '* 機能          : 閉じるボタンが押された時の処理を行う
    '************************************************************************************************
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Dim dlgResult As DialogResult

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                      "[収入状況審査画面]btnClose_Click：開始")
        '確認メッセージを表示
        dlgResult = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question,
                               MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

        ' The form closes only on OK. Button2 (Cancel) is the default, so pressing Enter keeps the
        ' form open.
        If (dlgResult = System.Windows.Forms.DialogResult.OK) Then
            '画面を閉じる
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                      "[収入状況審査画面]btnClose_Click：終了")
    End Sub

    '************************************************************************************************
    '* 機能          : CSV取込ボタンを押されたイベント
    '************************************************************************************************
    Private Sub btnCsvIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCsvIn.Click

        Dim FileName As String
        Dim slinStringGrpInfo As ArrayList
        Dim slinSring As ArrayList
        Dim dlgResult As DialogResult
        Dim selectFolder As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                          "[収入状況審査画面]btnCsvIn_Click：開始")

            ' The progress display is shown before the confirmation prompt. It is hidden in
            ' Finally on every path, including the early Exit Sub returns, because Finally runs on
            ' those too.
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_SHOW)

            'CSV読み込み時の処理
            '確認メッセージを表示
            dlgResult = clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_002", "", "", ""), MessageBoxIcon.Question,
                                   MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2)

            ' On Cancel, nothing is cleared and the display mode stays as it was.
            If (dlgResult = System.Windows.Forms.DialogResult.OK) Then

                'データグリッドビュー・データテーブルを初期化
                dgvRegister.Rows.Clear()
                ' DataSet.Clear removes rows from every table but keeps the schemas and extra
                ' columns built by InitMakeTable.
                g_dstData.Clear()

                'ファイル名を設定
                FileName = ""
                slinStringGrpInfo = New ArrayList
                slinSring = New ArrayList

                '設定フォルダのチェック
                selectFolder = System.IO.Path.Combine(clsDefine._strConfCsvInFolder, "03_収入状況届出申請")

                ' From here on, each failed check happens after the grid and data were already
                ' cleared, so the screen is returned to eDefault before exiting.
                If clsCommon.funcCheckFolder(selectFolder) = False Then
                    g_intDispMode = enDispMode.eDefault
                    Call SetDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '処理済みフォルダのチェック
                Dim strSaveCSVPath As String = System.IO.Path.Combine(selectFolder, "99_取込済みCSV")
                If clsCommon.funcCheckFolder(strSaveCSVPath) = False Then
                    g_intDispMode = enDispMode.eDefault
                    Call SetDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '読込み対象CSVファイルの存在チェック
                clsCsvCommon.funcMakeCSVFileName(FileName)
                ' Only the first 15 characters of the generated name are kept, followed by a
                ' wildcard pattern. A generated name shorter than 15 characters would make
                ' Substring throw ArgumentOutOfRangeException, which the Catch block handles.
                FileName = FileName.Substring(0, 15) & "*_A-15.csv"
                FileName = clsCommon.getLatestFilePath(selectFolder, FileName)
                ' The File.Exists test covers the case where getLatestFilePath found no match,
                ' which produces a warning and no import.
                If Not System.IO.File.Exists(FileName) Then
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_003", "", "", ""), MessageBoxIcon.Exclamation,
                                           MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    g_intDispMode = enDispMode.eDefault
                    Call SetDisplayMode(g_intDispMode)
                    Exit Sub
                End If

                '各データテーブルにデータ格納
                If SetCsv2DSet(FileName) Then
                    ' The grid is filled only when SetCsv2DSet reports success, so a failed parse
                    ' leaves the grid empty.
                    SetDataGridView()
                    clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_004", "", "", ""), MessageBoxIcon.Information,
                                           MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' The eCsvIn mode is what SetDisplayMode uses to enable the controls for
                    ' working with imported data.
                    g_intDispMode = enDispMode.eCsvIn
                Else
                    clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage(FRM_ID, "MSG_005", "", "", ""), MessageBoxIcon.Exclamation,
                                           MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    ' A failed import falls back to eDefault, the same mode set on load.
                    g_intDispMode = enDispMode.eDefault
                End If

                '画面モードより各項目使用可否設定
                Call SetDisplayMode(g_intDispMode)

            End If

        Catch ex As Exception
            ' Exceptions from the folder checks, the file lookup, the parse or the grid fill all
            ' end up here, and the progress display is still hidden in Finally.
            Call clsCommon.subException(Me, ex)
        Finally

            '画面プログレスの初期化
            clsCommon.subProgress(Me, clsCommon.C_PROGRESSBAR.ST_HIDE)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRPD010001]" &
                                  "[収入状況審査画面]btnCsvIn_Click：終了")
        End Try

    End Sub

#End Region

End Class
