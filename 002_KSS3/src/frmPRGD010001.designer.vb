Partial Class frmPRGD010001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTDFKName = New System.Windows.Forms.Label
        Me.txtDBunsyoNo = New System.Windows.Forms.TextBox
        Me.lblDBunsyoNo = New System.Windows.Forms.Label
        Me.dtpDecideDay = New System.Windows.Forms.DateTimePicker
        Me.lblSystemTitle = New System.Windows.Forms.Label
        Me.lblSchool = New System.Windows.Forms.Label
        Me.lblDecideDay = New System.Windows.Forms.Label
        Me.lblTargetYear = New System.Windows.Forms.Label
        Me.btnDecide = New System.Windows.Forms.Button
        Me.btnDisp = New System.Windows.Forms.Button
        Me.btnCsvIn = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.dgvCsvIn = New System.Windows.Forms.DataGridView
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dtpNotifyDay = New System.Windows.Forms.DateTimePicker
        Me.lblNorticeDay = New System.Windows.Forms.Label
        Me.btnFileOut = New System.Windows.Forms.Button
        Me.pnlKanendo = New System.Windows.Forms.Panel
        Me.txtBikou = New System.Windows.Forms.TextBox
        Me.lblBikou = New System.Windows.Forms.Label
        Me.lblApplySum = New System.Windows.Forms.Label
        Me.txtKanendoSum = New System.Windows.Forms.TextBox
        Me.lblKanendoSum = New System.Windows.Forms.Label
        Me.txtApplyAmount = New System.Windows.Forms.TextBox
        Me.txtApplySum = New System.Windows.Forms.TextBox
        Me.lblApplyAmount = New System.Windows.Forms.Label
        Me.lblItem_1 = New System.Windows.Forms.Label
        Me.txtStudentNum = New System.Windows.Forms.TextBox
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
        Me.lblDBunsyoNo.TabIndex = 178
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
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(14, 19)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(199, 29)
        Me.lblSystemTitle.TabIndex = 168
        Me.lblSystemTitle.Text = "交付申請確認"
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
        'lblDecideDay
        '
        Me.lblDecideDay.AutoSize = True
        Me.lblDecideDay.Location = New System.Drawing.Point(282, 156)
        Me.lblDecideDay.Name = "lblDecideDay"
        Me.lblDecideDay.Size = New System.Drawing.Size(41, 12)
        Me.lblDecideDay.TabIndex = 176
        Me.lblDecideDay.Text = "決定日"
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
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(866, 19)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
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
        Me.dgvCsvIn.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column18, Me.Column3, Me.Column1, Me.Column2, Me.Column4})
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
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCsvIn.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvCsvIn.RowHeadersVisible = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.White
        Me.dgvCsvIn.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvCsvIn.RowTemplate.Height = 21
        Me.dgvCsvIn.Size = New System.Drawing.Size(555, 57)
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
        Me.Column1.HeaderText = "申請金額"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.Format = "\\#,0;\\-#,0"
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column2.HeaderText = "過年度支給"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 150
        '
        'Column4
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.Format = "\\#,0;\\-#,0"
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column4.HeaderText = "申請金額（合計）"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 150
        '
        'dtpNotifyDay
        '
        Me.dtpNotifyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpNotifyDay.Location = New System.Drawing.Point(511, 154)
        Me.dtpNotifyDay.Name = "dtpNotifyDay"
        Me.dtpNotifyDay.Size = New System.Drawing.Size(125, 19)
        Me.dtpNotifyDay.TabIndex = 7
        '
        'lblNorticeDay
        '
        Me.lblNorticeDay.AutoSize = True
        Me.lblNorticeDay.Location = New System.Drawing.Point(464, 157)
        Me.lblNorticeDay.Name = "lblNorticeDay"
        Me.lblNorticeDay.Size = New System.Drawing.Size(41, 12)
        Me.lblNorticeDay.TabIndex = 181
        Me.lblNorticeDay.Text = "通知日"
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFileOut.Location = New System.Drawing.Point(866, 67)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 4
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
        '
        'pnlKanendo
        '
        Me.pnlKanendo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKanendo.Controls.Add(Me.txtBikou)
        Me.pnlKanendo.Controls.Add(Me.lblBikou)
        Me.pnlKanendo.Controls.Add(Me.lblApplySum)
        Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.txtApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.lblItem_1)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(27, 262)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 104)
        Me.pnlKanendo.TabIndex = 182
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBikou.Location = New System.Drawing.Point(87, 46)
        Me.txtBikou.MaxLength = 1000
        Me.txtBikou.Multiline = True
        Me.txtBikou.Name = "txtBikou"
        Me.txtBikou.Size = New System.Drawing.Size(780, 41)
        Me.txtBikou.TabIndex = 10
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(34, 46)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(35, 13)
        Me.lblBikou.TabIndex = 29
        Me.lblBikou.Text = "備考"
        '
        'lblApplySum
        '
        Me.lblApplySum.AutoSize = True
        Me.lblApplySum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplySum.Location = New System.Drawing.Point(652, 14)
        Me.lblApplySum.Name = "lblApplySum"
        Me.lblApplySum.Size = New System.Drawing.Size(105, 13)
        Me.lblApplySum.TabIndex = 6
        Me.lblApplySum.Text = "申請金額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Window
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKanendoSum.Location = New System.Drawing.Point(498, 11)
        Me.txtKanendoSum.MaxLength = 10
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.Size = New System.Drawing.Size(107, 19)
        Me.txtKanendoSum.TabIndex = 9
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(419, 14)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(77, 13)
        Me.lblKanendoSum.TabIndex = 4
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtApplyAmount
        '
        Me.txtApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplyAmount.Location = New System.Drawing.Point(273, 11)
        Me.txtApplyAmount.Name = "txtApplyAmount"
        Me.txtApplyAmount.ReadOnly = True
        Me.txtApplyAmount.Size = New System.Drawing.Size(107, 19)
        Me.txtApplyAmount.TabIndex = 101
        Me.txtApplyAmount.TabStop = False
        Me.txtApplyAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtApplySum
        '
        Me.txtApplySum.BackColor = System.Drawing.SystemColors.Control
        Me.txtApplySum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtApplySum.Location = New System.Drawing.Point(759, 11)
        Me.txtApplySum.MaxLength = 20
        Me.txtApplySum.Name = "txtApplySum"
        Me.txtApplySum.ReadOnly = True
        Me.txtApplySum.Size = New System.Drawing.Size(107, 19)
        Me.txtApplySum.TabIndex = 105
        Me.txtApplySum.TabStop = False
        Me.txtApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplyAmount
        '
        Me.lblApplyAmount.AutoSize = True
        Me.lblApplyAmount.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplyAmount.Location = New System.Drawing.Point(208, 14)
        Me.lblApplyAmount.Name = "lblApplyAmount"
        Me.lblApplyAmount.Size = New System.Drawing.Size(63, 13)
        Me.lblApplyAmount.TabIndex = 2
        Me.lblApplyAmount.Text = "申請金額"
        '
        'lblItem_1
        '
        Me.lblItem_1.AutoSize = True
        Me.lblItem_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblItem_1.Location = New System.Drawing.Point(34, 14)
        Me.lblItem_1.Name = "lblItem_1"
        Me.lblItem_1.Size = New System.Drawing.Size(49, 13)
        Me.lblItem_1.TabIndex = 0
        Me.lblItem_1.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(86, 11)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 107
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmPRGD010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.dtpNotifyDay)
        Me.Controls.Add(Me.lblNorticeDay)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.txtDBunsyoNo)
        Me.Controls.Add(Me.lblDBunsyoNo)
        Me.Controls.Add(Me.dtpDecideDay)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblDecideDay)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvCsvIn)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = FRM_ID
        CType(Me.dgvCsvIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents txtDBunsyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblDBunsyoNo As System.Windows.Forms.Label
    Friend WithEvents dtpDecideDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblDecideDay As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button

End Class
