Partial Class frmPRPD010001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.lblComment2 = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoOk = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoNg = New System.Windows.Forms.Label()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.lblCertificateDay = New System.Windows.Forms.Label()
        Me.txtCBunSyoNoOk = New System.Windows.Forms.TextBox()
        Me.txtCBunSyoNoNg = New System.Windows.Forms.TextBox()
        Me.dgvRegister = New System.Windows.Forms.DataGridView()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.dtpCertificateDay = New System.Windows.Forms.DateTimePicker()
        Me.dtpNoticeDay = New System.Windows.Forms.DateTimePicker()
        Me.lblTDFKName = New System.Windows.Forms.Label()
        Me.row3 = New System.Windows.Forms.Label()
        Me.row2 = New System.Windows.Forms.Label()
        Me.row1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.row4 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Column23 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.登録番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnFileOut.Location = New System.Drawing.Point(870, 65)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 4
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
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
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(26, 87)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 94
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(26, 113)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 93
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(15, 21)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(199, 29)
        Me.lblSystemTitle.TabIndex = 92
        Me.lblSystemTitle.Text = "収入状況審査"
        '
        'lblComment2
        '
        Me.lblComment2.AutoSize = True
        Me.lblComment2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment2.Location = New System.Drawing.Point(43, 142)
        Me.lblComment2.Name = "lblComment2"
        Me.lblComment2.Size = New System.Drawing.Size(617, 12)
        Me.lblComment2.TabIndex = 102
        Me.lblComment2.Text = "・帳票ファイルを出力したい場合は必ず、確定後に表示される「ファイル出力」ボタンをクリックしてください。"
        '
        'lblCBunSyoNoOk
        '
        Me.lblCBunSyoNoOk.AutoSize = True
        Me.lblCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoOk.Location = New System.Drawing.Point(47, 177)
        Me.lblCBunSyoNoOk.Name = "lblCBunSyoNoOk"
        Me.lblCBunSyoNoOk.Size = New System.Drawing.Size(161, 12)
        Me.lblCBunSyoNoOk.TabIndex = 103
        Me.lblCBunSyoNoOk.Text = "認定文書番号（認可、差止）"
        '
        'lblCBunSyoNoNg
        '
        Me.lblCBunSyoNoNg.AutoSize = True
        Me.lblCBunSyoNoNg.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoNg.Location = New System.Drawing.Point(47, 202)
        Me.lblCBunSyoNoNg.Name = "lblCBunSyoNoNg"
        Me.lblCBunSyoNoNg.Size = New System.Drawing.Size(197, 12)
        Me.lblCBunSyoNoNg.TabIndex = 104
        Me.lblCBunSyoNoNg.Text = "認定文書番号（不認可、所得制限）"
        '
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblNoticeDay.Location = New System.Drawing.Point(442, 202)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(41, 12)
        Me.lblNoticeDay.TabIndex = 106
        Me.lblNoticeDay.Text = "通知日"
        '
        'lblCertificateDay
        '
        Me.lblCertificateDay.AutoSize = True
        Me.lblCertificateDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCertificateDay.Location = New System.Drawing.Point(442, 177)
        Me.lblCertificateDay.Name = "lblCertificateDay"
        Me.lblCertificateDay.Size = New System.Drawing.Size(41, 12)
        Me.lblCertificateDay.TabIndex = 105
        Me.lblCertificateDay.Text = "認定日"
        '
        'txtCBunSyoNoOk
        '
        Me.txtCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoOk.Location = New System.Drawing.Point(239, 174)
        Me.txtCBunSyoNoOk.MaxLength = 20
        Me.txtCBunSyoNoOk.Name = "txtCBunSyoNoOk"
        Me.txtCBunSyoNoOk.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoOk.TabIndex = 5
        '
        'txtCBunSyoNoNg
        '
        Me.txtCBunSyoNoNg.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoNg.Location = New System.Drawing.Point(239, 199)
        Me.txtCBunSyoNoNg.MaxLength = 20
        Me.txtCBunSyoNoNg.Name = "txtCBunSyoNoNg"
        Me.txtCBunSyoNoNg.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoNg.TabIndex = 6
        '
        'dgvRegister
        '
        Me.dgvRegister.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRegister.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column23, Me.Column14, Me.登録番号, Me.Column25, Me.Column2, Me.Column3, Me.Column21, Me.Column24, Me.Column6, Me.Column1, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column22, Me.Column13, Me.Column11, Me.Column4, Me.Column5, Me.Column26, Me.Column16, Me.Column15, Me.Column27, Me.Column17, Me.Column18, Me.Column28, Me.Column19, Me.Column20, Me.Column12})
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle19.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegister.DefaultCellStyle = DataGridViewCellStyle19
        Me.dgvRegister.GridColor = System.Drawing.SystemColors.Control
        Me.dgvRegister.Location = New System.Drawing.Point(20, 234)
        Me.dgvRegister.Name = "dgvRegister"
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle20.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.RowHeadersDefaultCellStyle = DataGridViewCellStyle20
        Me.dgvRegister.RowHeadersVisible = False
        DataGridViewCellStyle21.BackColor = System.Drawing.Color.White
        Me.dgvRegister.RowsDefaultCellStyle = DataGridViewCellStyle21
        Me.dgvRegister.RowTemplate.Height = 21
        Me.dgvRegister.Size = New System.Drawing.Size(943, 456)
        Me.dgvRegister.TabIndex = 9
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
        'dtpCertificateDay
        '
        Me.dtpCertificateDay.Location = New System.Drawing.Point(489, 174)
        Me.dtpCertificateDay.Name = "dtpCertificateDay"
        Me.dtpCertificateDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpCertificateDay.TabIndex = 7
        '
        'dtpNoticeDay
        '
        Me.dtpNoticeDay.Location = New System.Drawing.Point(489, 199)
        Me.dtpNoticeDay.Name = "dtpNoticeDay"
        Me.dtpNoticeDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpNoticeDay.TabIndex = 8
        '
        'lblTDFKName
        '
        Me.lblTDFKName.AutoSize = True
        Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFKName.Location = New System.Drawing.Point(26, 62)
        Me.lblTDFKName.Name = "lblTDFKName"
        Me.lblTDFKName.Size = New System.Drawing.Size(146, 19)
        Me.lblTDFKName.TabIndex = 142
        Me.lblTDFKName.Text = "都道府県名 ："
        '
        'row3
        '
        Me.row3.AutoSize = True
        Me.row3.Location = New System.Drawing.Point(648, 207)
        Me.row3.Name = "row3"
        Me.row3.Size = New System.Drawing.Size(13, 12)
        Me.row3.TabIndex = 161
        Me.row3.Text = "  "
        '
        'row2
        '
        Me.row2.AutoSize = True
        Me.row2.Location = New System.Drawing.Point(795, 187)
        Me.row2.Name = "row2"
        Me.row2.Size = New System.Drawing.Size(13, 12)
        Me.row2.TabIndex = 160
        Me.row2.Text = "  "
        '
        'row1
        '
        Me.row1.AutoSize = True
        Me.row1.Location = New System.Drawing.Point(648, 187)
        Me.row1.Name = "row1"
        Me.row1.Size = New System.Drawing.Size(13, 12)
        Me.row1.TabIndex = 159
        Me.row1.Text = "  "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(667, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 12)
        Me.Label3.TabIndex = 157
        Me.Label3.Text = "審査対象(認定不可)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(814, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 12)
        Me.Label2.TabIndex = 156
        Me.Label2.Text = "審査対象(要確認)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(667, 188)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 12)
        Me.Label1.TabIndex = 155
        Me.Label1.Text = "審査対象(認定可)"
        '
        'row4
        '
        Me.row4.AutoSize = True
        Me.row4.Location = New System.Drawing.Point(795, 207)
        Me.row4.Name = "row4"
        Me.row4.Size = New System.Drawing.Size(13, 12)
        Me.row4.TabIndex = 163
        Me.row4.Text = "  "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(814, 208)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 12)
        Me.Label4.TabIndex = 162
        Me.Label4.Text = "審査対象(差止)"
        '
        'Column23
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.NullValue = "False"
        Me.Column23.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column23.HeaderText = ""
        Me.Column23.Name = "Column23"
        Me.Column23.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column23.Visible = False
        Me.Column23.Width = 25
        '
        'Column14
        '
        Me.Column14.HeaderText = "詳細情報"
        Me.Column14.Name = "Column14"
        Me.Column14.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column14.Text = "編集"
        Me.Column14.Width = 60
        '
        '登録番号
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        Me.登録番号.DefaultCellStyle = DataGridViewCellStyle2
        Me.登録番号.HeaderText = "登録番号"
        Me.登録番号.Name = "登録番号"
        Me.登録番号.Width = 150
        '
        'Column25
        '
        Me.Column25.HeaderText = C_CATEGORY_STATUS
        Me.Column25.Name = "Column25"
        Me.Column25.Width = 115
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "ふりがな"
        Me.Column3.Name = "Column3"
        '
        'Column21
        '
        Me.Column21.HeaderText = C_CATEGORY_NIS_ST
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 60
        '
        'Column24
        '
        Me.Column24.HeaderText = "認定可否の理由"
        Me.Column24.Name = "Column24"
        Me.Column24.Width = 150
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 200
        '
        'Column1
        '
        Me.Column1.HeaderText = "単位制"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 70
        '
        'Column7
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column7.HeaderText = "登録開始年月"
        Me.Column7.Name = "Column7"
        '
        'Column8
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column8.HeaderText = "授業料額（月額）"
        Me.Column8.Name = "Column8"
        '
        'Column9
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C0"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column9.HeaderText = "減免額（月額）"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 90
        '
        'Column10
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C0"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column10.HeaderText = "基準額（月額）"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 90
        '
        'Column22
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.Column22.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column22.HeaderText = "加算額（月額）"
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 90
        '
        'Column13
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C0"
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column13.HeaderText = "支給額（月額）"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 90
        '
        'Column11
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "0月"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column11.HeaderText = "支給限度期間"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 85
        '
        'Column4
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column4.HeaderText = "支給限度単位／全体"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 120
        '
        'Column5
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.Format = "d"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column5.HeaderText = "開始年月"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 80
        '
        'Column26
        '
        Me.Column26.HeaderText = C_CATEGORY_SHINSEI_SHINAI_HITO
        Me.Column26.Name = "Column26"
        Me.Column26.Width = 160
        '
        'Column16
        '
        DataGridViewCellStyle12.NullValue = Nothing
        Me.Column16.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column16.HeaderText = "保護者1の所得確認"
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 140
        '
        'Column15
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "C0"
        DataGridViewCellStyle13.NullValue = Nothing
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle13
        Me.Column15.HeaderText = "保護者1の市町村民税所得割額"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 180
        '
        'Column27
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "C0"
        Me.Column27.DefaultCellStyle = DataGridViewCellStyle14
        Me.Column27.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column27.Name = "Column27"
        Me.Column27.ReadOnly = True
        Me.Column27.Width = 180
        '
        'Column17
        '
        Me.Column17.HeaderText = "保護者2の所得確認"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 140
        '
        'Column18
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "C0"
        Me.Column18.DefaultCellStyle = DataGridViewCellStyle16
        Me.Column18.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.Width = 180
        '
        'Column28
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "C0"
        Me.Column28.DefaultCellStyle = DataGridViewCellStyle17
        Me.Column28.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column28.Name = "Column28"
        Me.Column28.ReadOnly = True
        Me.Column28.Width = 180
        '
        'Column19
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "C0"
        Me.Column19.DefaultCellStyle = DataGridViewCellStyle18
        Me.Column19.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 340
        '
        'Column20
        '
        Me.Column20.HeaderText = "所得制限・加算の区分"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 150
        '
        'Column12
        '
        Me.Column12.HeaderText = "備考"
        Me.Column12.Name = "Column12"
        '
        'frmPRPD010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.row4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.row3)
        Me.Controls.Add(Me.row2)
        Me.Controls.Add(Me.row1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.dtpNoticeDay)
        Me.Controls.Add(Me.dtpCertificateDay)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.dgvRegister)
        Me.Controls.Add(Me.txtCBunSyoNoNg)
        Me.Controls.Add(Me.txtCBunSyoNoOk)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.lblCertificateDay)
        Me.Controls.Add(Me.lblCBunSyoNoNg)
        Me.Controls.Add(Me.lblCBunSyoNoOk)
        Me.Controls.Add(Me.lblComment2)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = FRM_ID
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
