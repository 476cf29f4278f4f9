' Declares the controls, constants and starting state of a Windows Forms screen titled as a change
' grant application confirmation, with dates, a document number, amount fields, a CSV grid and
' buttons to import CSV, display, decide, output a file and close. Field initializers build the
' school database path and output folder once per instance from the shared clsDefine values, so
' later changes to those values do not move them; for example codes "13", "1" and "001" give
' "131001.db" in the conf db folder. Serial and modification counters come in pairs, one for the
' per-school CSV and one for the prefecture aggregated CSV, so each file must use its own pair.
Imports System.Data.SQLite
Imports System.IO
Imports GrapeCity.ActiveReports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRGD020001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the components throws.
        Try
            ' components is disposed only on an explicit dispose and only when the designer
            ' created a container, so a finalizer pass or a form with no components skips it.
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
    ''' Declared WithEvents so that Handles clauses can bind to these controls; each one stays
    ''' Nothing until InitializeComponent runs.
    ''' </summary>
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents dtpNotifyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblApplyDay As System.Windows.Forms.Label
    Friend WithEvents txtDBunsyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblDBunsyoNo As System.Windows.Forms.Label
    Friend WithEvents dtpDecideDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDecideDay As System.Windows.Forms.Label
    Friend WithEvents dgvCsvIn As System.Windows.Forms.DataGridView
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtChgApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblChgApplyAmount As System.Windows.Forms.Label
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Friend WithEvents txtChgApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblChgApplySum As System.Windows.Forms.Label
    Friend WithEvents txtPreDecideAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtBalance As System.Windows.Forms.TextBox
    Friend WithEvents lblPreDecideAmount As System.Windows.Forms.Label
    Friend WithEvents lblStudentNum As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "定数宣言 "
    ''' <summary>フォームID</summary>
    Private Const FRM_ID As String = "frmPRGD020001"
    ''' <summary>フォーム名</summary>
    Private Const FRM_NAME As String = "変更交付申請確認 "
    ''' <summary>表示文言：確定フラグ</summary>
    Private Const C_CATEGORY_DECIDE_FLAG As String = "確定フラグ"
    '帳票ID 
    ''' <summary>帳票ID （変更交付決定額）</summary>
    Private Const C_REPORT_ID_01 As String = "（別紙）変更交付決定額一覧"
#End Region


#Region "変数宣言 "

    ''' <summary>
    ''' Starts as Nothing, so it must be assigned before any table is read from it.
    ''' </summary>
    Private g_dstData As DataSet
    ''' <summary>処理モード（厚労省からの送付ファイル判別用）</summary>
    ''' <remarks>0:定期 1:決定額一覧 </remarks>
    Private g_iDispMode As Integer = enDispMode.eDefault

    '帳票ID保存変数
    Private g_arReportID As ArrayList = New ArrayList
    '帳票用パラメータ格納変数
    Private g_arReportsParam As ArrayList = New ArrayList

    '10-23 スクール関係追加
    ''' <summary>学校個別Db</summary>
    Private g_strSchoolFile As String = Path.Combine(clsDefine._strConfDbFolder, _
                                        String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, _
                                                                      clsDefine._strSchoolShu, _
                                                                      clsDefine._strSchoolCode))
    ''' <summary>変更交付決定出力用フォルダ 15_変更交付決定_県_学校</summary>
    Private g_OutputPath As String = Path.Combine(clsDefine._strConfCsvOutFolder, "15_変更交付決定_県_学校")

    ''終了処理で学校CSVを移動するためのファイル名
    Private g_strInCsvFileName As String = Nothing
    ''' <summary>
    ''' These file names start as Nothing and hold a value only after they are assigned.
    ''' </summary>
    Private g_strCsvFileName As String = Nothing
    Private g_strCsvFullFileName As String = Nothing
    ''' <summary>
    ''' Starts at 0.
    ''' </summary>
    Private intDecideFlg As Integer = 0

    ''DBのシリアルNO
    Private g_iSchoolSerialNo As Integer = 0 '学校個別CSV用
    ''' <summary>
    ''' Both serial numbers start at 0, so 0 means no serial number has been read yet.
    ''' </summary>
    Private g_iCsvSchoolSerialNo As Integer = 0 '県集約CSV用

    ''' <summary>
    ''' Modification counters also start at 0 and are kept apart from the serial numbers.
    ''' </summary>
    Private g_iModifyNo As Integer = 0 '学校個別CSV用 '修正回数用
    Private g_iCsvModifyNo As Integer = 0 '県集約CSV用修正回数用

    ''' <summary>
    ''' Both amounts have no initializer, so they start at 0 as Long.
    ''' </summary>
    Private g_lPreDecideAmount As Long '学校個別CSV用 '前回交付決定額
    Private g_lChgApplyAmount As Long '学校個別CSV用 '変更校を加味した変更交付申請額

#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because every control field is Nothing until it has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
