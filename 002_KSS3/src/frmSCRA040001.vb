' Holds the declarations for a Windows Forms screen titled by FRM_NAME: the controls (buttons,
' labels, text boxes and grid text columns), the message, master-category, table and report-ID
' constants, and the per-instance working fields. The constructor runs the field initializers
' first and then InitializeComponent, so the school database path and the report lists exist
' before any control is built. Dispose releases the designer's component container and then always
' defers to the base form.
Option Strict Off

Imports GrapeCity.ActiveReports
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCRA040001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws, so the form's window handle is released either way.
        Try
            ' When disposing is False, the call comes from finalization, and managed components
            ' are left alone. The container is only touched when it was actually created.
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
    ''' Being WithEvents, any handler declared with a Handles clause on these fields is attached
    ''' when the field is assigned and moves to the new control if the field is reassigned.
    ''' </summary>
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblComment As System.Windows.Forms.Label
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
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 認定番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 決定文書番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn

    'フォームID
    Private Const FRM_ID As String = "frmSCRA040001"
    ''' <summary>
    ''' Title text kept next to FRM_ID so both identify this screen in one place.
    ''' </summary>
    Private Const FRM_NAME As String = "資格認定通知確認(単位制)"
    'メッセージID（MSG_006 は clsCsvCommon の区分で使用）
    Private Const C_MSG_NO_MSG006 As String = "MSG_006"
    Private Const C_MSG_NO_MSG007 As String = "MSG_007"
    Private Const C_MSG_NO_MSG008 As String = "MSG_008"
    Private Const C_MSG_NO_MSG009 As String = "MSG_009"
    Private Const C_MSG_NO_MSG010 As String = "MSG_010"
    Private Const C_MSG_NO_MSG011 As String = "MSG_011"
    Private Const C_MSG_NO_MSG012 As String = "MSG_012"
    Private Const C_MSG_NO_MSG013 As String = "MSG_013"

#Region "変数宣言"


    'マスタ取得用クラス
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_SCHOOL_SYU As String = "学校種別"
    Private Const C_CATEGORY_SHOTOKU_KAKUNIN As String = "所得確認"
    Private Const C_CATEGORY_KASAN_KUBUN As String = "所得制限・加算の区分"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_NIS_ST As String = "認定可否"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    'DB参照クラス
    Private Const T_JKSDAITYO_BASE As String = "T_JKSDAITYO_BASE"    '資格認定請求台帳（世帯）テーブル
    Private Const T_JKSDAITYO_STATE As String = "T_JKSDAITYO_STATE"  '資格認定請求台帳（状態）テーブル
    Private Const T_JKSDAITYO_KASAN As String = "T_JKSDAITYO_KASAN"            '資格認定請求台帳（加算）テーブル
    Private Const T_JKSDAITYO_DETAIL As String = "T_JKSDAITYO_DETAIL"          '資格認定請求台帳（明細）テーブル
    Private Const T_JKSDAITYO_TEISHI As String = "T_JKSDAITYO_TEISHI"          '資格認定請求台帳（停止）テーブル
    Private Const T_GROUP_INFO As String = "T_GROUP_INFO"             '授産所別情報テーブル
    Private Const T_JKSDAITYO_UNITS As String = "T_JKSDAITYO_UNITS"           '資格認定請求台帳（単位数）テーブル

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string operations on it do not throw
    ''' before a path is assigned.
    ''' </summary>
    Private CsvName As String = ""                  'CSV出力時のファイルパス

    Private strInCsvName As String = ""           'CSV取込時のファイルパス
    '入学支度金用
    Private dstData As DataSet                           '申請情報データセット
    ''' <summary>
    ''' Nothing until assigned; reading Length or indexing before then raises
    ''' NullReferenceException.
    ''' </summary>
    Private drGendoMaster() As DataRow     '限度額取得 

    ''' <summary>
    ''' Declared as a String despite its prefix, and it starts empty.
    ''' </summary>
    Private dtpTuutibi As String = ""

    ''' <summary>
    ''' Has no As clause, so under Option Strict Off it is typed Object. It is evaluated once per
    ''' instance at construction from whatever clsDefine holds at that moment: folder "C:\db" with
    ''' codes "13", "1" and "0001" gives "C:\db\1310001.db". Later changes to clsDefine do not
    ''' update it.
    ''' </summary>
    Private strSchoolFile = IO.Path.Combine(clsDefine._strConfDbFolder, _
                                 String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    '定数
    Private Const C_REPORT_ID_01 As String = "資格認定通知"
    Private Const C_REPORT_ID_02 As String = "資格不認定通知"
    Private Const C_REPORT_ID_03 As String = "支給決定（予定）通知書"

    ''' <summary>
    ''' Report category code shared by the three report IDs above.
    ''' </summary>
    Private Const C_REPORT_KBN As String = "01"

    'タグ設定用
    Private iSinseiNo As Integer = 0
    ''' <summary>
    ''' Nothing assigned to an Integer is 0, so iModifyNo and RowId start at the same 0 as
    ''' iSinseiNo.
    ''' </summary>
    Private iModifyNo As Integer = Nothing
    ''' <summary>
    ''' A String set to Nothing stays Nothing rather than "", so callers must allow for a null
    ''' reference until it is assigned.
    ''' </summary>
    Private strGendogaku As String = Nothing
    Private RowId As Integer = Nothing
    ''' <summary>
    ''' With no As clause, these are Object fields, and calls such as Add are resolved late-bound at
    ''' run time under Option Strict Off. Each form instance gets its own pair of lists.
    ''' </summary>
    Private arReportID = New ArrayList
    Private arReportsParam = New ArrayList

    ''' <summary>
    ''' Starts True for every new instance of the form.
    ''' </summary>
    Private bDispFlg As Boolean = True

#End Region

    ''' <summary>
    ''' Visual Basic runs the field initializers above (the school path and both ArrayLists) before
    ''' this body, so InitializeComponent and anything it triggers can already use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
