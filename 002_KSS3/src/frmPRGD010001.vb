' Holds the designer-side part of a Windows form. It handles disposal of the form's component
' container and declares its input, button and grid controls. It also defines constants that tie
' display modes to enDispMode values, and the per-form state: a dataset, report lists, a school
' database path, a CSV output folder, file names, and serial and sequence numbers.
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Document.Section

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base disposal run even if disposing the component container
        ' throws.
        Try
            ' The container is released only on an explicit dispose call, and only if the designer
            ' created one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class then releases the window handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles clauses attach to these controls
    ''' automatically.
    ''' </summary>
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvCsvIn As System.Windows.Forms.DataGridView
    Friend WithEvents dtpNotifyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblNorticeDay As System.Windows.Forms.Label
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplyAmount As System.Windows.Forms.Label
    Friend WithEvents lblItem_1 As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "Constants"
    ''フォームＩＤ
    Private Const FRM_ID As String = "frmPRGD010001"
    ''フォーム名称
    Private Const FRM_NAME As String = "交付申請確認 "
    ''区分
    ''確定状態
    Private Const C_CATEGORY_DECIDE_FLAG As String = "確定フラグ"
    ''帳票
    ''別紙一覧帳票
    Private Const C_REPORT_ID_01 As String = "（別紙）交付決定額一覧"
    ''表示モード（dispParts の iDispMode）
    Private Const C_INPUT_MODE As Integer = enDispMode.eDefault     '0:初期
    ''' <summary>
    ''' The display-mode constants convert enDispMode members to Integer, so g_iDispMode can hold
    ''' and compare them as plain numbers.
    ''' </summary>
    Private Const C_ENTRY_MODE As Integer = enDispMode.eCsvIn       '1:CSV取込後（確定可）
    Private Const C_REPORT_MODE As Integer = enDispMode.eDecide     '2:確定後（ファイル出力可）
    Private Const C_DISP_MODE As Integer = enDispMode.eDisp         '3:参照

#End Region

#Region "Windows フォーム デザイナで生成されたコード"

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, since it creates and
    ''' assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' The dataset is Nothing until it is assigned elsewhere in the class.
    ''' </summary>
    Private g_dstData As System.Data.DataSet
    ''表示モード
    Private g_iDispMode As Integer = C_INPUT_MODE
    ''' <summary>
    ''' ArrayList stores elements as Object, so anything read back from these lists must be cast.
    ''' </summary>
    Private g_arReportID As New ArrayList()
    ''帳票クラスへ渡すパラメタークラス
    Private g_arReportsParam As New ArrayList()
    ''' <summary>
    ''' The codes are concatenated with no separator, so codes "13", "1" and "001" give "131001.db".
    ''' The path is built when the form is constructed, so the clsDefine values must already be set
    ''' by then.
    ''' </summary>
    Private g_strSchoolFile As String = IO.Path.Combine(clsDefine._strConfDbFolder, _
    String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))
    ''CSVファイルの格納フォルダパス
    Private g_OutputPath As String = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "07_交付決定_県_学校")

    ''CSV出力ファイル名
    Private g_strInCsvFileName As String = Nothing
    ''' <summary>
    ''' Both names start as Nothing, so check them before building any path from them.
    ''' </summary>
    Private g_strCsvFileName As String = Nothing
    Private g_strCsvFullFileName As String = Nothing

    ''連番
    Private g_iSchoolSerialNo As Integer = 0
    ''' <summary>
    ''' Each counter starts at zero and has a separate CSV-side counterpart.
    ''' </summary>
    Private g_iCsvSchoolSerialNo As Integer = 0
    ''通番
    Private g_iModifyNo As Integer = 0
    Private g_iCsvModifyNo As Integer = 0
#End Region

End Class
