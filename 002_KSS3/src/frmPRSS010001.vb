' Declares the designer half of a Windows Forms form: fields for its seven DataGridView grids and
' their text box columns, its buttons, text boxes, combo boxes and labels, and form-level state
' that the form's methods share. That state is a DataSet, an array of DataRow, a limit-amount
' string that starts as Nothing, and a .db file path built once from clsDefine folder and code
' settings. Fixed strings hold the form ID, the form name and several category names, which their
' own comments tie to combo boxes. Construction runs the field initializers and then
' InitializeComponent, and Dispose releases the component container before the base form.
Imports LORVARIA_KSS_LIB.clsMain
Imports LORVARIA_KSS_LIB.Data
Imports LORVARIA_KSS_LIB.Win.clsForm
Imports LORVARIA_KSS_LIB.Win.clsForm.MsgBoxStyle

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports KSS3.clsMod

Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if releasing the components throws, so
        ' the base form is disposed either way and the exception still propagates to the caller.
        Try
            ' Components are released only on an explicit Dispose, when disposing is True; on the
            ' finalizer path they may already have been finalized, so they are left alone. The
            ' Nothing check covers a form for which no component container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form is disposed last, after the components it owns; leaving out this call
            ' would leave the base form's window handle and resources undisposed.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method with a Handles clause on one of these fields receive that
    ''' control's events, and assigning a different control to the field moves those handlers to the
    ''' new control; each field stays Nothing until a control is assigned to it.
    ''' </summary>
    Friend WithEvents dgvList5 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents txtNameKana As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents dgvList4 As System.Windows.Forms.DataGridView
    Friend WithEvents cmbNendo As System.Windows.Forms.ComboBox
    Friend WithEvents lblNendo As System.Windows.Forms.Label
    Friend WithEvents btnCsvOut As System.Windows.Forms.Button
    Friend WithEvents dgvList7 As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid fields are numbered 1 to 7 but are declared out of order, so the number is only
    ''' part of the name and says nothing about layout, tab order or which grid is filled first.
    ''' </summary>
    Friend WithEvents dgvList1 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvList3 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvList2 As System.Windows.Forms.DataGridView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents txtCertificationId As System.Windows.Forms.TextBox
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblCertificationId As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents dgvList6 As System.Windows.Forms.DataGridView
    Friend WithEvents cmbStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblStudentInfo As System.Windows.Forms.Label
    Friend WithEvents lblShinseiInfo As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblZankikan As System.Windows.Forms.Label
    Friend WithEvents lblGroupInfo As System.Windows.Forms.Label
    ''' <summary>
    ''' Column fields are numbered out of sequence; a column's grid and its display position come
    ''' from where it is added to a grid's Columns, not from its name or its place in this list, so
    ''' reordering these declarations changes nothing on screen.
    ''' </summary>
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column42 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column43 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' These columns use a different naming pattern from the numbered ones but are declared the
    ''' same way; renaming any of them must be matched wherever the field name is referenced,
    ''' including Handles clauses.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GROUP_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column40 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column41 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column45 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column46 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column44 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' フォームID
    ''' </summary>
    Const FRM_ID As String = "frmPRSS010001"

    ''' <summary>
    ''' フォーム名
    ''' </summary>
    Const FRM_NAME As String = "支給実績照会"
    ''' <summary>
    ''' データセット
    ''' </summary>
    Dim g_dstData As DataSet

    ''' <summary>
    ''' 限度額マスタ
    ''' </summary>
    Dim g_drGendoMaster() As DataRow

    ''' <summary>
    ''' 学校ファイル
    ''' </summary>
    Dim g_strSchoolFile = IO.Path.Combine(clsDefine._strConfDbFolder,
           String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    ''' <summary>
    ''' 限度額
    ''' </summary>
    Dim g_strGendogaku As String = Nothing

    ''' <summary>
    ''' コンボボックス用カテゴリ名（課程）
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"

    ''' <summary>
    ''' コンボボックス用カテゴリ名（ステータス）
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"

    ''' <summary>
    ''' コンボボックス用カテゴリ名（申請ステータス）
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_STATUS As String = "申請ステータス"
    ''' <summary>
    ''' コンボボックス用カテゴリ名（認定可否）
    ''' </summary>
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"

    ''' <summary>
    ''' コンボボックス用カテゴリ名（変更届）
    ''' </summary>
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"

    ''' <summary>
    ''' コンボボックス用カテゴリ名（所得確認）
    ''' </summary>
    Private Const C_CATEGORY_SYOTOKU_KAKUNIN As String = "所得確認"
    ''' <summary>
    ''' コンボボックス用カテゴリ名（申請しない人（希望しない人））
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>
    ''' 申請しない人（短縮名称）
    ''' </summary>
    Private Const SHINSEI_SHINAI_HITO_TAN As String = "申請しない"

    ''' <summary>
    ''' Visual Basic runs the instance field initializers, including the school file path combined
    ''' from the clsDefine folder and codes, after the base constructor and before
    ''' InitializeComponent, so that path is fixed from clsDefine values at the moment the form is
    ''' created. InitializeComponent must run before any control field is read, because until then
    ''' every WithEvents field above is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
