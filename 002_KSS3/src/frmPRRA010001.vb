' Defines the designer half of a Windows Forms screen: the controls, a results grid with one
' checkbox column, one button column and text columns, and the constants and per-instance fields
' the rest of the class works with. Every field initializer here, including the database and CSV
' output paths built from clsDefine settings, runs once for each new form, before New calls
' InitializeComponent. Dispose releases the designer's component container before the base form
' tears itself down, so resources owned by that container are freed before the window goes.
Option Explicit On

Imports System.Data.SQLite
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRRA010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is disposed only on an explicit Dispose (disposing True) and only if
            ' it was ever created; a finalizer-driven call skips it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Always reached, so the form's own resources are released whichever branch ran above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any handler declared with Handles on these fields follow whichever control
    ''' instance is assigned to the field.
    ''' </summary>
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblComment2 As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoNg As System.Windows.Forms.Label
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblCertificateDay As System.Windows.Forms.Label
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox
    Friend WithEvents txtCBunSyoNoNg As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The Column fields below describe this grid's columns; their declaration order here is not
    ''' evidence of their display order.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Column23 is the only checkbox column and Column14 the only button column; every other column
    ''' holds text.
    ''' </summary>
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 認定番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' FRM_ID repeats the class name exactly, so code that identifies the screen by this string
    ''' stays tied to the class.
    ''' </summary>
    Private Const FRM_ID As String = "frmPRRA010001"
    Private Const FRM_NAME As String = "支給資格審査画面"

    ''' <summary>
    ''' Fixed category key strings; a lookup against stored data only matches if the text, including
    ''' full-width brackets, is identical.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary> 状態管理 </summary>
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
    ''' <summary> 申請情報 </summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
    ''' <summary> 支給要件審査情報：収入状況管理（可否判定情報） </summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    ''' <summary> 支給要件審査情報：基本 </summary>
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    ''' <summary> 支給要件審査情報：状態 </summary>
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    ''' <summary> 支給要件審査情報：加算 </summary>
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    ''' <summary> 支給要件審査情報：明細 </summary>
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"

    ''' <summary> 支給要件審査情報：停止 </summary>
    Private Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"

    ''' <summary>
    ''' Five report names kept as constants so that every place naming a report uses the same text.
    ''' </summary>
    Private Const C_REPORT_ID_01 As String = "資格認定通知"
    Private Const C_REPORT_ID_02 As String = "資格不認定通知"
    Private Const C_REPORT_ID_03 As String = "支給決定（予定）通知書"
    Private Const C_REPORT_ID_04 As String = "（別添１）資格認定結果一覧"
    Private Const C_REPORT_ID_05 As String = "支給決定（予定）者一覧"
    ''' <summary>
    ''' Kept as a String rather than a number so the leading zero of "02" is preserved.
    ''' </summary>
    Private Const C_REPORT_KBN As String = "02"

    ''' <summary>
    ''' Both stay Nothing until some method assigns them, so code reading them must run after that
    ''' assignment.
    ''' </summary>
    Private dstData As DataSet
    Private drGendoMaster() As DataRow

#Region "ファイルパス設定"
    '学校情報格納Dbへの接続ファイルパス
    Dim strSchoolFile As Object = IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    '共通で使用するマスタDbへの接続ファイルパスを設定
    Dim fileName As String = IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("MASTER.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''' <summary>
    ''' Built once when the instance is created, so changing clsDefine._strConfCsvOutFolder
    ''' afterwards does not change this form's path.
    ''' </summary>
    Private OutputPath As String = IO.Path.Combine(clsDefine._strConfCsvOutFolder, "02_資格認定結果")

#End Region

    ''' <summary>
    ''' Starts True for every new form instance.
    ''' </summary>
    Private bDispFlg As Boolean = True
    ''' <summary>
    ''' Starts as Nothing, unlike the two names below, which start as empty strings; a check for one
    ''' state does not match the other.
    ''' </summary>
    Private strCSVFullFileName As String = Nothing
    Private strInCsvName As String = ""
    Private strOutCsvName As String = ""

    ''' <summary>
    ''' Holds text even though the name suggests a date picker.
    ''' </summary>
    Private dtpSinseibi As String
    ''' <summary>
    ''' Both numbers start at zero for each new form.
    ''' </summary>
    Private iSinseiNo As Integer = 0
    Private iModifyNo As Integer = 0

    Private strGendogaku As String = Nothing

    ''' <summary>
    ''' Starts at zero for each new form.
    ''' </summary>
    Private RowId As Integer = 0

    ''' <summary>
    ''' Both lists are created empty for each form instance, so nothing added to them carries over
    ''' between instances of the screen.
    ''' </summary>
    Dim arReportID = New ArrayList
    Dim arReportsParam = New ArrayList

    ''' <summary>
    ''' By the time InitializeComponent is called here, every field initializer above, paths and
    ''' empty lists included, has already run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
