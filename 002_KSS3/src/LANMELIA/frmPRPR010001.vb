Imports KSS3
Namespace Global.LANMELIA
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblTDFK As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvCsvIn As System.Windows.Forms.DataGridView
    Friend WithEvents txtBunsyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblBunSyoNo As System.Windows.Forms.Label
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents dtpNotifyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents lblShortSum As System.Windows.Forms.Label
    Friend WithEvents txtShortSum As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents lblDecideSum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtDecideSum As System.Windows.Forms.TextBox
    Friend WithEvents lblResultAmount As System.Windows.Forms.Label
    Friend WithEvents lblStudentNum As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "宣言部"
    Private Const FRM_ID As String = "frmPRPR010001"                     '画面ID
    Private Const FRM_NAME As String = "実績確認"                        '画面名
    Private Const C_CATEGORY_DECIDE_FLAG As String = "確定フラグ"      '汎用区分（0108）

    Private Const C_REPORT_ID_01 As String = "（別紙）確定額一覧" ' 帳票ID(変換前)
    Private Const C_REPORT_KBN As String = "02" ' 帳票種別（02：県）

    Private g_dstData As DataSet
    Private g_dstDecide As DataSet
    Private g_iDispMode As Integer = 0
    Private g_arReportID As New ArrayList
    Private g_arReportsParam As New ArrayList
    ''' <summary>
    ''' The database file name joins the prefecture code, school type and school code with no
    ''' separator, so "13", "1" and "0001" give "1310001.db". Like every field initializer, it runs
    ''' once when the form is constructed, so later changes to those values do not change this path.
    ''' </summary>
    Private g_strSchoolFile As Object = IO.Path.Combine(_strConfDbFolder, String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode))
    ''' <summary>
    ''' This path is also fixed when the form is constructed, so the CSV output folder must already
    ''' be set by then.
    ''' </summary>
    Private g_OutputPath As String = IO.Path.Combine(_strConfCsvOutFolder, "32_実績決定_県_学校") '仮
    Private g_strInCsvFileName As String = ""
    Private g_strOutCsvFileName As String = ""
    Private g_strCsvOutFullFileName As String = ""
    Private g_iSchoolSerialNo As Integer = 0
    Private g_iCsvSchoolSerialNo As Integer = 0
    Private g_iModifyNo As Integer = 0
    Private g_iCsvModifyNo As Integer = 0
    ''' <summary>
    ''' Amounts are held as Long, so totals beyond the Integer range do not overflow.
    ''' </summary>
    Private g_lKoufuDecideAmount As Long = 0
    Private g_lJissekiAmount As Long = 0
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form's cleanup still runs even if disposing the components
        ' throws.
        Try
            ' When disposing is False the call comes from the finalizer, so managed components
            ' must not be touched. components stays Nothing when the designer created none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
