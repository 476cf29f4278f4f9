' Sets up the eligibility screen when it loads. It runs the shared form and grid setup, reads the
' monthly limit for the current school type and course from the limit master, and records five
' report IDs and seven positional report parameters. It then builds an empty DataSet from eight
' table schemas, each extended with a ROW_ID column. Exceptions in loading and table building go
' to clsCommon.subException instead of propagating. The close button asks for confirmation before
' closing.
Option Explicit On

Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Excel.Section


Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

    '************************************************************************************************
    ' フォームロードイベント
    '************************************************************************************************
    Private Sub frmPRRA010001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]frmPRRA010001_Load：開始")

            '共通項目の初期化
            subInit()

            'DataGridView初期化
            clsCommon.dgvInitialize(dgvRegister, 1)

            'システム日付、施設名、システムタイトルを取得
            clsCommon.sysInitialize(Me)

            ' Freezing column index 4 also freezes every column to its left, so columns 0 to 4
            ' stay visible while the grid scrolls sideways.
            dgvRegister.Columns(4).Frozen = True

            '限度額マスタから、該当する限度額を取得
            drGendoMaster = clsCommon.funcGetGendoMasterData(clsDefine._strSchoolShu, clsDefine._strSchoolCource)
            ' Only the first returned row is used. If the lookup returns no rows, indexing row 0
            ' throws, and the Catch then skips every later step, including the report setup and
            ' InitMakeTable.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString

            '帳票IDを格納
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_01, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_02, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_03, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_04, clsDefine._strSchoolShu, C_REPORT_KBN))
            arReportID.Add(clsCommon.ConvReportId(C_REPORT_ID_05, clsDefine._strSchoolShu, C_REPORT_KBN))

            'パラメータ格納配列に値を格納する
            arReportsParam.Add(clsDefine._strTDFKCode)             '自県コード
            arReportsParam.Add(clsDefine._strSchoolShu)            '学校種別コード
            arReportsParam.Add(clsDefine._strSchoolCode)           '施設コード
            arReportsParam.Add(clsDefine._strSchoolCource)         '課程
            arReportsParam.Add(0)                                  '発行日表示フラグ
            arReportsParam.Add("01")                               '表示タイトル選択コード
            arReportsParam.Add("0")                                '出力タイトル区分

            ' Because this runs last, any earlier failure in Load leaves the DataSet unbuilt.
            InitMakeTable()

        Catch ex As Exception
            clsCommon.subException(Me, ex)
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]frmPRRA010001_Load：終了")
        End Try

    End Sub

    Private Sub InitMakeTable()
        Try
            Dim dtMaster As DataTable
            Dim dtMemberinfo As DataTable
            Dim dtInptSyunyu As DataTable
            Dim dtInptBase As DataTable
            Dim dtInptState As DataTable
            Dim dtInptKasan As DataTable
            Dim dtInptDetail As DataTable
            Dim dtInptTeisi As DataTable



            '受給資格管理状況データテーブルの作成
            dstData = New DataSet
            dtMaster = clsCommon.funcGetDBTableSchema(strSchoolFile, T_STATE_MANAGE)
            ' ROW_ID is added to every table's schema after it is read from the school file.
            ' STATUS is added only to the income and base tables, and SHINSEIINFO_SETVALUE only to
            ' the base table.
            dtMaster.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            dtMemberinfo = clsCommon.funcGetDBTableSchema(strSchoolFile, T_SHINSEIINFO)
            dtMemberinfo.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            dtInptSyunyu = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_SYUNYU)
            dtInptSyunyu.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            dtInptSyunyu.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))


            dtInptBase = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_BASE)
            dtInptBase.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))
            dtInptBase.Columns.Add("STATUS", System.Type.GetType("System.Decimal"))
            dtInptBase.Columns.Add("SHINSEIINFO_SETVALUE", System.Type.GetType("System.String"))

            dtInptState = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_STATE)
            dtInptState.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            dtInptKasan = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_KASAN)
            dtInptKasan.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            dtInptDetail = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_DETAIL)
            dtInptDetail.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))

            dtInptTeisi = clsCommon.funcGetDBTableSchema(strSchoolFile, T_JKSDAITYO_TEISHI)
            dtInptTeisi.Columns.Add("ROW_ID", System.Type.GetType("System.Decimal"))


            ' The tables are added in a fixed order, so their positions in the DataSet are 0
            ' (management status) through 7 (stop).
            dstData.Tables.Add(dtMaster)
            dstData.Tables.Add(dtMemberinfo)
            dstData.Tables.Add(dtInptSyunyu)
            dstData.Tables.Add(dtInptBase)
            dstData.Tables.Add(dtInptState)
            dstData.Tables.Add(dtInptKasan)
            dstData.Tables.Add(dtInptDetail)
            dstData.Tables.Add(dtInptTeisi)


        Catch ex As Exception
            ' If an error occurs here, the tables read so far are not added, because every Add
            ' comes after all eight schema reads.
            clsCommon.subException(Me, ex)
        End Try
    End Sub
    '************************************************************************************************
    ' 終了ボタン押下イベント
    '************************************************************************************************
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnClose_Click：開始")

        ' Button2 is the default, so Cancel is preselected and pressing Enter does not close the
        ' form. The form closes only on OK.
        If clsMsgCommon.funcShowMsgQuestion(clsMsgCommon.GetMessage(FRM_ID, "MSG_001"), MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.OK Then
            Me.Close()
        End If

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmPRRA010001][支給資格審査画面]btnClose_Click：終了")

    End Sub

End Class
