' Declares the Windows Forms screen for grant-application (交付申請) entry: a data grid, a set of
' buttons, a date picker, and text boxes for totals, student count, document number and remarks.
' The designer-style members are created by InitializeComponent and freed by the Dispose override.
' Constants hold the form's ID and title, three category labels and two report titles.
' Per-instance fields hold the display DataSet, a display mode, report ID and parameter lists, the
' SQLite school database path, CSV output names and a certification list.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Extensibility.Rendering
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.IO
Imports GrapeCity.ActiveReports.PageReportModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose(True). It can be Nothing when
            ' the form has no non-control components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in this partial class attach through Handles clauses.
    ''' InitializeComponent must run before any of these fields are used.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblCertificateDay As System.Windows.Forms.Label
    Friend WithEvents dtpApplyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblCBunSyoNo As System.Windows.Forms.Label
    Friend WithEvents txtCBunSyoNo As System.Windows.Forms.TextBox
    Friend WithEvents btnSum As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplyAmount As System.Windows.Forms.Label
    Friend WithEvents lblItem_1 As System.Windows.Forms.Label
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Column fields for dgvRegister. EDIT is a button column. APPLY_1 through APPLY_12 are twelve
    ''' parallel text columns between NENKAN and BIKOU.
    ''' </summary>
    Friend WithEvents EDIT As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CERTIFICATION_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CREDIT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STUDENT_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FEES As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UNITS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_SUM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KUBUN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NENKAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BIKOU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnCancel As System.Windows.Forms.Button

#Region "定数宣言"
    ''' <summary>機能名称</summary>
    Private Const FRM_ID As String = "frmSCGD010001"
    ''' <summary>
    ''' The title keeps its trailing space as written.
    ''' </summary>
    Private Const FRM_NAME As String = "交付申請 "

    '調査書コードマスタ用
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

#End Region

#Region "変数宣言"

    '表示情報取得DataSet
    Dim g_dstData As DataSet

    '表示モード
    Dim g_iDispMode As Integer = 0

    '帳票出力用変数
    Dim g_arReportID As New ArrayList
    Dim g_arReportsParam As New ArrayList
    ''' <summary>
    ''' Field initializers run when the form is constructed, before InitializeComponent, so the
    ''' clsDefine values must already be set. For example, codes "13", "1" and "001" give
    ''' "131001.db" in the configured DB folder. Later changes to clsDefine do not update this path.
    ''' </summary>
    Dim g_strSchoolFile As String = Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    ''' <summary>
    ''' This is fixed at construction in the same way: a named subfolder under the configured CSV
    ''' output folder.
    ''' </summary>
    Dim g_OutputPath As String = Path.Combine(clsDefine._strConfCsvOutFolder, "06_交付申請_学校_県")
    ''' <summary>
    ''' Both CSV names stay Nothing until something assigns them. Callers must check for that before
    ''' using them as paths.
    ''' </summary>
    Dim g_strCsvFileName As String = Nothing
    Dim g_strCsvFullFileName As String = Nothing
    Dim g_iSchoolSerialNo As Integer = 0


    ''' <summary>
    ''' The default 0 means not in modify mode.
    ''' </summary>
    Dim g_iModifyNo As Integer = 0 '（1：修正）

    ''' <summary>
    ''' It is an untyped ArrayList, so under Option Strict On any element read back must be cast
    ''' explicitly.
    ''' </summary>
    Dim g_alCertification As New ArrayList

#End Region

    ''' <summary>
    ''' These report titles are used as identifiers. The second title is the credit-system (単位制)
    ''' variant of the first.
    ''' </summary>
    Private Const C_REPORT_ID_01 As String = "（別添１）交付申請書　内訳"
    Private Const C_REPORT_ID_02 As String = "（別添２）交付申請書　内訳（単位制）"

    ''' <summary>
    ''' The field initializers above have already run at this point. InitializeComponent then builds
    ''' and lays out the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
