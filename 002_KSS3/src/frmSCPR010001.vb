' Declares a Windows Forms screen: labels, buttons, a date picker, a grid with its columns, and
' text boxes for totals and notes, plus the state the form keeps between actions. That state
' includes datasets, amount and serial-number counters, two report titles, lists, and two file
' paths. The path fields are built from clsDefine static values when the instance is created,
' because field initializers run before the constructor body. Those clsDefine values must
' therefore be set before the form is constructed. Dispose releases the components container and
' then lets the base Form finish its own cleanup.
Imports System.IO
#Region "実績報告 "
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone; components stays Nothing if nothing was ever added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events with Handles clauses, and Friend
    ''' makes them reachable from elsewhere in the same assembly.
    ''' </summary>
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnSum As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblReportDay As System.Windows.Forms.Label
    Friend WithEvents dtpReportDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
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
    ''' <summary>
    ''' The grid column fields keep their names as they stand; each is a separate column object,
    ''' including the single button column EDIT.
    ''' </summary>
    Friend WithEvents EDIT As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CERTIFICATION_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CREDIT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STUDENT_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FEES As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KUBUN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NENKAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_AMOUNT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BIKOU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    '************************************************************************************************
    ' 基本情報
    '************************************************************************************************
    '画面ID
    Private Const FRM_ID As String = "frmSCPR010001"
    '画面名称
    Private Const FRM_NAME As String = "実績報告 "

    ''' <summary>
    ''' In a VB class a Const with no access modifier is Private, so both report titles stay inside
    ''' this form.
    ''' </summary>
    Const C_REPORT_ID_01 As String = "（別添１）実績報告書　内訳"
    Const C_REPORT_ID_02 As String = "（別添２）実績報告書　内訳（単位制）"
    'データセット
    Private g_dstData As DataSet
    ''' <summary>
    ''' Both datasets stay Nothing until assigned, so any reader must cope with a Nothing value.
    ''' </summary>
    Private g_dstDecide As DataSet
    ''' <summary>
    ''' The display mode starts at 0 for every new form instance.
    ''' </summary>
    Private g_iDispMode As Integer = 0

    ''' <summary>
    ''' Amounts are Long and start at zero, so totals must be accumulated or loaded before they mean
    ''' anything.
    ''' </summary>
    Private g_lKoufuDecideAmount As Long = 0
    Private g_lJissekiAmount As Long = 0

    ''' <summary>
    ''' Each form instance gets its own untyped ArrayList, so elements come back as Object and must
    ''' be cast on use.
    ''' </summary>
    Private g_arReportID As New ArrayList
    Private g_arReportsParam As New ArrayList

    ''' <summary>
    ''' The file name joins three codes with nothing between them, for example codes 13, A and 001
    ''' give 13A001.db in the configured folder; Path.Combine throws if the folder value is Nothing.
    ''' </summary>
    Private g_strSchoolFile As String = IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''' <summary>
    ''' The CSV output location is the configured folder plus a fixed subfolder name.
    ''' </summary>
    Private g_OutputPath As String = IO.Path.Combine(clsDefine._strConfCsvOutFolder, "31_実績報告_学校_県")

    ''' <summary>
    ''' The CSV names stay Nothing until a name is chosen, so code using them must set them first.
    ''' </summary>
    Private g_strCsvFileName As String = Nothing
    Private g_strCsvFullFileName As String = Nothing

    '学校番号
    Private g_iSchoolSerialNo As Integer = 0
    ''' <summary>
    ''' The modify number starts at 0, like the school serial number above it.
    ''' </summary>
    Private g_iModifyNo As Integer = 0

    '交付状況テーブル　最新SerialNO
    Private g_iLatestKoufuStateSerialNo As Integer = 0

    ''' <summary>
    ''' A separate list, created empty for each instance.
    ''' </summary>
    Private g_alCertification As New ArrayList

    ''' <summary>
    ''' Like the other datasets, this stays Nothing until it is assigned.
    ''' </summary>
    Private g_dstTeishiInfo As DataSet

    ''' <summary>
    ''' The constructor only calls InitializeComponent; the field initializers above have already
    ''' run by then.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
#End Region
