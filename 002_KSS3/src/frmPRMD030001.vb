Imports KSS3.Common
Imports System.Data.SQLite
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

''' <summary>
''' 支給再開選択画面処理クラス
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

    ' 当フォームのID、名称宣言
    Const FRM_NAME = "支給再開登録"

    ''' <summary>
    ''' Each category constant holds exact Japanese label text, so changing even one character
    ''' changes the value that every use of the constant compares or passes on.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_HENKOU_TODOKE As String = "変更届"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

    ''' <summary>
    ''' Both report constants are Japanese report names used directly as report identifiers, like
    ''' the values the report ID list below can hold.
    ''' </summary>
    Private Const C_REPORT_ID_SHIKYUU_SAIKAI_ICHIRAN As String = "支給再開者一覧"
    Private Const C_REPORT_ID_SHIKYUU_SAIKAI_TSUUCHI As String = "支給再開通知"

    Private g_dstData As DataSet        'データ表示用データセット
    Private g_dstCopy As DataSet        'データコピー用データセット
    ''' <summary>
    ''' The display mode is reset to enDispMode.eDefault for every new form instance, so a reopened
    ''' form never inherits the previous mode.
    ''' </summary>
    Private g_intDispMode As Integer = enDispMode.eDefault
    ''' <summary>
    ''' The field holds an array of rows rather than a table, so it stays Nothing until it is
    ''' assigned and must be checked before it is indexed or counted.
    ''' </summary>
    Private g_drGendoMaster As DataRow()
    ''' <summary>
    ''' Field initializers run on every construction, before InitializeComponent, so these paths are
    ''' read again for each new form.
    ''' </summary>
    Private g_strSchoolFile As String = clsCommon.getSchoolFilePath
    ''' <summary>
    ''' The master file path is read at construction in the same way as the school file path, so a
    ''' changed setting takes effect only for forms created afterwards.
    ''' </summary>
    Private g_strMasterFile As String = clsCommon.getMasterFilePath
    ''' <summary>
    ''' CSV import looks in the 05_変更 subfolder under the configured CSV input folder.
    ''' </summary>
    Private g_strCsvInputPath As String = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")
    ''' <summary>
    ''' This field starts as Nothing while the chosen file name below starts as an empty string. In
    ''' VB a test written as = "" is True for both, but Is Nothing is True only for this field.
    ''' </summary>
    Private g_strCSVFullFileName As String = Nothing
    Private g_strInCsvName As String = ""   'CSV取込時に選択したファイル名
    ''' <summary>
    ''' The serial number and the update number both start at 0 on each new form instance, so
    ''' neither carries over between openings of the screen.
    ''' </summary>
    Private g_intStateSerialNo As Integer = 0 '更新時最新シリアルNO
    Private g_intModifyNo As Integer = 0    '排他用更新番号

    '他画面からの引継ぎ項目
    Private g_strGendogaku        As String = Nothing  '限度額
    ''' <summary>
    ''' The flag is a string, so it must be compared with "0" rather than the integer 0.
    ''' </summary>
    Private g_strCreditFlag As String = "0" '単位制フラグ

    '支払調書発行対象者一覧
    Private g_alReportID As ArrayList = New ArrayList()  '帳票ID一覧
    ''' <summary>
    ''' Both lists are created empty at construction and hold untyped Object elements, so every read
    ''' needs a cast.
    ''' </summary>
    Private g_alReportsParam As ArrayList = New ArrayList()  'パラメーター設定

    ''' <summary>
    ''' Controls are Nothing until InitializeComponent runs, so no code in New may touch them before
    ''' this call.
    ''' </summary>
    Public Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' MyBase.Dispose sits in Finally so the base form is released even if disposing the
        ' components throws.
        Try
            ' components stays Nothing when the designer adds no non-control components, so it
            ' must be checked before disposing.
            If disposing AndAlso components IsNot Nothing Then
                ' The components container holds only non-control components; controls added to
                ' Me.Controls are released by the base form's Dispose instead.
                components.Dispose()
            End If
        Finally
            ' The disposing flag is passed through unchanged, so a finalizer call (False) skips
            ' the managed cleanup above but still reaches the base form.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtCBunSyoNoOk = New System.Windows.Forms.TextBox()
        Me.dtpNoticeDay = New System.Windows.Forms.DateTimePicker()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoOk = New System.Windows.Forms.Label()
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.lblTDFKName = New System.Windows.Forms.Label()
        Me.lblComment2 = New System.Windows.Forms.Label()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtCBunSyoNoOk
        '
        Me.txtCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoOk.Location = New System.Drawing.Point(88, 169)
        Me.txtCBunSyoNoOk.MaxLength = 20
        Me.txtCBunSyoNoOk.Name = "txtCBunSyoNoOk"
        Me.txtCBunSyoNoOk.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoOk.TabIndex = 7
        '
        'dtpNoticeDay
        '
        Me.dtpNoticeDay.Location = New System.Drawing.Point(337, 169)
        Me.dtpNoticeDay.Name = "dtpNoticeDay"
        Me.dtpNoticeDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpNoticeDay.TabIndex = 8
        '
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblNoticeDay.Location = New System.Drawing.Point(290, 172)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(41, 12)
        Me.lblNoticeDay.TabIndex = 15
        Me.lblNoticeDay.Text = "通知日"
        '
        'lblCBunSyoNoOk
        '
        Me.lblCBunSyoNoOk.AutoSize = True
        Me.lblCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoOk.Location = New System.Drawing.Point(29, 172)
        Me.lblCBunSyoNoOk.Name = "lblCBunSyoNoOk"
        Me.lblCBunSyoNoOk.Size = New System.Drawing.Size(53, 12)
        Me.lblCBunSyoNoOk.TabIndex = 14
        Me.lblCBunSyoNoOk.Text = "文書番号"
        '
        'dgvList
        '
        Me.dgvList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvList.Location = New System.Drawing.Point(20, 194)
        Me.dgvList.Name = "dgvList"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvList.RowHeadersVisible = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.White
        Me.dgvList.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(943, 496)
        Me.dgvList.TabIndex = 16
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(770, 21)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(870, 21)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(673, 21)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 1
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCsvIn.Location = New System.Drawing.Point(575, 21)
        Me.btnCsvIn.Name = "btnCsvIn"
        Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvIn.TabIndex = 0
        Me.btnCsvIn.Text = "CSV取込み"
        Me.btnCsvIn.UseVisualStyleBackColor = True
        '
        'lblTDFKName
        '
        Me.lblTDFKName.AutoSize = True
        Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFKName.Location = New System.Drawing.Point(26, 62)
        Me.lblTDFKName.Name = "lblTDFKName"
        Me.lblTDFKName.Size = New System.Drawing.Size(146, 19)
        Me.lblTDFKName.TabIndex = 10
        Me.lblTDFKName.Text = "都道府県名 ："
        '
        'lblComment2
        '
        Me.lblComment2.AutoSize = True
        Me.lblComment2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment2.Location = New System.Drawing.Point(43, 142)
        Me.lblComment2.Name = "lblComment2"
        Me.lblComment2.Size = New System.Drawing.Size(617, 12)
        Me.lblComment2.TabIndex = 13
        Me.lblComment2.Text = "・帳票ファイルを出力したい場合は必ず、確定後に表示される「ファイル出力」ボタンをクリックしてください。"
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(26, 87)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 11
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(26, 113)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 12
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnFileOut.Location = New System.Drawing.Point(870, 62)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 6
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(15, 21)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(199, 29)
        Me.lblTitle.TabIndex = 9
        Me.lblTitle.Text = "支給再開登録"
        '
        'Column1
        '
        Me.Column1.HeaderText = "登録番号"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "申請区分"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 80
        '
        'Column3
        '
        Me.Column3.HeaderText = "ステータス"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "生徒氏名"
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.HeaderText = "学校種・課程等"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 200
        '
        'Column6
        '
        Me.Column6.HeaderText = "単位制"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 50
        '
        'Column7
        '
        Me.Column7.HeaderText = "再開年月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        'Column8
        '
        Me.Column8.HeaderText = "備考"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 350
        '
        'frmPRMD030001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.txtCBunSyoNoOk)
        Me.Controls.Add(Me.dtpNoticeDay)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.lblCBunSyoNoOk)
        Me.Controls.Add(Me.dgvList)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.lblComment2)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "frmPRMD030001"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents is needed for any Handles clause on these controls to bind.
    ''' </summary>
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    ''' <summary>
    ''' Row height is fixed at 21 and row headers are hidden, so the grid's first visible column is
    ''' Column1.
    ''' </summary>
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents lblComment2 As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' Grid column indices 0 to 7 follow the AddRange order, so reordering these columns shifts
    ''' every index-based cell access.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
