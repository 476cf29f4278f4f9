' Holds the designer-side half of a Windows Forms screen: its labels, buttons, date pickers and
' the register grid with its columns, plus the constants and per-instance fields the rest of the
' class works from. The constructor runs the field initializers and then InitializeComponent, and
' only after that do the control fields hold objects. The constants give database table names,
' code category labels and report titles. The fields hold a DataSet, file paths built from
' clsDefine settings, the current application and modification numbers, and two lists used for
' reports. Option Strict Off allows the Object-typed fields to be used through late binding.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRRA020001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the components container
        ' throws, so the form's own handle and child controls are always released.
        Try
            ' When disposing is False the call comes from the finalizer, and managed objects must
            ' not be touched then. components is Nothing when the designer created no container,
            ' so the null check avoids a NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Base Form disposal runs last and releases the window handle and the controls in the
            ' Controls collection.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control field is Nothing until InitializeComponent assigns it. WithEvents lets event
    ''' handlers attach through Handles clauses. Replacing a field at run time moves those handlers
    ''' to the new object.
    ''' </summary>
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblCertificateDay As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoNg As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    ''' <summary>
    ''' The grid's columns are the fields declared below. The order they appear in the Columns
    ''' collection, set during InitializeComponent, decides their on-screen order, not the order of
    ''' these declarations.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' The two date pickers pair with lblCertificateDay and lblNoticeDay. Their Value is a
    ''' DateTime, so text formatting has to be done wherever the value is read.
    ''' </summary>
    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents lblComment2 As System.Windows.Forms.Label
    ''' <summary>
    ''' row1 to row4 and Label1 to Label4 are plain labels with no behaviour of their own here.
    ''' Anything they show comes from InitializeComponent or from code that sets their Text.
    ''' </summary>
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Column16 is a button column. Clicks on its cells raise the grid's CellContentClick or
    ''' CellClick events, not a Button Click event, so handlers must check the column index.
    ''' </summary>
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' This column is named with a Japanese identifier, which is legal in VB. Renaming it in the
    ''' designer changes every reference to the field.
    ''' </summary>
    Friend WithEvents 認定番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

#Region " 定数 "
    ''' <summary>
    ''' FrmID
    ''' </summary>
    Private Const FRM_ID As String = "frmPRRA020001"
    ''' <summary>
    ''' フォーム名
    ''' </summary>
    Private Const FRM_NAME As String = "支給資格審査（単位制）画面"
    ''' <summary>
    ''' コード区分
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>
    ''' These category labels are compile-time constants, so their text is copied into every place
    ''' that uses them. Changing one here changes every lookup that passes it.
    ''' </summary>
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    ''' <summary>
    ''' C_CATEGORY_NIS_ST and C_REPORT_ID hold the same text but are separate constants, so changing
    ''' one leaves the other as it is.
    ''' </summary>
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"

    ''' <summary>
    ''' 帳票のID
    ''' </summary>
    Private Const C_REPORT_ID As String = "認定可否"
    ''' <summary>
    ''' 申請しない人コード取得用
    ''' </summary>
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>
    ''' 状態管理テーブル
    ''' </summary>
    Private Const T_STATE_MANAGE As String = "T_STATE_MANAGE"
    ''' <summary>
    ''' 申請情報テーブル
    ''' </summary>
    Private Const T_SHINSEIINFO As String = "T_SHINSEIINFO"
    ''' <summary>
    ''' 上限管理_収入額集計結果テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_SYUNYU As String = "T_JKSDAITYO_SYUNYU"
    ''' <summary>
    ''' 上限管理_基本情報テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"
    ''' <summary>
    ''' 上限管理_状態管理テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"
    ''' <summary>
    ''' 上限管理_加算額集計結果テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"
    ''' <summary>
    ''' 上限管理_国受出力テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"
    ''' <summary>
    ''' 上限管理_支給停止テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"
    ''' <summary>
    ''' グループテーブル
    ''' </summary>
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"

    ''' <summary>
    ''' 上限管理_単位テーブル
    ''' </summary>
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"

    ''' <summary>
    ''' 帳票ID
    ''' </summary>
    Private Const C_REPORT_ID_01 As String = "資格認定通知"
    ''' <summary>
    ''' Report titles 01 to 05 are distinct strings. Anything that selects a report by comparing
    ''' against them depends on an exact text match, including full-width brackets.
    ''' </summary>
    Private Const C_REPORT_ID_02 As String = "資格不認定通知"
    Private Const C_REPORT_ID_03 As String = "支給決定（予定）通知書"
    Private Const C_REPORT_ID_04 As String = "（別添２）資格認定結果一覧（単位制）"
    Private Const C_REPORT_ID_05 As String = "支給決定（予定）者一覧"

    ''' <summary>
    ''' 国受けかどうかの判断用
    ''' </summary>
    Private Const C_REPORT_KBN As String = "02"

#End Region

#Region " 変数 "
    ''' <summary>
    ''' データ格納用データセット
    ''' </summary>
    Private dstData As System.Data.DataSet

    ''' <summary>
    ''' It has no initializer, so the array is Nothing until something assigns it. Reading Length or
    ''' indexing it before then throws.
    ''' </summary>
    Private drGendoMaster() As System.Data.DataRow

    ''' <summary>
    ''' 学校ファイル
    ''' </summary>
    Dim strSchoolFile As Object = System.IO.Path.Combine(clsDefine._strConfDbFolder, _
                                                String.Format("{0}{1}{2}.db", _
                                                             clsDefine._strTDFKCode, _
                                                             clsDefine._strSchoolShu, _
                                                             clsDefine._strSchoolCode))
    ''' <summary>
    ''' マスター格納パス
    ''' </summary>
    Private fileName As String = System.IO.Path.Combine(clsDefine._strConfDbFolder, String.Format("MASTER.db", _
                                                                                                  clsDefine._strTDFKCode, _
                                                                                                  clsDefine._strSchoolShu, _
                                                                                                  clsDefine._strSchoolCode))
    ''' <summary>
    ''' CSVの出力パス
    ''' </summary>
    Private OutputPath As String = System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "02_資格認定結果")
    ''' <summary>
    ''' プレビュー可否
    ''' </summary>
    Private bDispFlg As Boolean = True

    ''' <summary>
    '''  認定CSVパス
    ''' </summary>
    Private strCSVFullFileName As String = Nothing
    ''' <summary>
    ''' 認定CSVの取込元ファイルパス
    ''' </summary>
    Private strInCsvName As String = ""
    ''' <summary>
    ''' 認定CSVの出力先ファイルパス
    ''' </summary>
    Private strOutCsvName As String = ""

    ''' <summary>
    ''' 申請日付
    ''' </summary>
    Private dtpSinseibi As String

    ''' <summary>
    ''' 申請No
    ''' </summary>
    Private iSinseiNo As Integer = 0

    ''' <summary>
    ''' 変更No
    ''' </summary>
    Private iModifyNo As Integer = 0

    ''' <summary>
    ''' 国の上限年額
    ''' </summary>
    Private strGendogaku As String = Nothing

#End Region

#Region "キャッシュ"
    ''' <summary>
    ''' <para>行番号</para>
    ''' </summary>
    Private RowId As Integer = 0
#End Region

    ''' <summary>
    ''' Declared As Object while holding an ArrayList, so calls such as Add are resolved at run time
    ''' through late binding. A misspelt member compiles but fails only when executed. Each form
    ''' instance gets its own new list.
    ''' </summary>
    Private arReportID As Object = New ArrayList
    ''' <summary>
    ''' A second, separate ArrayList, also As Object and created per instance. Nothing in this
    ''' declaration ties its entries to arReportID.
    ''' </summary>
    Private arReportsParam As Object = New ArrayList

    ''' <summary>
    ''' Field initializers run before this body. So the school file, master file and CSV output
    ''' paths take the clsDefine values current at construction, and a later change to those
    ''' settings does not reach an existing form. InitializeComponent must run before any control
    ''' field is used.
    ''' </summary>
    Public Sub New()
        'この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()
    End Sub

End Class
