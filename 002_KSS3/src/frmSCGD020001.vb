' Declares the designer half of a Windows Forms form: WithEvents buttons, labels, text boxes, a
' date picker, a panel, and a grid whose columns have their own fields. It also holds constants
' and private state fields. Every control field stays Nothing until the constructor runs
' InitializeComponent, so nothing may touch the controls before that call. The display mode, the
' two Long amounts, the report ID and parameter lists, and the school database and CSV output
' paths live in fields that last as long as the form instance. Dispose releases the components
' container before the base form cleans up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any method with a Handles clause for one of them is
    ''' hooked up or unhooked automatically when the field is assigned. Friend access lets other
    ''' code in the same assembly reach the controls directly.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnStore As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents btnSum As System.Windows.Forms.Button
    Friend WithEvents txtCBunSyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblCBunSyoNo As System.Windows.Forms.Label
    Friend WithEvents lblApplyDay As System.Windows.Forms.Label
    Friend WithEvents dtpApplyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents dgvRegister As System.Windows.Forms.DataGridView
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Friend WithEvents lblChgApplySum As System.Windows.Forms.Label
    Friend WithEvents txtPreDecideAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtBalance As System.Windows.Forms.TextBox
    Friend WithEvents lblPreDecideAmount As System.Windows.Forms.Label
    Friend WithEvents lblItem_1 As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtChgApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblChgApplyAmount As System.Windows.Forms.Label
    Friend WithEvents txtChgApplySum As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These are the column fields for dgvRegister. EDIT is the only button column and the rest are
    ''' text columns. APPLY_1 through APPLY_12 form a run of twelve columns of the same type.
    ''' </summary>
    Friend WithEvents EDIT As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CERTIFICATION_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CREDIT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STUDENT_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FEES As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UNITS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PRE_DECIDE_SUM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_SUM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KUBUN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NENKAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents APPLY_12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BIKOU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblModifyKbn As System.Windows.Forms.Label
    Friend WithEvents txtModifyKbn As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' FRM_ID matches the class name exactly. FRM_NAME ends in a trailing space, so any comparison
    ''' or concatenation that uses it keeps that space.
    ''' </summary>
    Private Const FRM_ID As String = "frmSCGD020001"
    Private Const FRM_NAME As String = "変更交付申請 "

    '区分コード
    Private Const C_CATEGORY_COURSE As String = "課程"
    ''' <summary>
    ''' These category values are the literal Japanese labels themselves, so any lookup keyed on
    ''' them must match the text character for character.
    ''' </summary>
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

    '帳票ID
    Private Const C_REPORT_ID_01 As String = "（別添１）変更交付申請書　内訳"
    ''' <summary>
    ''' Both report titles use full-width parentheses, a full-width digit and an ideographic space,
    ''' so any match against them must use those same characters.
    ''' </summary>
    Private Const C_REPORT_ID_02 As String = "（別添２）変更交付申請書　内訳（単位制）"
    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <remarks></remarks>
    Private g_dstData As DataSet
    ''' <summary>
    ''' 個人交付額合計情報格納テーブル
    ''' </summary>
    ''' <remarks></remarks>
    Private g_dtKojinKoufuGokeiInfo As New DataTable

    ''' <summary>
    ''' 表示モード(0：新規,1：修正,9:参照)
    ''' </summary>
    ''' <remarks></remarks>
    Private g_iDispMode As Integer = 0

    ''' <summary>
    ''' 交付決定額
    ''' </summary>
    ''' <remarks></remarks>
    Private g_lPreDecideAmount As Long = 0

    ''' <summary>
    ''' 変更交付申請額
    ''' </summary>
    ''' <remarks></remarks>
    Private g_lChgApplyAmount As Long = 0

    ''' <summary>
    ''' 帳票データセットID
    ''' </summary>
    ''' <remarks></remarks>
    Private g_arReportID As New ArrayList

    ''' <summary>
    ''' 帳票呼び出し時の引数
    ''' </summary>
    ''' <remarks></remarks>
    Private g_arReportsParam As New ArrayList

    ''' <summary>
    ''' ファイル名　学校DBの情報
    ''' </summary>
    ''' <remarks></remarks>
    Private g_strSchoolFile As String = System.IO.Path.Combine(clsDefine._strConfDbFolder, _
        String.Format("{0}{1}{2}.db", clsDefine._strTDFKCode, clsDefine._strSchoolShu, clsDefine._strSchoolCode))

    ''' <summary>
    ''' CSVファイルの保存先
    ''' </summary>
    ''' <remarks></remarks>
    Private g_OutputPath As String = _
    System.IO.Path.Combine(clsDefine._strConfCsvOutFolder, "14_変更交付_学校_県")

    ''' <summary>
    ''' Both names start as Nothing rather than an empty string, so a test for "not chosen yet" must
    ''' check for Nothing. System.IO.Path.Combine throws ArgumentNullException if it receives a
    ''' Nothing argument.
    ''' </summary>
    Private g_strCsvFileName As String = Nothing
    Private g_strCsvFullFileName As String = Nothing

    Private g_iSchoolSerialNo As Integer = 0

    '修正時の申請No
    Private g_iModifyNo As Integer = 0

    '手帳番号控え
    Private g_alCertification As New ArrayList

    ''' <summary>
    ''' InitializeComponent creates the controls and assigns them to their fields, and assigning a
    ''' WithEvents field is what attaches its handlers. Any setup that reads or changes controls
    ''' therefore has to come after this call.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's window handle and child controls are still released.
        Try
            ' disposing is False when this is reached from the finalizer, where other managed
            ' objects must not be touched. components is Nothing if no component was ever created
            ' into it. Both checks are needed to avoid finalizer-time access and a
            ' NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same flag lets the base Form cleanup tell an explicit Dispose call apart
            ' from finalization.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
