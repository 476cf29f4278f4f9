' Defines one part of a Windows Forms window class: the WithEvents fields for its labels, text
' boxes, button and grid columns, the Dispose override that releases the designer's component
' container, and private constants and fields that other members of the class share. When an
' instance is created, the field initializers run first, including the one that builds the SQLite
' database file path from clsDefine settings. The constructor then calls InitializeComponent.
' Fields such as dstData, drGendoMaster and the report lists start empty or Nothing, so members
' that read them must expect that until something assigns them.
Imports System.Data.SQLite
Imports System.IO
Imports GrapeCity.ActiveReports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCRA020001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws, so the
        ' form's own resources are still released.
        Try
            ' disposing is False when the call comes from the finalizer, and managed objects must
            ' not be touched then. components stays Nothing when the form owns no container
            ' components, so the check avoids a null reference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs after the form's own cleanup so the base Form can release its window handle and
            ' child controls last.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the class bind to these controls, and assigning a new
    ''' control to the field moves the binding to it. Friend makes the fields reachable from other
    ''' code in the same assembly.
    ''' </summary>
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
    ''' <summary>
    ''' Grid column fields; their names, numbered or Japanese, do not follow their order in the
    ''' grid, so cells should be addressed through these fields rather than assumed indexes.
    ''' </summary>
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 認定番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 決定文書番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "定数定義"

    ''' <summary>画面ID</summary>
    Private Const FRM_ID As String = "frmSCRA020001"
    ''' <summary>画面名</summary>
    Private Const FRM_NAME As String = "資格認定通知確認画面"
    ''' <summary>汎用区分マスタ カテゴリ(課程)</summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>汎用区分マスタ カテゴリ(学校種別)</summary>
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    ''' <summary>汎用区分マスタ カテゴリ(所得確認)</summary>
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    ''' <summary>汎用区分マスタ カテゴリ(所得制限・加算の区分)</summary>
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    ''' <summary>汎用区分マスタ カテゴリ(所得確認)</summary>
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    ''' <summary>汎用区分マスタ カテゴリ(認定可否)</summary>
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    ''' <summary>汎用区分マスタ カテゴリ(申請しない人（希望しない人）)</summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>状態管理テーブル</summary>
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
    ''' <summary>申請情報テーブル</summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
    ''' <summary>世帯所得算定テーブル</summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    ''' <summary>児童数コードテーブル</summary>
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    ''' <summary>世帯所得算定_支給状況</summary>
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    ''' <summary>世帯所得算定_加算管理</summary>
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    ''' <summary>世帯所得算定_詳細</summary>
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    ''' <summary>世帯所得算定_支給停止管理</summary>
    Private Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"


    ''' <summary>資格認定通知書</summary>
    Private Const C_REPORT_ID_01 As String = "資格認定通知"
    ''' <summary>資格不認定通知書</summary>
    Private Const C_REPORT_ID_02 As String = "資格不認定通知"
    ''' <summary>支給決定(予定）通知書</summary>
    Private Const C_REPORT_ID_03 As String = "支給決定（予定）通知書"

    ''' <summary>通知書区分文字列「資格認定通知」用</summary>
    Private Const C_REPORT_KBN As String = "01"

#End Region

#Region "変数定義"
    ''' <summary>
    ''' Shared DataSet for the form's members; it is Nothing until something assigns it, so readers
    ''' must check first.
    ''' </summary>
    Private dstData As DataSet
    ''' <summary>
    ''' DataRow array; it stays Nothing until something assigns it, which is different from an empty
    ''' array.
    ''' </summary>
    Private drGendoMaster() As DataRow

    ''' <summary>
    ''' Evaluated once, when the instance is created and before the constructor body runs, so later
    ''' changes to the clsDefine values do not reach this form. For example, the codes "13", "1" and
    ''' "001" give the file name "131001.db" inside the configured folder.
    ''' </summary>
    Private strSchoolFile = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string comparisons work before any
    ''' assignment.
    ''' </summary>
    Private CsvName As String = ""
    Private strInCsvName As String = ""
    Private dtpTuutibi As String = ""
    ''' <summary>
    ''' Both numbers start at zero until assigned; zero therefore doubles as the unset value.
    ''' </summary>
    Private iSinseiNo As Integer = 0
    Private iModifyNo As Integer = 0
    ''' <summary>
    ''' Unlike the string fields above, this one starts as Nothing, so a check against the empty
    ''' string alone would not catch the unset case.
    ''' </summary>
    Private strGendogaku As String = Nothing
    ''' <summary>行追加カウント</summary>
    Private RowId As Integer = 0
    ''' <summary>帳票ID</summary>
    Private arReportID = New System.Collections.ArrayList
    ''' <summary>帳票パラメータ</summary>
    Private arReportsParam = New System.Collections.ArrayList
    ''' <summary>表示済みのSet</summary>
    Private bDispFlg As Boolean = True

#End Region

    ''' <summary>
    ''' Field initializers, including the database path, have already run when InitializeComponent
    ''' is called here. Controls exist only after this call, so nothing may touch them earlier.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
