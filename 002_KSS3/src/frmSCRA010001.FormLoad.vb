' On load, the form initializes itself and its grid, then reads the monthly limit for the current
' school type and course from the limit master. It also adds the report ID and its parameters to
' lists before building tables. Any exception on load is passed to subException. The back button
' closes the form only after the user confirms.
Option Strict Off
Option Explicit On

Imports KSS3.clsMsgCommon
Imports KSS3.clsDefine
Imports KSS3.clsCommon
Imports KSS3.clsLogCommon

Partial Public Class frmSCRA010001
    Inherits System.Windows.Forms.Form

    Private Const FRM_ID As String = "frmSCRA010001"        '自フォームのID
    Private Const C_REPORT_ID As String = "認定申請者一覧"                 '帳票名
    Private Const C_REPORT_KBN As String = "01"                      '帳票区分

#Region "■フォームロード"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSCRA010001_Load(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load

        '------------------
        ' 初期処理
        '------------------
        Try
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]frmSCRA010001_Load：開始")

            subInit()

            setDisplayMode(bDispFlg)

            ' グリッド初期化
            clsCommon.dgvInitialize(Me.dgvRegister, 1)

            'フォームの初期化
            clsCommon.sysInitialize(Me)

            'データ操作（制限額マスタ）
            drGendoMaster = funcGetGendoMasterData(_strSchoolShu, _strSchoolCource)
            ' Only the first row's MONTH_GENDO is used; if the query returns no rows this throws,
            ' and the Catch below handles it.
            strGendogaku = drGendoMaster(0)("MONTH_GENDO").ToString()

            'データ操作（帳票に埋め込むパラメータ）
            arReportID.Add(ConvReportId(C_REPORT_ID, _strSchoolShu, C_REPORT_KBN))
            arReportsParam.Add(_strTDFKCode)
            arReportsParam.Add(_strSchoolShu)
            arReportsParam.Add(_strSchoolCode)
            arReportsParam.Add(_strSchoolCource)
            ' The report parameters are prefecture code, school type, school code, course, a
            ' literal 0 and report kind "01", appended in that order.
            arReportsParam.Add(0)
            arReportsParam.Add(C_REPORT_KBN)

            Call InitMakeTable()

        Catch ex As Exception
            Call subException(Me, ex)
        Finally
            ' Runs in Finally, so the end trace is written even when loading failed.
            WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]frmSCRA010001_Load：終了")
        End Try
    End Sub

#End Region

    '戻るボタンプッシュ
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnClose_Click：開始")

        ' Button2 makes Cancel the default, so pressing Enter keeps the form open; only OK closes
        ' it.
        If clsMsgCommon.funcShowMsgQuestion(GetMessage(FRM_ID, "MSG_001"), _
            MessageBoxIcon.Question, MessageBoxButtons.OKCancel, MessageBoxDefaultButton.Button2) = DialogResult.OK Then

            Me.Close()

        End If

        WriteLog(enmLogType.LOG_TRACE, "[frmSCRA010001][受給資格申請]btnClose_Click：終了")

    End Sub

End Class
