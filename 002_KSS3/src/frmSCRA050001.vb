' Declares the designer side of the income status notification form: its controls, among them the
' register grid dgvRegister with its columns and the buttons for search, store, restore, CSV
' import and export, print and delete, plus the constants and fields the form's logic shares. The
' fields hold two DataSets, an array of limit-master rows, a display mode, the school database
' path, CSV paths and report parameter lists. The path fields are set by initializers, so they are
' built once per form from whatever clsDefine holds then, before InitializeComponent runs. For
' example, a folder of C:\conf with codes 13, 1 and 001 gives C:\conf\131001.db.
Imports System.Data.SQLite

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dtpCertificateDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCertificationId As System.Windows.Forms.TextBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    ''' <summary>
    ''' Its columns are declared from CHECK_BOX to Column12; the order of these declarations does
    ''' not set the display order, which comes from how InitializeComponent adds the columns.
    ''' </summary>
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbCertificateStatus As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents row4 As System.Windows.Forms.Label
    Friend WithEvents row2 As System.Windows.Forms.Label
    Friend WithEvents row1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnCsvOut As System.Windows.Forms.Button
    Friend WithEvents row3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents CHECK_BOX As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 登録番号 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 基準額 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn

#Region "定数定義"
    ''' <summary>
    ''' FRM_ID repeats the class name as text, so renaming the class leaves this value unchanged.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCRA050001"
    Private Const FRM_NAME As String = "収入状況届出"

    ''' <summary>
    ''' These literal Japanese labels name categories for course, income confirmation, status,
    ''' credit-system flag and people not applying; editing one changes the key text itself.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_INCOME As String = "所得確認"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"
    Private Const C_CATEGORY_SHINSEI_SHINAI_HITO As String = "申請しない人（希望しない人）"

    ''' <summary>
    ''' The four report IDs come in two pairs: 01 and 02 are the applicant list in its normal and
    ''' credit-system forms, and 03 and 04 are the income notification list in the same two forms.
    ''' </summary>
    Private Const C_REPORT_ID_01 As String = "認定申請者一覧"           '帳票ID（状態：通常）
    Private Const C_REPORT_ID_02 As String = "認定申請者一覧（単位制）"  '帳票ID（状態：単位制）
    Private Const C_REPORT_ID_03 As String = "収入状況届出者一覧"        '帳票ID（状態：通常）
    Private Const C_REPORT_ID_04 As String = "収入状況届出者一覧（単位制）" '帳票ID（状態：単位制）

    ''' <summary>
    ''' Kept as the text "01" rather than a number, so the leading zero survives.
    ''' </summary>
    Private Const C_REPORT_KBN As String = "01"

    ''' <summary>
    ''' 表示モード（g_intDispMode：0 は処理無し）
    ''' </summary>
    Private Enum C_DispMode As Integer
        ''' <summary>
        ''' Values start at 1, so 0 in g_intDispMode can mean no processing without an enum member;
        ''' that field is declared Integer, so it can also hold values outside this enum.
        ''' </summary>
        INS = 1         '検索中（検索条件で絞り込む）
        UPD = 2         '更新中（登録した申請Noで検索）
        [MOD] = 3       'データ作成中（申請Noを使わず検索）
        [NEW] = 4       '復元（ワークテーブル参照）
        MOD_SUP = 5     'CSV取込中（認定番号の一覧で検索）
    End Enum
#End Region

#Region "変数定義"
    Private g_dstData As DataSet        'データセット
    Private g_dstCopy As DataSet        '初期値データセット

    ''' <summary>
    ''' This is a plain array, so it is Nothing until assigned and its length is fixed once set.
    ''' </summary>
    Private g_drGendoMaster() As DataRow     '制限額マスタデータローの配列

    'データ表示モード
    '0:データ無し（空のデータテーブル）
    '1:データ有り（一括更新モード）
    '2:データ有り（個別更新モード）
    Private g_intDispMode As Integer = 0

    '学校のファイル名
    Private g_strSchoolFile As String = clsDefine._strConfDbFolder & "\" & String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode)

    'CSV出力先パス
    Private g_strOutputPath As String = clsDefine._strConfCsvOutFolder & "\03_収入状況届出申請"
    '出力元データベースファイル名
    Private g_strCSVFileName As String = Nothing
    '出力先CSVファイル名（フルパス）
    Private g_strCSVFullFileName As String = Nothing

    '画面変数領域
    Private g_intSinseiNo As Integer = 0    '申請者ID
    Private g_intModifyNo As Integer = 0    '申請者ID

    ' 帳票パラメタ配列
    Private g_arReportID As New ArrayList
    ''' <summary>
    ''' Both lists are untyped ArrayLists created empty with the form, so their items come back as
    ''' Object and must be cast.
    ''' </summary>
    Private g_arReportsParam As New ArrayList
#End Region

    ''' <summary>
    ''' By the time InitializeComponent builds the controls declared above, the field initializers,
    ''' including the path fields, have already run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' components stays Nothing when the designer registered no components; on a finalizer
            ' call, where disposing is False, only the base class cleans up.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
