Partial Class frmPRPR010001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.lblTDFK = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dgvCsvIn = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtBunsyoNo = New System.Windows.Forms.TextBox()
        Me.lblBunSyoNo = New System.Windows.Forms.Label()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.dtpNotifyDay = New System.Windows.Forms.DateTimePicker()
        Me.pnlKanendo = New System.Windows.Forms.Panel()
        Me.txtBikou = New System.Windows.Forms.TextBox()
        Me.lblBikou = New System.Windows.Forms.Label()
        Me.lblShortSum = New System.Windows.Forms.Label()
        Me.txtShortSum = New System.Windows.Forms.TextBox()
        Me.txtApplySum = New System.Windows.Forms.TextBox()
        Me.lblApplySum = New System.Windows.Forms.Label()
        Me.lblDecideSum = New System.Windows.Forms.Label()
        Me.txtKanendoSum = New System.Windows.Forms.TextBox()
        Me.lblKanendoSum = New System.Windows.Forms.Label()
        Me.txtApplyAmount = New System.Windows.Forms.TextBox()
        Me.txtDecideSum = New System.Windows.Forms.TextBox()
        Me.lblResultAmount = New System.Windows.Forms.Label()
        Me.lblStudentNum = New System.Windows.Forms.Label()
        Me.txtStudentNum = New System.Windows.Forms.TextBox()
        CType(Me.dgvCsvIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnFileOut.Location = New System.Drawing.Point(866, 60)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 4
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
        '
        'lblTDFK
        '
        Me.lblTDFK.AutoSize = True
        Me.lblTDFK.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFK.Location = New System.Drawing.Point(23, 72)
        Me.lblTDFK.Name = "lblTDFK"
        Me.lblTDFK.Size = New System.Drawing.Size(198, 19)
        Me.lblTDFK.TabIndex = 9
        Me.lblTDFK.Text = "都道府県名：東京都"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(14, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(199, 29)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "実績報告確認"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 127)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 11
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(23, 99)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 10
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(770, 19)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(674, 19)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 1
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCsvIn.Location = New System.Drawing.Point(578, 19)
        Me.btnCsvIn.Name = "btnCsvIn"
        Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvIn.TabIndex = 0
        Me.btnCsvIn.Text = "報告取込"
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
        'dgvCsvIn
        '
        Me.dgvCsvIn.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCsvIn.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvCsvIn.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvCsvIn.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCsvIn.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column9, Me.Column7, Me.Column3, Me.Column8, Me.Column5})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCsvIn.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvCsvIn.Location = New System.Drawing.Point(27, 198)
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
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        Me.dgvCsvIn.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvCsvIn.RowTemplate.Height = 21
        Me.dgvCsvIn.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvCsvIn.Size = New System.Drawing.Size(715, 61)
        Me.dgvCsvIn.TabIndex = 14
        '
        'Column1
        '
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 20
        '
        'Column2
        '
        Me.Column2.HeaderText = "ステータス"
        Me.Column2.Name = "Column2"
        '
        'Column9
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "\\#,0;\\-#,0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column9.HeaderText = "実績額"
        Me.Column9.Name = "Column9"
        '
        'Column7
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "\\#,0;\\-#,0"
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column7.HeaderText = "過年度支給額"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 115
        '
        'Column3
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "\\#,0;\\-#,0"
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column3.HeaderText = "実績額(合計)"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 115
        '
        'Column8
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "\\#,0;\\-#,0"
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column8.HeaderText = "交付決定額"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 115
        '
        'Column5
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Format = "\\#,0;\\-#,0"
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column5.HeaderText = "不足額/不用額(合計)"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 145
        '
        'txtBunsyoNo
        '
        Me.txtBunsyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtBunsyoNo.Location = New System.Drawing.Point(92, 167)
        Me.txtBunsyoNo.MaxLength = 20
        Me.txtBunsyoNo.Name = "txtBunsyoNo"
        Me.txtBunsyoNo.Size = New System.Drawing.Size(184, 19)
        Me.txtBunsyoNo.TabIndex = 5
        '
        'lblBunSyoNo
        '
        Me.lblBunSyoNo.AutoSize = True
        Me.lblBunSyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBunSyoNo.Location = New System.Drawing.Point(27, 170)
        Me.lblBunSyoNo.Name = "lblBunSyoNo"
        Me.lblBunSyoNo.Size = New System.Drawing.Size(63, 13)
        Me.lblBunSyoNo.TabIndex = 12
        Me.lblBunSyoNo.Text = "文書番号"
        '
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNoticeDay.Location = New System.Drawing.Point(320, 171)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(49, 13)
        Me.lblNoticeDay.TabIndex = 13
        Me.lblNoticeDay.Text = "通知日"
        '
        'dtpNotifyDay
        '
        Me.dtpNotifyDay.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtpNotifyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpNotifyDay.Location = New System.Drawing.Point(371, 168)
        Me.dtpNotifyDay.Name = "dtpNotifyDay"
        Me.dtpNotifyDay.Size = New System.Drawing.Size(121, 19)
        Me.dtpNotifyDay.TabIndex = 6
        '
        'pnlKanendo
        '
        Me.pnlKanendo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKanendo.Controls.Add(Me.txtBikou)
        Me.pnlKanendo.Controls.Add(Me.lblBikou)
        Me.pnlKanendo.Controls.Add(Me.lblShortSum)
        Me.pnlKanendo.Controls.Add(Me.txtShortSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblDecideSum)
        Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.txtDecideSum)
        Me.pnlKanendo.Controls.Add(Me.lblResultAmount)
        Me.pnlKanendo.Controls.Add(Me.lblStudentNum)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(27, 282)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 149)
        Me.pnlKanendo.TabIndex = 7
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBikou.Location = New System.Drawing.Point(64, 92)
        Me.txtBikou.MaxLength = 1000
        Me.txtBikou.Multiline = True
        Me.txtBikou.Name = "txtBikou"
        Me.txtBikou.Size = New System.Drawing.Size(780, 41)
        Me.txtBikou.TabIndex = 1
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(13, 93)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(35, 13)
        Me.lblBikou.TabIndex = 13
        Me.lblBikou.Text = "備考"
        '
        'lblShortSum
        '
        Me.lblShortSum.AutoSize = True
        Me.lblShortSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShortSum.Location = New System.Drawing.Point(665, 13)
        Me.lblShortSum.Name = "lblShortSum"
        Me.lblShortSum.Size = New System.Drawing.Size(140, 13)
        Me.lblShortSum.TabIndex = 8
        Me.lblShortSum.Text = "不足額/不要額(合計)"
        '
        'txtShortSum
        '
        Me.txtShortSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtShortSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShortSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShortSum.Location = New System.Drawing.Point(807, 10)
        Me.txtShortSum.MaxLength = 20
        Me.txtShortSum.Name = "txtShortSum"
        Me.txtShortSum.ReadOnly = True
        Me.txtShortSum.Size = New System.Drawing.Size(95, 19)
        Me.txtShortSum.TabIndex = 9
        Me.txtShortSum.TabStop = False
        Me.txtShortSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtApplySum
        '
        Me.txtApplySum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplySum.Location = New System.Drawing.Point(263, 11)
        Me.txtApplySum.Name = "txtApplySum"
        Me.txtApplySum.ReadOnly = True
        Me.txtApplySum.Size = New System.Drawing.Size(95, 19)
        Me.txtApplySum.TabIndex = 5
        Me.txtApplySum.TabStop = False
        Me.txtApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplySum
        '
        Me.lblApplySum.AutoSize = True
        Me.lblApplySum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplySum.Location = New System.Drawing.Point(170, 14)
        Me.lblApplySum.Name = "lblApplySum"
        Me.lblApplySum.Size = New System.Drawing.Size(91, 13)
        Me.lblApplySum.TabIndex = 4
        Me.lblApplySum.Text = "実績額(合計)"
        '
        'lblDecideSum
        '
        Me.lblDecideSum.AutoSize = True
        Me.lblDecideSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDecideSum.Location = New System.Drawing.Point(402, 13)
        Me.lblDecideSum.Name = "lblDecideSum"
        Me.lblDecideSum.Size = New System.Drawing.Size(119, 13)
        Me.lblDecideSum.TabIndex = 6
        Me.lblDecideSum.Text = "交付決定額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Window
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.Location = New System.Drawing.Point(263, 63)
        Me.txtKanendoSum.MaxLength = 10
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.Size = New System.Drawing.Size(95, 19)
        Me.txtKanendoSum.TabIndex = 0
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(184, 66)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(77, 13)
        Me.lblKanendoSum.TabIndex = 12
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtApplyAmount
        '
        Me.txtApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplyAmount.Location = New System.Drawing.Point(263, 37)
        Me.txtApplyAmount.Name = "txtApplyAmount"
        Me.txtApplyAmount.ReadOnly = True
        Me.txtApplyAmount.Size = New System.Drawing.Size(95, 19)
        Me.txtApplyAmount.TabIndex = 11
        Me.txtApplyAmount.TabStop = False
        Me.txtApplyAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDecideSum
        '
        Me.txtDecideSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtDecideSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDecideSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecideSum.Location = New System.Drawing.Point(523, 10)
        Me.txtDecideSum.MaxLength = 20
        Me.txtDecideSum.Name = "txtDecideSum"
        Me.txtDecideSum.ReadOnly = True
        Me.txtDecideSum.Size = New System.Drawing.Size(95, 19)
        Me.txtDecideSum.TabIndex = 7
        Me.txtDecideSum.TabStop = False
        Me.txtDecideSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblResultAmount
        '
        Me.lblResultAmount.AutoSize = True
        Me.lblResultAmount.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblResultAmount.Location = New System.Drawing.Point(212, 40)
        Me.lblResultAmount.Name = "lblResultAmount"
        Me.lblResultAmount.Size = New System.Drawing.Size(49, 13)
        Me.lblResultAmount.TabIndex = 10
        Me.lblResultAmount.Text = "実績額"
        '
        'lblStudentNum
        '
        Me.lblStudentNum.AutoSize = True
        Me.lblStudentNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStudentNum.Location = New System.Drawing.Point(13, 13)
        Me.lblStudentNum.Name = "lblStudentNum"
        Me.lblStudentNum.Size = New System.Drawing.Size(49, 13)
        Me.lblStudentNum.TabIndex = 2
        Me.lblStudentNum.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(64, 10)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 3
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmPRPR010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.txtBunsyoNo)
        Me.Controls.Add(Me.lblBunSyoNo)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.dtpNotifyDay)
        Me.Controls.Add(Me.dgvCsvIn)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.lblTDFK)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.btnClose)
        Me.Name = Me.FRM_ID
        CType(Me.dgvCsvIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents lblTDFK As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label


End Class
