' Declares the fields, constants and construction of a Windows Forms screen built around a grid of
' check-box, button and text columns, with action buttons, labels and a date picker beside it.
' Dispose frees the component container before handing cleanup to the base form. Instance field
' initializers build two paths from clsDefine settings: a SQLite database file named from
' prefecture, school-type and school codes, and a CSV output folder. These settings must already
' hold values when an instance is created, because the initializers read them at that moment.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Data.SQLite
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSCRA030001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws, so
        ' the form's own resources are released in every case.
        Try
            ' When disposing is False the call comes from finalization, and managed objects must
            ' not be touched then. The Nothing check covers a form whose container was never
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets the base Form apply the same managed/unmanaged split
            ' to its handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and assigning a
    ''' new object to the field moves those handlers to it. Friend scope exposes the controls to
    ''' other code in the same assembly.
    ''' </summary>
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnIns As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    ''' <summary>
    ''' Grid whose columns are the fields declared below: one check-box column, two button columns
    ''' and the remaining text columns.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblShoriNenndo As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents lblSchoolName As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnRecoverCsvOut As System.Windows.Forms.Button
    ''' <summary>
    ''' Column1 is the only check-box column. Column15 and 登録情報 are button columns, so their cells
    ''' raise clicks rather than holding editable values.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents 登録情報 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 通し番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 授業料 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 登録期間 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 登録単位数 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "定数定義"
    ''' <summary>フォームID</summary>
    Private Const FRM_ID As String = "frmSCRA030001"
    ''' <summary>フォーム名称</summary>
    Private Const FRM_NAME As String = "受給資格申請(単位制)"

    ''' <summary>区分：課程</summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>区分：学校種別</summary>
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    ''' <summary>区分：所得確認</summary>
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    ''' <summary>区分：所得制限・加算の区分</summary>
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    ''' <summary>申請しない人（希望しない人）</summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>状態管理テーブル名</summary>
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
    ''' <summary>申請情報テーブル名</summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
    ''' <summary>課程修了認定申請（収入基本情報）テーブル名</summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    ''' <summary>課程修了認定申請（件数集約）テーブル名</summary>
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    ''' <summary>課程修了認定申請（区分別状況調）テーブル名</summary>
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    ''' <summary>課程修了認定申請（加算額）テーブル名</summary>
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    ''' <summary>課程修了認定申請（状況内訳）テーブル名</summary>
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    ''' <summary>課程修了認定申請（廃止または変更）テーブル名</summary>
    Private Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"
    ''' <summary>グループ情報テーブル名</summary>
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"
    ''' <summary>
    ''' Table-name constant whose value equals its own name, like the other T_ constants above.
    ''' </summary>
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"

    ''' <summary>
    ''' Report identifier kept as display text. C_REPORT_KBN is a String, so its leading zero
    ''' survives and it compares as text rather than as a number.
    ''' </summary>
    Private Const C_REPORT_ID As String = "認定申請者一覧（単位制）"
    Private Const C_REPORT_KBN As String = "01"

#End Region

#Region "プロパティー変数"
    ''' <summary>申請情報データセット</summary>
    Dim dstData As DataSet
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Starts True for every new instance.
    ''' </summary>
    Dim bDispFlg As Boolean = True

    ''' <summary>管理マスタ</summary>
    Private drGendoMaster() As DataRow

    ''' <summary>
    ''' Has no As clause, so this field is typed Object and needs late binding wherever it is used
    ''' as a String. The value is set during construction. Worked example: codes "13", "1" and
    ''' "0001" give the file name "1310001.db" inside _strConfDbFolder. Path.Combine adds a
    ''' separator unless the folder already ends with one.
    ''' </summary>
    Dim strSchoolFile = Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", _
                                                    clsDefine._strTDFKCode, _
                                                    clsDefine._strSchoolShu, _
                                                    clsDefine._strSchoolCode))
    ''' <summary>帳票出力先パス</summary>
    Dim OutputPath As String = clsDefine._strConfCsvOutFolder + "\01_資格認定申請"

    ''' <summary>
    ''' Stays Nothing until some code assigns a file name, so readers must allow for Nothing.
    ''' </summary>
    Dim strCSVFileName As String = Nothing

    ''' <summary>
    ''' Holds the full path for the CSV file. Like the name above it starts as Nothing.
    ''' </summary>
    Dim strCSVFullFileName As String = Nothing

    ''' <summary>Form Load時に決定ボタンの状態を保持する変数</summary>
    Dim intDicideFlg As Integer = 0

    ''' <summary>通し番号の最大値を保持する</summary>
    Dim iSinseiNo As Integer = 0

    ''' <summary>変更回数の最大値を保持する</summary>
    Dim iModifyNo As Integer = 0

    ''' <summary>
    ''' Starts as Nothing, and RowId starts at 0, for each new form.
    ''' </summary>
    Dim strGendogaku As String = Nothing
    Dim RowId As Integer = 0

    ''' <summary>帳票ID</summary>
    Private arReportID = New ArrayList
    ''' <summary>帳票パラメータ（汎用化対応）</summary>
    Private arReportsParam = New ArrayList

#End Region

    ''' <summary>
    ''' VB runs the instance field initializers, including strSchoolFile and OutputPath, after the
    ''' implicit base constructor call and before InitializeComponent. Any clsDefine value read
    ''' there is therefore captured once, when the form is created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "ファイル出力"
#Region "帳票出力"
#End Region
#End Region

End Class
