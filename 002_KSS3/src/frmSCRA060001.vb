' Declares a Windows Forms screen: its buttons, labels, text boxes and grid column objects, fixed
' category and report title strings, and the private fields that hold its data sets, display mode
' and report lists. The constructor runs the field initializers, which also build a database file
' path, and then InitializeComponent creates the controls. Dispose releases the designer component
' container before the base form tears down. The imports bring in file path helpers and
' ActiveReports document and PDF/Excel export types.
Imports System.IO
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this partial class bind to these controls' events, and
    ''' Friend exposes them to the whole assembly.
    ''' </summary>
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblComment2 As System.Windows.Forms.Label
    Friend WithEvents lblComment1 As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents txtCBunSyoNoNg As System.Windows.Forms.TextBox
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox
    Friend WithEvents lblCBunSyoNoNg As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Two of these grid columns have Japanese identifiers, which VB accepts, so any rename must
    ''' keep the exact names or Handles and designer references break.
    ''' </summary>
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 登録番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 決定文書番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region " 定数定義 "
    ''' <summary>
    ''' FRM_ID repeats the class name as a string, so renaming the class does not update it.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCRA060001"                                   '' 帳票ID
    Private Const FRM_NAME As String = "収入状況通知確認画面"                             '' 画面タイトル

    ''' <summary>
    ''' Category label strings; String comparison is exact, so even a full-width versus half-width
    ''' change in the parentheses of the last one alters its value.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>
    ''' Six notice titles numbered 01 to 06, in the order approval, non-approval, payment decision,
    ''' loss of eligibility by income limit, payment suspension and changed payment decision.
    ''' </summary>
    Private Const C_REPORT_ID_01 As String = "資格認定通知"
    Private Const C_REPORT_ID_02 As String = "資格不認定通知"
    Private Const C_REPORT_ID_03 As String = "支給決定（予定）通知書"
    Private Const C_REPORT_ID_04 As String = "資格消滅通知（所得制限）"
    Private Const C_REPORT_ID_05 As String = "支払差止通知"
    Private Const C_REPORT_ID_06 As String = "変更支給決定（予定）通知書"

    ''' <summary>
    ''' Held as a String so the leading zero of "01" is kept.
    ''' </summary>
    Private Const C_REPORT_KBN As String = "01"

#End Region

#Region " メンバー変数定義 "
    ''' <summary>
    ''' Both data sets start as Nothing and must be assigned before any member is read.
    ''' </summary>
    Private g_dstData As DataSet
    Private g_dstCopy As DataSet
    Private g_intDispMode As Integer = 0
    ''' <summary>
    ''' Stays Nothing until an array is assigned, so Length cannot be read before then.
    ''' </summary>
    Private g_drGendoMaster() As DataRow
    ''' <summary>
    ''' Built once during construction by joining three clsDefine values and ".db" onto the config
    ''' folder; with values "13", "2" and "045" the file name would be "132045.db". Later changes to
    ''' clsDefine do not update it.
    ''' </summary>
    Private g_strSchoolFile As String = Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    Private g_strInCsvName As String = ""
    Private g_intSchoolSerialNo As Integer = 0

    ''' <summary>
    ''' Untyped ArrayList, so elements come back as Object and must be cast when read.
    ''' </summary>
    Private g_arReportId As New ArrayList            ''帳票番号
    Private g_arReportsParam As New ArrayList

#End Region

    ''' <summary>
    ''' Field initializers, including the school file path, run before this body, so they are
    ''' already set when InitializeComponent creates the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' components stays Nothing when the designer added no container components. When
            ' disposing is False, the call comes from finalization, so managed objects are left
            ' alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
