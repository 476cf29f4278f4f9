Option Strict On

Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

#Region "メンバー"
    ''' <summary>
    ''' フォームID
    ''' </summary>
    Private Const FRM_ID As String = "frmPRMD020001"

    ''' <summary>
    ''' フォーム名称
    ''' </summary>
    Private Const FRM_NAME As String = "支給停止登録"

    ''' <summary>
    ''' 消滅理由
    ''' </summary>
    Const C_CATEGORY_SYOUMETSU_RIYUU As String = "消滅理由"

    ''' <summary>
    ''' データを保持するDataSet
    ''' </summary>
    Dim g_dstData As DataSet
    ''' <summary>
    ''' データのコピーを保持します
    ''' </summary>
    Dim g_dstCopy As DataSet
    '画面モード
    Dim g_intDispMode As Integer = enDispMode.eDefault
    '限度額マスタデータ
    Dim g_drGendoMaster As DataRow()

    '学校ファイル
    Dim g_strSchoolFile As String = clsCommon.getSchoolFilePath
    'マスタファイル
    Dim g_strMasterFile As String = clsCommon.getMasterFilePath
    'CSV入力場所
    Dim g_strCsvInputPath As String = IO.Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")

    '****************************  グローバル変数の宣言  ****************************

    Dim g_strCSVFullFileName As String = Nothing


    ''' <summary>
    ''' Starts as an empty string, while g_strCSVFullFileName above starts as Nothing, so code that
    ''' tests these two fields before assignment must allow for the different starting values.
    ''' </summary>
    Dim g_strInCsvName As String = ""
    ''' <summary>
    ''' These are instance fields, not Shared, so both counters start again at 0 for each new form
    ''' instance.
    ''' </summary>
    Dim g_intStateSerialNo As Integer = 0
    Dim g_intModifyNo As Integer = 0

    ''' <summary>
    ''' 限度額マスタで使用する区分
    ''' </summary>
    Dim g_strGendogaku As String = Nothing

    ''' <summary>
    ''' 単位制数保持用
    ''' </summary>
    Dim g_strCreditFlag As String = "0"

    ''' <summary>
    ''' ReportId 保持用
    ''' </summary>
    Private g_alReportID As New ArrayList

    ''' <summary>
    ''' Reportパラメータ保持用
    ''' </summary>
    Private g_alReportsParam As New ArrayList

#End Region

    ''' <summary>
    ''' Field initializers such as the school, master and CSV paths run before this body, so they
    ''' execute before InitializeComponent and must not touch any control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even when disposing the components container
        ' throws.
        Try
            ' When disposing is False the call comes from the finalizer, and managed objects must
            ' not be touched then.
            If disposing AndAlso components IsNot Nothing Then
                ' Only components held in the designer's container are released here; the controls
                ' added through Controls.Add are released by the base Form's Dispose below.
                components.Dispose()
            End If
        Finally
            ' Form disposal releases the window handle and disposes every child control in
            ' Controls, including the grid and its columns.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.dtpNoticeDay = New System.Windows.Forms.DateTimePicker()
        Me.txtCBunSyoNoOk = New System.Windows.Forms.TextBox()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoOk = New System.Windows.Forms.Label()
        Me.dgvList = New System.Windows.Forms.DataGridView()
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
        Me.lblTitle.Text = "支給停止登録"
        '
        'dtpNoticeDay
        '
        Me.dtpNoticeDay.Location = New System.Drawing.Point(337, 169)
        Me.dtpNoticeDay.Name = "dtpNoticeDay"
        Me.dtpNoticeDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpNoticeDay.TabIndex = 8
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
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvList.Location = New System.Drawing.Point(20, 194)
        Me.dgvList.Name = "dgvList"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvList.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        Me.dgvList.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(943, 496)
        Me.dgvList.TabIndex = 16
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
        Me.Column7.HeaderText = "停止年月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        'Column8
        '
        Me.Column8.HeaderText = "備考"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 350
        '
        'frmPRMD020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.dtpNoticeDay)
        Me.Controls.Add(Me.txtCBunSyoNoOk)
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
        Me.Name = "frmPRMD020001"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Event handlers bound with Handles attach through these WithEvents fields, so renaming or
    ''' reassigning a field changes which handlers fire.
    ''' </summary>
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    ''' <summary>
    ''' TabIndex 0 makes this button the first tab stop, followed by btnDisp, btnDecide and
    ''' btnClose, then btnFileOut at 6, the document number box at 7 and the notice date picker at
    ''' 8.
    ''' </summary>
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents lblComment2 As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    ''' <summary>
    ''' No Format or Value is set, so the picker uses the default long date format of the current
    ''' culture and starts at the date the control is created.
    ''' </summary>
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' The box's MaxLength of 20 only limits what the user types; text assigned from code is not
    ''' cut to 20 characters.
    ''' </summary>
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    ''' <summary>
    ''' Anchored on all four sides, the grid grows with the form; header cells wrap and auto-size
    ''' their height, and the default selection colours equal the normal colours, so selected data
    ''' cells are not highlighted.
    ''' </summary>
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' The grid shows these columns in the order they are passed to Columns.AddRange, and the
    ''' headers come from HeaderText, not from these names.
    ''' </summary>
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Column3 and Column4 set no Width and keep the default of 100, so the eight widths sum to
    ''' 150+80+100+100+200+50+80+350 = 1110 pixels, wider than the grid's 943, and a horizontal
    ''' scroll bar appears.
    ''' </summary>
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
