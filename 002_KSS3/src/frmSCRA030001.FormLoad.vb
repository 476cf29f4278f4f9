' Sets up the unit-system eligibility application screen when it loads. It runs the form's init
' and display-mode routines, prepares the grid, and reads the monthly limit for the school type
' and course. It then queues the report ID and its parameters for individual printing, and builds
' an in-memory DataSet whose tables copy schemas from the school database file. Load and
' InitMakeTable both pass exceptions to subException instead of letting them escape. The close
' button asks for confirmation before closing.
Imports KSS3.clsCommon
Imports KSS3.clsDBCommon
Imports KSS3.clsDefine
Imports KSS3.clsLogCommon
Imports KSS3.clsGenCommon
Imports KSS3.clsMsgCommon
Imports <xmlns:ns="ExcelXml">
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports System.Data.SqlClient
Imports System.Data.SQLite

Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

#Region " Event "

    ''' <summary>
    ''' 画面がロードされた時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSCRA030001_Load(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles MyBase.Load

        ' The steps run in a fixed order inside one Try, so a failure at any step skips every
        ' later one, including the report parameters and InitMakeTable; for example, if
        ' funcGetGendoMasterData returns no rows, drGendoMaster(0) throws and dstData is never
        ' built.
        Try
            ' ログ出力
            Call WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]frmSCRA030001_Load：開始", Nothing)

            ' 初期化処理
            Call subInit()

            ' モード設定
            Call setDisplayMode(CInt(bDispFlg))

            ' グリッド初期化
            Call clsCommon.dgvInitialize(dgvRegister, 1)

            ' 共通初期化処理
            Call clsCommon.sysInitialize(Me)

            ' 限度額マスタ取得処理
            drGendoMaster = clsCommon.funcGetGendoMasterData(_strSchoolShu, _strSchoolCource)
            ' 上限単価取得
            strGendogaku = drGendoMaster(0).Item("MONTH_GENDO").ToString

            '-- 個別印刷処理用パラメータ設定 --------------------
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID, _strSchoolShu, C_REPORT_KBN)) ' 現況報告書一式提出用
            ' The six values are appended in this order after the report ID, so their positions in
            ' arReportsParam are fixed by the order of these calls.
            arReportsParam.Add(_strTDFKCode)        ' 都道府県コード
            arReportsParam.Add(_strSchoolShu)       ' 学校種コード
            arReportsParam.Add(_strSchoolCode)      ' 学校コード
            arReportsParam.Add(_strSchoolCource)    ' 学科コード
            arReportsParam.Add(0)                   ' 生徒区分(全件時)
            arReportsParam.Add(C_REPORT_KBN)        ' 個別印刷実行区分
            '------------------------------------------------
            '設計書記載なし-----------------------------------
            Call InitMakeTable()
            '----------------------------------------
        Catch ex As Exception
            ' The exception is handed with the form to subException rather than rethrown, so the
            ' Load handler ends normally and the Finally block still writes the end trace.
            subException(Me, ex)
        Finally
            ' ログ出力
            Call WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]frmSCRA030001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces dstData with a new DataSet of ten empty tables, each holding the schema that
    ''' funcGetDBTableSchema returns for one table constant plus a Decimal ROW_ID column. The tables
    ''' are added only after all ten schemas are read, so if any read fails, dstData is left as an
    ''' empty DataSet and the method returns through the Catch.
    ''' </summary>
    Private Sub InitMakeTable()
        Dim dtStateManage As DataTable
        Dim dtShinseiInfo As DataTable
        Dim dtSyunyu As DataTable
        Dim dtBase As DataTable
        Dim dtState As DataTable
        Dim dtKasan As DataTable
        Dim dtDetail As DataTable
        Dim dtTeishi As DataTable
        Dim dtGroupInfo As DataTable
        Dim dtUnits As DataTable

        Try
            dstData = New DataSet
            '---------------------------------------------------
            dtStateManage = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_STATE_MANAGE)
            ' Columns.Add throws if the fetched schema already has a column named ROW_ID, which
            ' would send the method to its Catch; the same holds for each ROW_ID and STATUS added
            ' below.
            dtStateManage.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))   'Rowid
            '--------------------------------------------
            '申請情報
            dtShinseiInfo = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_SHINSEIINFO)
            dtShinseiInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtSyunyu = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_SYUNYU)
            dtSyunyu.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            ' STATUS is added only here and on the BASE table; the other eight tables carry ROW_ID
            ' alone.
            dtSyunyu.Columns.Add("STATUS", Type.GetType("System.Decimal"))       'ステータス
            '--------------------------------------------
            dtBase = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_BASE)
            dtBase.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            dtBase.Columns.Add("STATUS", Type.GetType("System.Decimal"))       'ステータス
            '--------------------------------------------
            dtState = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_STATE)
            dtState.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtKasan = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_KASAN)
            dtKasan.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtDetail = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_DETAIL)
            dtDetail.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtTeishi = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_TEISHI)
            dtTeishi.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtGroupInfo = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_GROUP_INFO)
            dtGroupInfo.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            '--------------------------------------------
            dtUnits = clsCommon.funcGetDBTableSchema(CStr(strSchoolFile), T_JKSDAITYO_UNITS)
            dtUnits.Columns.Add("ROW_ID", Type.GetType("System.Decimal"))       'Rowid
            ' table add to dataset
            dstData.Tables.Add(dtStateManage)   ' T_STATE_MANAGE
            dstData.Tables.Add(dtShinseiInfo)   ' T_SHINSEIINFO
            dstData.Tables.Add(dtSyunyu)        ' T_JKSDAITYO_SYUNYU
            dstData.Tables.Add(dtBase)          ' T_JKSDAITYO_BASE
            dstData.Tables.Add(dtState)         ' T_JKSDAITYO_STATE
            dstData.Tables.Add(dtKasan)         ' T_JKSDAITYO_KASAN
            dstData.Tables.Add(dtDetail)        ' T_JKSDAITYO_DETAIL
            dstData.Tables.Add(dtTeishi)        ' T_JKSDAITYO_TEISHI
            dstData.Tables.Add(dtGroupInfo)     ' T_GROUP_INFO
            dstData.Tables.Add(dtUnits)         ' T_JKSDAITYO_UNITS
        Catch ex As Exception
            subException(Me, ex)
            Exit Sub
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' ログ出力
        Call WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]btnClose_Click：開始", Nothing)
        ' Button2 (Cancel) is the default, so pressing Enter does not close the form; only an OK
        ' answer closes it, and both trace lines are written either way.
        If (funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001", "", "", ""), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK) Then
            Close()
        End If
        ' ログ出力
        Call WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]btnClose_Click：終了", Nothing)
    End Sub

#End Region
End Class
