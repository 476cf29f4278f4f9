Partial Class frmPRRA020001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。  
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txtCBunSyoNoNg = New System.Windows.Forms.TextBox()
        Me.txtCBunSyoNoOk = New System.Windows.Forms.TextBox()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.lblCertificateDay = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoNg = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoOk = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.dgvRegister = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.dtpCertificateDay = New System.Windows.Forms.DateTimePicker()
        Me.dtpNoticeDay = New System.Windows.Forms.DateTimePicker()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.lblTDFKName = New System.Windows.Forms.Label()
        Me.lblComment2 = New System.Windows.Forms.Label()
        Me.row4 = New System.Windows.Forms.Label()
        Me.row3 = New System.Windows.Forms.Label()
        Me.row2 = New System.Windows.Forms.Label()
        Me.row1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Column16 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.認定番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtCBunSyoNoNg
        '
        Me.txtCBunSyoNoNg.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoNg.Location = New System.Drawing.Point(179, 203)
        Me.txtCBunSyoNoNg.MaxLength = 20
        Me.txtCBunSyoNoNg.Name = "txtCBunSyoNoNg"
        Me.txtCBunSyoNoNg.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoNg.TabIndex = 6
        '
        'txtCBunSyoNoOk
        '
        Me.txtCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoOk.Location = New System.Drawing.Point(179, 178)
        Me.txtCBunSyoNoOk.MaxLength = 20
        Me.txtCBunSyoNoOk.Name = "txtCBunSyoNoOk"
        Me.txtCBunSyoNoOk.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoOk.TabIndex = 5
        '
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblNoticeDay.Location = New System.Drawing.Point(384, 207)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(41, 12)
        Me.lblNoticeDay.TabIndex = 124
        Me.lblNoticeDay.Text = "通知日"
        '
        'lblCertificateDay
        '
        Me.lblCertificateDay.AutoSize = True
        Me.lblCertificateDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCertificateDay.Location = New System.Drawing.Point(384, 182)
        Me.lblCertificateDay.Name = "lblCertificateDay"
        Me.lblCertificateDay.Size = New System.Drawing.Size(41, 12)
        Me.lblCertificateDay.TabIndex = 123
        Me.lblCertificateDay.Text = "認定日"
        '
        'lblCBunSyoNoNg
        '
        Me.lblCBunSyoNoNg.AutoSize = True
        Me.lblCBunSyoNoNg.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoNg.Location = New System.Drawing.Point(39, 206)
        Me.lblCBunSyoNoNg.Name = "lblCBunSyoNoNg"
        Me.lblCBunSyoNoNg.Size = New System.Drawing.Size(137, 12)
        Me.lblCBunSyoNoNg.TabIndex = 122
        Me.lblCBunSyoNoNg.Text = "認定文書番号（不認可）"
        '
        'lblCBunSyoNoOk
        '
        Me.lblCBunSyoNoOk.AutoSize = True
        Me.lblCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoOk.Location = New System.Drawing.Point(39, 181)
        Me.lblCBunSyoNoOk.Name = "lblCBunSyoNoOk"
        Me.lblCBunSyoNoOk.Size = New System.Drawing.Size(125, 12)
        Me.lblCBunSyoNoOk.TabIndex = 121
        Me.lblCBunSyoNoOk.Text = "認定文書番号（認可）"
        '
        'btnPrint
        '
        Me.btnPrint.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnPrint.Location = New System.Drawing.Point(874, 70)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(90, 35)
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.Text = "ファイル出力"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'dgvRegister
        '
        Me.dgvRegister.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRegister.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        Me.dgvRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column16, Me.Column14, Me.認定番号, Me.Column2, Me.Column17, Me.Column4, Me.Column5, Me.Column1, Me.Column18, Me.Column3, Me.Column7, Me.Column6, Me.Column10, Me.Column19, Me.Column15, Me.Column13, Me.Column11, Me.Column8, Me.Column9, Me.Column26, Me.Column21, Me.Column20, Me.Column27, Me.Column22, Me.Column23, Me.Column28, Me.Column24, Me.Column25, Me.Column12})
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegister.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgvRegister.Location = New System.Drawing.Point(20, 236)
        Me.dgvRegister.Name = "dgvRegister"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvRegister.RowHeadersVisible = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.White
        Me.dgvRegister.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvRegister.RowTemplate.Height = 21
        Me.dgvRegister.Size = New System.Drawing.Size(944, 456)
        Me.dgvRegister.TabIndex = 9
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(873, 21)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(679, 21)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 1
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCsvIn.Location = New System.Drawing.Point(583, 21)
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
        Me.lblTargetYear.Location = New System.Drawing.Point(24, 88)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 113
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(24, 112)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 112
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(13, 20)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(354, 29)
        Me.lblSystemTitle.TabIndex = 111
        Me.lblSystemTitle.Text = "支給資格審査（単位制）"
        '
        'dtpCertificateDay
        '
        Me.dtpCertificateDay.Location = New System.Drawing.Point(432, 178)
        Me.dtpCertificateDay.Name = "dtpCertificateDay"
        Me.dtpCertificateDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpCertificateDay.TabIndex = 7
        '
        'dtpNoticeDay
        '
        Me.dtpNoticeDay.Location = New System.Drawing.Point(432, 203)
        Me.dtpNoticeDay.Name = "dtpNoticeDay"
        Me.dtpNoticeDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpNoticeDay.TabIndex = 8
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(775, 21)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'lblTDFKName
        '
        Me.lblTDFKName.AutoSize = True
        Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFKName.Location = New System.Drawing.Point(24, 62)
        Me.lblTDFKName.Name = "lblTDFKName"
        Me.lblTDFKName.Size = New System.Drawing.Size(146, 19)
        Me.lblTDFKName.TabIndex = 158
        Me.lblTDFKName.Text = "都道府県名 ："
        '
        'lblComment2
        '
        Me.lblComment2.AutoSize = True
        Me.lblComment2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblComment2.Location = New System.Drawing.Point(39, 143)
        Me.lblComment2.Name = "lblComment2"
        Me.lblComment2.Size = New System.Drawing.Size(617, 12)
        Me.lblComment2.TabIndex = 120
        Me.lblComment2.Text = "・帳票ファイルを出力したい場合は必ず、確定後に表示される「ファイル出力」ボタンをクリックしてください。"
        '
        'row4
        '
        Me.row4.AutoSize = True
        Me.row4.Location = New System.Drawing.Point(798, 209)
        Me.row4.Name = "row4"
        Me.row4.Size = New System.Drawing.Size(13, 12)
        Me.row4.TabIndex = 170
        Me.row4.Text = "  "
        '
        'row3
        '
        Me.row3.AutoSize = True
        Me.row3.Location = New System.Drawing.Point(651, 209)
        Me.row3.Name = "row3"
        Me.row3.Size = New System.Drawing.Size(13, 12)
        Me.row3.TabIndex = 169
        Me.row3.Text = "  "
        '
        'row2
        '
        Me.row2.AutoSize = True
        Me.row2.Location = New System.Drawing.Point(798, 189)
        Me.row2.Name = "row2"
        Me.row2.Size = New System.Drawing.Size(13, 12)
        Me.row2.TabIndex = 168
        Me.row2.Text = "  "
        '
        'row1
        '
        Me.row1.AutoSize = True
        Me.row1.Location = New System.Drawing.Point(651, 189)
        Me.row1.Name = "row1"
        Me.row1.Size = New System.Drawing.Size(13, 12)
        Me.row1.TabIndex = 167
        Me.row1.Text = "  "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(817, 210)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 12)
        Me.Label4.TabIndex = 166
        Me.Label4.Text = "審査対象外（抹消）"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(670, 210)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 12)
        Me.Label3.TabIndex = 165
        Me.Label3.Text = "審査対象(認定不可)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(817, 190)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 12)
        Me.Label2.TabIndex = 164
        Me.Label2.Text = "審査対象(要確認)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(670, 190)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 12)
        Me.Label1.TabIndex = 163
        Me.Label1.Text = "審査対象(認定可)"
        '
        'Column16
        '
        Me.Column16.HeaderText = "詳細情報"
        Me.Column16.Name = "Column16"
        Me.Column16.Text = "編集"
        Me.Column16.Width = 60
        '
        'Column14
        '
        Me.Column14.HeaderText = "認定番号(仮)"
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 150
        '
        '認定番号
        '
        Me.認定番号.HeaderText = "認定番号"
        Me.認定番号.Name = "認定番号"
        Me.認定番号.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名"
        Me.Column2.Name = "Column2"
        '
        'Column17
        '
        Me.Column17.HeaderText = "ふりがな"
        Me.Column17.Name = "Column17"
        '
        'Column4
        '
        Me.Column4.HeaderText = "認定可否"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 60
        '
        'Column5
        '
        Me.Column5.HeaderText = "認定可否の理由"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 150
        '
        'Column1
        '
        Me.Column1.HeaderText = "生年月日"
        Me.Column1.Name = "Column1"
        '
        'Column18
        '
        Me.Column18.HeaderText = "住所"
        Me.Column18.Name = "Column18"
        Me.Column18.Width = 200
        '
        'Column3
        '
        Me.Column3.HeaderText = "学校種・課程等"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 200
        '
        'Column7
        '
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle38
        Me.Column7.HeaderText = "開始年月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        'Column6
        '
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle39.Format = "C0"
        DataGridViewCellStyle39.NullValue = Nothing
        Me.Column6.DefaultCellStyle = DataGridViewCellStyle39
        Me.Column6.HeaderText = "授業料（単位あたり）"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 120
        '
        'Column10
        '
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle40.Format = "C0"
        DataGridViewCellStyle40.NullValue = Nothing
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle40
        Me.Column10.HeaderText = "減免額（単位あたり）"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 110
        '
        'Column19
        '
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle41.Format = "C0"
        DataGridViewCellStyle41.NullValue = Nothing
        Me.Column19.DefaultCellStyle = DataGridViewCellStyle41
        Me.Column19.HeaderText = "限度額（単位あたり）"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 110
        '
        'Column15
        '
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle42
        Me.Column15.HeaderText = "登録単位数"
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 90
        '
        'Column13
        '
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle43.Format = "C0"
        DataGridViewCellStyle43.NullValue = Nothing
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle43
        Me.Column13.HeaderText = "支給額（月額）"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 90
        '
        'Column11
        '
        DataGridViewCellStyle44.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle44
        Me.Column11.HeaderText = "支給限度期間"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 90
        '
        'Column8
        '
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle45
        Me.Column8.HeaderText = "支給限度単位/年度"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 120
        '
        'Column9
        '
        DataGridViewCellStyle46.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle46.NullValue = Nothing
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle46
        Me.Column9.HeaderText = "支給限度単位/全体"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 120
        '
        'Column26
        '
        Me.Column26.HeaderText = C_CATEGORY_SHINSEI_SHINAI_HITO
        Me.Column26.Name = "Column26"
        Me.Column26.Width = 160
        '
        'Column21
        '
        Me.Column21.HeaderText = "保護者1の所得確認"
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 140
        '
        'Column20
        '
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle47.Format = "C0"
        DataGridViewCellStyle47.NullValue = Nothing
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle47
        Me.Column20.HeaderText = "保護者1の市町村民税所得割額"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 180
        '
        'Column27
        '
        DataGridViewCellStyle48.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle48.Format = "C0"
        Me.Column27.DefaultCellStyle = DataGridViewCellStyle48
        Me.Column27.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column27.Name = "Column27"
        Me.Column27.Width = 180
        '
        'Column22
        '
        Me.Column22.HeaderText = "保護者2の所得確認"
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 140
        '
        'Column23
        '
        DataGridViewCellStyle49.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle49.Format = "C0"
        DataGridViewCellStyle49.NullValue = Nothing
        Me.Column23.DefaultCellStyle = DataGridViewCellStyle49
        Me.Column23.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column23.Name = "Column23"
        Me.Column23.Width = 180
        '
        'Column28
        '
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle50.Format = "C0"
        Me.Column28.DefaultCellStyle = DataGridViewCellStyle50
        Me.Column28.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column28.Name = "Column28"
        Me.Column28.Width = 180
        '
        'Column24
        '
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle51.Format = "C0"
        DataGridViewCellStyle51.NullValue = Nothing
        Me.Column24.DefaultCellStyle = DataGridViewCellStyle51
        Me.Column24.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.Column24.Name = "Column24"
        Me.Column24.Width = 340
        '
        'Column25
        '
        Me.Column25.HeaderText = C_CATEGORY_KASAN_KUBUN
        Me.Column25.Name = "Column25"
        Me.Column25.Width = 150
        '
        'Column12
        '
        Me.Column12.HeaderText = "備考"
        Me.Column12.Name = "Column12"
        '
        'frmPRRA020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.row4)
        Me.Controls.Add(Me.row3)
        Me.Controls.Add(Me.row2)
        Me.Controls.Add(Me.row1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.dtpNoticeDay)
        Me.Controls.Add(Me.dtpCertificateDay)
        Me.Controls.Add(Me.txtCBunSyoNoNg)
        Me.Controls.Add(Me.txtCBunSyoNoOk)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.lblCertificateDay)
        Me.Controls.Add(Me.lblCBunSyoNoNg)
        Me.Controls.Add(Me.lblCBunSyoNoOk)
        Me.Controls.Add(Me.lblComment2)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.dgvRegister)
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
    Friend WithEvents txtCBunSyoNoNg As System.Windows.Forms.TextBox
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox

End Class
