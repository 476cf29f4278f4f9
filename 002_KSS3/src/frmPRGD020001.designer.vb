Partial Class frmPRGD020001
  Inherits System.Windows.Forms.Form

  'NOTE: 以下のプロシージャは Windows フォーム デザイナーで必要です。
  'Windows フォーム デザイナーを使用して変更できます。  
  'コード エディターを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.lblTDFKName = New System.Windows.Forms.Label()
    Me.lblSystemTitle = New System.Windows.Forms.Label()
    Me.lblSchool = New System.Windows.Forms.Label()
    Me.lblTargetYear = New System.Windows.Forms.Label()
    Me.btnDecide = New System.Windows.Forms.Button()
    Me.btnDisp = New System.Windows.Forms.Button()
    Me.btnCsvIn = New System.Windows.Forms.Button()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.btnFileOut = New System.Windows.Forms.Button()
    Me.dtpNotifyDay = New System.Windows.Forms.DateTimePicker()
    Me.lblApplyDay = New System.Windows.Forms.Label()
    Me.txtDBunsyoNo = New System.Windows.Forms.TextBox()
    Me.lblDBunsyoNo = New System.Windows.Forms.Label()
    Me.dtpDecideDay = New System.Windows.Forms.DateTimePicker()
    Me.lblDecideDay = New System.Windows.Forms.Label()
    Me.dgvCsvIn = New System.Windows.Forms.DataGridView()
    Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.pnlKanendo = New System.Windows.Forms.Panel()
    Me.txtBikou = New System.Windows.Forms.TextBox()
    Me.lblBikou = New System.Windows.Forms.Label()
    Me.txtKanendoSum = New System.Windows.Forms.TextBox()
    Me.lblKanendoSum = New System.Windows.Forms.Label()
    Me.txtChgApplyAmount = New System.Windows.Forms.TextBox()
    Me.lblChgApplyAmount = New System.Windows.Forms.Label()
    Me.lblBalance = New System.Windows.Forms.Label()
    Me.txtChgApplySum = New System.Windows.Forms.TextBox()
    Me.lblChgApplySum = New System.Windows.Forms.Label()
    Me.txtPreDecideAmount = New System.Windows.Forms.TextBox()
    Me.txtBalance = New System.Windows.Forms.TextBox()
    Me.lblPreDecideAmount = New System.Windows.Forms.Label()
    Me.lblStudentNum = New System.Windows.Forms.Label()
    Me.txtStudentNum = New System.Windows.Forms.TextBox()
    CType(Me.dgvCsvIn, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlKanendo.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblTDFKName
    '
    Me.lblTDFKName.AutoSize = True
    Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblTDFKName.Location = New System.Drawing.Point(25, 65)
    Me.lblTDFKName.Name = "lblTDFKName"
    Me.lblTDFKName.Size = New System.Drawing.Size(198, 19)
    Me.lblTDFKName.TabIndex = 180
    Me.lblTDFKName.Text = "都道府県名：東京都"
    '
    'lblSystemTitle
    '
    Me.lblSystemTitle.AutoSize = True
    Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblSystemTitle.Location = New System.Drawing.Point(20, 22)
    Me.lblSystemTitle.Name = "lblSystemTitle"
    Me.lblSystemTitle.Size = New System.Drawing.Size(261, 29)
    Me.lblSystemTitle.TabIndex = 168
    Me.lblSystemTitle.Text = "変更交付申請確認"
    '
    'lblSchool
    '
    Me.lblSchool.AutoSize = True
    Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblSchool.Location = New System.Drawing.Point(25, 116)
    Me.lblSchool.Name = "lblSchool"
    Me.lblSchool.Size = New System.Drawing.Size(332, 21)
    Me.lblSchool.TabIndex = 169
    Me.lblSchool.Text = "学校名称：　○×特別支援学校"
    '
    'lblTargetYear
    '
    Me.lblTargetYear.AutoSize = True
    Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblTargetYear.Location = New System.Drawing.Point(25, 91)
    Me.lblTargetYear.Name = "lblTargetYear"
    Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
    Me.lblTargetYear.TabIndex = 173
    Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
    '
    'btnDecide
    '
    Me.btnDecide.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.btnDecide.Location = New System.Drawing.Point(766, 19)
    Me.btnDecide.Name = "btnDecide"
    Me.btnDecide.Size = New System.Drawing.Size(90, 35)
    Me.btnDecide.TabIndex = 2
    Me.btnDecide.Text = "確定"
    Me.btnDecide.UseVisualStyleBackColor = True
    '
    'btnDisp
    '
    Me.btnDisp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.btnDisp.Location = New System.Drawing.Point(666, 19)
    Me.btnDisp.Name = "btnDisp"
    Me.btnDisp.Size = New System.Drawing.Size(90, 35)
    Me.btnDisp.TabIndex = 1
    Me.btnDisp.Text = "表示"
    Me.btnDisp.UseVisualStyleBackColor = True
    '
    'btnCsvIn
    '
    Me.btnCsvIn.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.btnCsvIn.Location = New System.Drawing.Point(566, 19)
    Me.btnCsvIn.Name = "btnCsvIn"
    Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
    Me.btnCsvIn.TabIndex = 0
    Me.btnCsvIn.Text = "申請取込"
    Me.btnCsvIn.UseVisualStyleBackColor = True
    '
    'btnClose
    '
    Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.btnClose.Location = New System.Drawing.Point(866, 19)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(90, 35)
    Me.btnClose.TabIndex = 3
    Me.btnClose.Text = "閉じる"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'btnFileOut
    '
    Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.btnFileOut.Location = New System.Drawing.Point(866, 67)
    Me.btnFileOut.Name = "btnFileOut"
    Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
    Me.btnFileOut.TabIndex = 4
    Me.btnFileOut.Text = "ファイル出力"
    Me.btnFileOut.UseVisualStyleBackColor = True
    '
    'dtpNotifyDay
    '
    Me.dtpNotifyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.dtpNotifyDay.Location = New System.Drawing.Point(511, 154)
    Me.dtpNotifyDay.Name = "dtpNotifyDay"
    Me.dtpNotifyDay.Size = New System.Drawing.Size(125, 19)
    Me.dtpNotifyDay.TabIndex = 7
    '
    'lblApplyDay
    '
    Me.lblApplyDay.AutoSize = True
    Me.lblApplyDay.Location = New System.Drawing.Point(464, 157)
    Me.lblApplyDay.Name = "lblApplyDay"
    Me.lblApplyDay.Size = New System.Drawing.Size(41, 12)
    Me.lblApplyDay.TabIndex = 190
    Me.lblApplyDay.Text = "通知日"
    '
    'txtDBunsyoNo
    '
    Me.txtDBunsyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtDBunsyoNo.Location = New System.Drawing.Point(109, 153)
    Me.txtDBunsyoNo.MaxLength = 20
    Me.txtDBunsyoNo.Name = "txtDBunsyoNo"
    Me.txtDBunsyoNo.Size = New System.Drawing.Size(160, 19)
    Me.txtDBunsyoNo.TabIndex = 5
    '
    'lblDBunsyoNo
    '
    Me.lblDBunsyoNo.AutoSize = True
    Me.lblDBunsyoNo.Location = New System.Drawing.Point(27, 156)
    Me.lblDBunsyoNo.Name = "lblDBunsyoNo"
    Me.lblDBunsyoNo.Size = New System.Drawing.Size(77, 12)
    Me.lblDBunsyoNo.TabIndex = 189
    Me.lblDBunsyoNo.Text = "決定文書番号"
    '
    'dtpDecideDay
    '
    Me.dtpDecideDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.dtpDecideDay.Location = New System.Drawing.Point(329, 153)
    Me.dtpDecideDay.Name = "dtpDecideDay"
    Me.dtpDecideDay.Size = New System.Drawing.Size(125, 19)
    Me.dtpDecideDay.TabIndex = 6
    '
    'lblDecideDay
    '
    Me.lblDecideDay.AutoSize = True
    Me.lblDecideDay.Location = New System.Drawing.Point(282, 156)
    Me.lblDecideDay.Name = "lblDecideDay"
    Me.lblDecideDay.Size = New System.Drawing.Size(41, 12)
    Me.lblDecideDay.TabIndex = 188
    Me.lblDecideDay.Text = "決定日"
    '
    'dgvCsvIn
    '
    Me.dgvCsvIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgvCsvIn.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
    DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.dgvCsvIn.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
    Me.dgvCsvIn.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvCsvIn.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column18, Me.Column3, Me.Column1, Me.Column5, Me.Column2, Me.Column4, Me.Column6})
    DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dgvCsvIn.DefaultCellStyle = DataGridViewCellStyle2
    Me.dgvCsvIn.Location = New System.Drawing.Point(28, 185)
    Me.dgvCsvIn.Name = "dgvCsvIn"
    DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.dgvCsvIn.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
    Me.dgvCsvIn.RowHeadersVisible = False
    DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
    Me.dgvCsvIn.RowsDefaultCellStyle = DataGridViewCellStyle7
    Me.dgvCsvIn.RowTemplate.Height = 21
    Me.dgvCsvIn.Size = New System.Drawing.Size(738, 57)
    Me.dgvCsvIn.TabIndex = 8
    '
    'Column18
    '
    Me.Column18.HeaderText = ""
    Me.Column18.Name = "Column18"
    Me.Column18.ReadOnly = True
    Me.Column18.Width = 20
    '
    'Column3
    '
    DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
    Me.Column3.HeaderText = "ステータス"
    Me.Column3.Name = "Column3"
    '
    'Column1
    '
    DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle4.Format = "\\#,0;\\-#,0"
    Me.Column1.DefaultCellStyle = DataGridViewCellStyle4
    Me.Column1.HeaderText = "既交付決定額"
    Me.Column1.Name = "Column1"
    Me.Column1.Width = 115
    '
    'Column5
    '
    DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle5.Format = "\\#,0;\\-#,0"
    Me.Column5.DefaultCellStyle = DataGridViewCellStyle5
    Me.Column5.HeaderText = "変更交付申請額"
    Me.Column5.Name = "Column5"
    Me.Column5.Width = 115
    '
    'Column2
    '
    DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle10.Format = "\\#,0;\\-#,0"
    Me.Column2.DefaultCellStyle = DataGridViewCellStyle10
    Me.Column2.HeaderText = "過年度支給"
    Me.Column2.Name = "Column2"
    Me.Column2.Width = 115
    '
    'Column4
    '
    DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle8.Format = "\\#,0;\\-#,0"
    Me.Column4.DefaultCellStyle = DataGridViewCellStyle8
    Me.Column4.HeaderText = "変更交付申請額(合計)"
    Me.Column4.Name = "Column4"
    Me.Column4.Width = 145
    '
    'Column6
    '
    DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
    DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    DataGridViewCellStyle9.Format = "\\#,0;\\-#,0"
    Me.Column6.DefaultCellStyle = DataGridViewCellStyle9
    Me.Column6.HeaderText = "差額"
    Me.Column6.Name = "Column6"
    '
    'pnlKanendo
    '
    Me.pnlKanendo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.pnlKanendo.Controls.Add(Me.txtBikou)
    Me.pnlKanendo.Controls.Add(Me.lblBikou)
    Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
    Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
    Me.pnlKanendo.Controls.Add(Me.txtChgApplyAmount)
    Me.pnlKanendo.Controls.Add(Me.lblChgApplyAmount)
    Me.pnlKanendo.Controls.Add(Me.lblBalance)
    Me.pnlKanendo.Controls.Add(Me.txtChgApplySum)
    Me.pnlKanendo.Controls.Add(Me.lblChgApplySum)
    Me.pnlKanendo.Controls.Add(Me.txtPreDecideAmount)
    Me.pnlKanendo.Controls.Add(Me.txtBalance)
    Me.pnlKanendo.Controls.Add(Me.lblPreDecideAmount)
    Me.pnlKanendo.Controls.Add(Me.lblStudentNum)
    Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
    Me.pnlKanendo.Location = New System.Drawing.Point(28, 259)
    Me.pnlKanendo.Name = "pnlKanendo"
    Me.pnlKanendo.Size = New System.Drawing.Size(932, 146)
    Me.pnlKanendo.TabIndex = 191
    '
    'txtBikou
    '
    Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtBikou.Cursor = System.Windows.Forms.Cursors.Default
    Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtBikou.Location = New System.Drawing.Point(86, 88)
    Me.txtBikou.MaxLength = 1000
    Me.txtBikou.Multiline = True
    Me.txtBikou.Name = "txtBikou"
    Me.txtBikou.Size = New System.Drawing.Size(780, 41)
    Me.txtBikou.TabIndex = 10
    '
    'lblBikou
    '
    Me.lblBikou.AutoSize = True
    Me.lblBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblBikou.Location = New System.Drawing.Point(34, 88)
    Me.lblBikou.Name = "lblBikou"
    Me.lblBikou.Size = New System.Drawing.Size(29, 12)
    Me.lblBikou.TabIndex = 29
    Me.lblBikou.Text = "備考"
    '
    'txtKanendoSum
    '
    Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Window
    Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtKanendoSum.Location = New System.Drawing.Point(573, 60)
    Me.txtKanendoSum.MaxLength = 10
    Me.txtKanendoSum.Name = "txtKanendoSum"
    Me.txtKanendoSum.Size = New System.Drawing.Size(107, 19)
    Me.txtKanendoSum.TabIndex = 9
    Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblKanendoSum
    '
    Me.lblKanendoSum.AutoSize = True
    Me.lblKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblKanendoSum.Location = New System.Drawing.Point(494, 63)
    Me.lblKanendoSum.Name = "lblKanendoSum"
    Me.lblKanendoSum.Size = New System.Drawing.Size(65, 12)
    Me.lblKanendoSum.TabIndex = 110
    Me.lblKanendoSum.Text = "過年度支給"
    Me.lblKanendoSum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'txtChgApplyAmount
    '
    Me.txtChgApplyAmount.BackColor = System.Drawing.SystemColors.Control
    Me.txtChgApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtChgApplyAmount.Location = New System.Drawing.Point(573, 35)
    Me.txtChgApplyAmount.Name = "txtChgApplyAmount"
    Me.txtChgApplyAmount.ReadOnly = True
    Me.txtChgApplyAmount.Size = New System.Drawing.Size(107, 19)
    Me.txtChgApplyAmount.TabIndex = 109
    Me.txtChgApplyAmount.TabStop = False
    Me.txtChgApplyAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblChgApplyAmount
    '
    Me.lblChgApplyAmount.AutoSize = True
    Me.lblChgApplyAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblChgApplyAmount.Location = New System.Drawing.Point(466, 38)
    Me.lblChgApplyAmount.Name = "lblChgApplyAmount"
    Me.lblChgApplyAmount.Size = New System.Drawing.Size(89, 12)
    Me.lblChgApplyAmount.TabIndex = 108
    Me.lblChgApplyAmount.Text = "変更交付申請額"
    Me.lblChgApplyAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblBalance
    '
    Me.lblBalance.AutoSize = True
    Me.lblBalance.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblBalance.Location = New System.Drawing.Point(721, 13)
    Me.lblBalance.Name = "lblBalance"
    Me.lblBalance.Size = New System.Drawing.Size(29, 12)
    Me.lblBalance.TabIndex = 6
    Me.lblBalance.Text = "差額"
    Me.lblBalance.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'txtChgApplySum
    '
    Me.txtChgApplySum.BackColor = System.Drawing.SystemColors.Control
    Me.txtChgApplySum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtChgApplySum.Location = New System.Drawing.Point(573, 10)
    Me.txtChgApplySum.Name = "txtChgApplySum"
    Me.txtChgApplySum.ReadOnly = True
    Me.txtChgApplySum.Size = New System.Drawing.Size(107, 19)
    Me.txtChgApplySum.TabIndex = 104
    Me.txtChgApplySum.TabStop = False
    Me.txtChgApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblChgApplySum
    '
    Me.lblChgApplySum.AutoSize = True
    Me.lblChgApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblChgApplySum.Location = New System.Drawing.Point(435, 14)
    Me.lblChgApplySum.Name = "lblChgApplySum"
    Me.lblChgApplySum.Size = New System.Drawing.Size(121, 12)
    Me.lblChgApplySum.TabIndex = 4
    Me.lblChgApplySum.Text = "変更交付申請額(合計)"
    Me.lblChgApplySum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'txtPreDecideAmount
    '
    Me.txtPreDecideAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtPreDecideAmount.Location = New System.Drawing.Point(282, 10)
    Me.txtPreDecideAmount.Name = "txtPreDecideAmount"
    Me.txtPreDecideAmount.ReadOnly = True
    Me.txtPreDecideAmount.Size = New System.Drawing.Size(107, 19)
    Me.txtPreDecideAmount.TabIndex = 101
    Me.txtPreDecideAmount.TabStop = False
    Me.txtPreDecideAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtBalance
    '
    Me.txtBalance.BackColor = System.Drawing.SystemColors.Control
    Me.txtBalance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtBalance.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.txtBalance.Location = New System.Drawing.Point(758, 10)
    Me.txtBalance.MaxLength = 20
    Me.txtBalance.Name = "txtBalance"
    Me.txtBalance.ReadOnly = True
    Me.txtBalance.Size = New System.Drawing.Size(107, 19)
    Me.txtBalance.TabIndex = 105
    Me.txtBalance.TabStop = False
    Me.txtBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblPreDecideAmount
    '
    Me.lblPreDecideAmount.AutoSize = True
    Me.lblPreDecideAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblPreDecideAmount.Location = New System.Drawing.Point(189, 13)
    Me.lblPreDecideAmount.Name = "lblPreDecideAmount"
    Me.lblPreDecideAmount.Size = New System.Drawing.Size(77, 12)
    Me.lblPreDecideAmount.TabIndex = 2
    Me.lblPreDecideAmount.Text = "既交付決定額"
    Me.lblPreDecideAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblStudentNum
    '
    Me.lblStudentNum.AutoSize = True
    Me.lblStudentNum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.lblStudentNum.Location = New System.Drawing.Point(34, 13)
    Me.lblStudentNum.Name = "lblStudentNum"
    Me.lblStudentNum.Size = New System.Drawing.Size(41, 12)
    Me.lblStudentNum.TabIndex = 0
    Me.lblStudentNum.Text = "生徒数"
    Me.lblStudentNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'txtStudentNum
    '
    Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.txtStudentNum.Location = New System.Drawing.Point(86, 10)
    Me.txtStudentNum.Name = "txtStudentNum"
    Me.txtStudentNum.ReadOnly = True
    Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
    Me.txtStudentNum.TabIndex = 107
    Me.txtStudentNum.TabStop = False
    Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'frmPRGD020001
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(984, 712)
    Me.Controls.Add(Me.pnlKanendo)
    Me.Controls.Add(Me.dtpNotifyDay)
    Me.Controls.Add(Me.lblApplyDay)
    Me.Controls.Add(Me.txtDBunsyoNo)
    Me.Controls.Add(Me.lblDBunsyoNo)
    Me.Controls.Add(Me.dtpDecideDay)
    Me.Controls.Add(Me.lblDecideDay)
    Me.Controls.Add(Me.dgvCsvIn)
    Me.Controls.Add(Me.btnFileOut)
    Me.Controls.Add(Me.lblTDFKName)
    Me.Controls.Add(Me.lblSystemTitle)
    Me.Controls.Add(Me.lblSchool)
    Me.Controls.Add(Me.lblTargetYear)
    Me.Controls.Add(Me.btnDecide)
    Me.Controls.Add(Me.btnDisp)
    Me.Controls.Add(Me.btnCsvIn)
    Me.Controls.Add(Me.btnClose)
    Me.Name = FRM_ID
    CType(Me.dgvCsvIn, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlKanendo.ResumeLayout(False)
    Me.pnlKanendo.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
