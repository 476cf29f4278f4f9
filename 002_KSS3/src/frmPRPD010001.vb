' Declares the designer side of the income status review form: its controls and the register
' grid's columns, the report title constants it picks from, and the member state its methods
' share. The two datasets hold what the grid shows and a copy to compare edits against. The path
' fields are computed once when an instance is created, from settings in clsDefine. The
' constructor builds the controls, and Dispose releases the component container before the base
' form cleans up.
Option Strict On

Imports System.Data.SQLite
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Rendering.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the base
        ' form always releases its own window and handles.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing True), and the
            ' Nothing check covers a form that never created one.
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
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to a
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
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
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Column23 is the grid's check box column and Column14 its button column; the remaining column
    ''' fields are text columns. 登録番号 must be referenced by that exact identifier.
    ''' </summary>
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents 登録番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region "定数定義"
    Const FRM_NAME = "収入状況審査画面"                                                      '画面名

    '登録されている区分

    '不認定理由・資格消滅理由の初期値
    Const C_FUKA_REASON_DEFAULT As String = "＊"

    '帳票ID
    Const C_REPORT_ID_01 = "資格認定通知"
    ''' <summary>
    ''' Each report ID is the report's Japanese title itself, so the wording of these strings is
    ''' also the identifier value.
    ''' </summary>
    Const C_REPORT_ID_02 = "資格不認定通知"
    Const C_REPORT_ID_03 = "支給決定（予定）通知書"
    Const C_REPORT_ID_04 = "（別添１）資格認定結果一覧"
    Const C_REPORT_ID_05 = "（別添２）資格認定結果一覧（単位制）"
    Const C_REPORT_ID_06 = "支給決定（予定）者一覧"
    Const C_REPORT_ID_07 = "（別添）収入状況審査結果一覧"
    Const C_REPORT_ID_08 = "（別添）資格消滅者一覧"
    Const C_REPORT_ID_09 = "（別添）支払差止者一覧"
    Const C_REPORT_ID_10 = "変更支給決定（予定）者一覧"
    Const C_REPORT_ID_11 = "資格消滅通知（所得制限）"
    Const C_REPORT_ID_12 = "支払差止通知"
    Const C_REPORT_ID_13 = "変更支給決定（予定）通知書"

    '帳票区分
    Const C_REPORT_KBN = "02"

#End Region

#Region "メンバー変数"

    Private g_dstData As DataSet                                                                '画面に表示するデータを保持する
    ''' <summary>
    ''' For the comparison to show only what the user changed, the copy has to reflect g_dstData as
    ''' loaded, before any edits.
    ''' </summary>
    Private g_dstCopy As DataSet                                                                '変更後のデータと比較を行うためのコピーデータ
    Private g_drGendoMaster() As DataRow                                                        '上限額マスタの内容
    ''' <summary>
    ''' Field initializers run when the form is instantiated, so clsDefine must already hold its
    ''' values by then. The file name joins the three codes with no separator: codes "13", "1" and
    ''' "0001" give "1310001.db" inside the configured DB folder.
    ''' </summary>
    Private g_strSchoolFile As String = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))        '学校ファイルが格納されるパス
    ''' <summary>
    ''' Imported and output CSV files share this one fixed subfolder under the configured CSV output
    ''' folder.
    ''' </summary>
    Private g_strOutputPath As String = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "04_収入状況届出結果") '取込CSV・出力ファイル ファイル格納パス
    Private g_strCSVFullFileName As String = Nothing                                            '出力するExcelファイルの完全パス
    Private g_strInCsvName As String = ""                                                        '取り込むCSVファイル名
    Private g_strOutCsvName As String = ""                                                       '出力するCSVファイル名
    ''' <summary>
    ''' Held as an Integer rather than enDispMode, so Option Strict accepts the enum value here
    ''' through widening, and any Integer can be assigned later without a compile error.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault                                                        '表示モード 0:全員表示 1:要検討フラグ= 1のみ表示する
    ''' <summary>
    ''' Unlike the neighbouring string fields it has no initializer, so it is Nothing rather than ""
    ''' until assigned.
    ''' </summary>
    Private g_strSinseibi As String
    Private g_intSchoolSerialNo As Integer = 0                                                  '学校区分管理マスタへのデータ参照の為の番号
    Private g_intModifyNo As Integer = 0                                                        '学生マスタの更新処理中に、一致した学生が存在するかの判定に使用する 0:新規 0より大きい:更新

    'レポート名のArrayList
    Private g_arReportID As New ArrayList

    'レポートへの受渡しパラメータのArrayList
    Private g_arReportsParam As New ArrayList

#End Region

    ''' <summary>
    ''' Field initializers, including the path fields, have already run before this body starts.
    ''' InitializeComponent must come first so the controls exist before anything touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
