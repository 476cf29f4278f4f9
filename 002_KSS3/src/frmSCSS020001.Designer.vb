Imports KSS3
Partial Class frmSCSS020001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvList1 = New System.Windows.Forms.DataGridView()
        Me.Column42 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column43 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblCertificationId = New System.Windows.Forms.Label()
        Me.txtCertificationId = New System.Windows.Forms.TextBox()
        Me.BtnSearch = New System.Windows.Forms.Button()
        Me.dgvList2 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvList3 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvList6 = New System.Windows.Forms.DataGridView()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column35 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column36 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvList7 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtNameKana = New System.Windows.Forms.TextBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.dgvList5 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GROUP_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnCsvOut = New System.Windows.Forms.Button()
        Me.lblNendo = New System.Windows.Forms.Label()
        Me.cmbNendo = New System.Windows.Forms.ComboBox()
        Me.dgvList4 = New System.Windows.Forms.DataGridView()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cmbStatus = New System.Windows.Forms.ComboBox()
        Me.lblStudentInfo = New System.Windows.Forms.Label()
        Me.lblZankikan = New System.Windows.Forms.Label()
        Me.lblGroupInfo = New System.Windows.Forms.Label()
        Me.lblJukyuState = New System.Windows.Forms.Label()
        Me.lblShinseiInfo = New System.Windows.Forms.Label()
        Me.Column38 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column39 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column40 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column41 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column45 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column46 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column37 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column44 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvList4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvList1
        '
        Me.dgvList1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList1.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvList1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column42, Me.Column43, Me.Column2, Me.Column3, Me.Column4, Me.Column6})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList1.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvList1.Location = New System.Drawing.Point(12, 111)
        Me.dgvList1.Name = "dgvList1"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvList1.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        Me.dgvList1.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvList1.RowTemplate.Height = 21
        Me.dgvList1.Size = New System.Drawing.Size(960, 50)
        Me.dgvList1.TabIndex = 8
        '
        'Column42
        '
        Me.Column42.HeaderText = "登録番号"
        Me.Column42.Name = "Column42"
        Me.Column42.Width = 160
        '
        'Column43
        '
        Me.Column43.HeaderText = C_CATEGORY_STATUS
        Me.Column43.Name = "Column43"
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
        'Column4
        '
        Me.Column4.HeaderText = "生年月日"
        Me.Column4.Name = "Column4"
        '
        'Column6
        '
        Me.Column6.HeaderText = "住所"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 350
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(12, 8)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(199, 29)
        Me.lblSystemTitle.TabIndex = 16
        Me.lblSystemTitle.Text = FRM_NAME
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 45)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(282, 19)
        Me.lblSchool.TabIndex = 17
        Me.lblSchool.Text = "学校名称：○×特別支援学校"
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(880, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblCertificationId
        '
        Me.lblCertificationId.AutoSize = True
        Me.lblCertificationId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCertificationId.Location = New System.Drawing.Point(22, 75)
        Me.lblCertificationId.Name = "lblCertificationId"
        Me.lblCertificationId.Size = New System.Drawing.Size(53, 12)
        Me.lblCertificationId.TabIndex = 18
        Me.lblCertificationId.Text = "登録番号"
        '
        'txtCertificationId
        '
        Me.txtCertificationId.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCertificationId.Location = New System.Drawing.Point(81, 72)
        Me.txtCertificationId.MaxLength = 19
        Me.txtCertificationId.Name = "txtCertificationId"
        Me.txtCertificationId.Size = New System.Drawing.Size(120, 19)
        Me.txtCertificationId.TabIndex = 2
        '
        'BtnSearch
        '
        Me.BtnSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.BtnSearch.Location = New System.Drawing.Point(768, 64)
        Me.BtnSearch.Name = "BtnSearch"
        Me.BtnSearch.Size = New System.Drawing.Size(90, 35)
        Me.BtnSearch.TabIndex = 6
        Me.BtnSearch.Text = "検索"
        Me.BtnSearch.UseVisualStyleBackColor = True
        '
        'dgvList2
        '
        Me.dgvList2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList2.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvList2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column7, Me.Column8})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList2.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvList2.Location = New System.Drawing.Point(12, 164)
        Me.dgvList2.Name = "dgvList2"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList2.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvList2.RowHeadersVisible = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.White
        Me.dgvList2.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvList2.RowTemplate.Height = 21
        Me.dgvList2.Size = New System.Drawing.Size(960, 50)
        Me.dgvList2.TabIndex = 9
        '
        'Column1
        '
        Me.Column1.HeaderText = "学校種・課程等"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 200
        '
        'Column7
        '
        Me.Column7.HeaderText = "単位制"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 60
        '
        'Column8
        '
        Me.Column8.HeaderText = "備考"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 500
        '
        'dgvList3
        '
        Me.dgvList3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList3.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvList3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column17})
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList3.DefaultCellStyle = DataGridViewCellStyle34
        Me.dgvList3.Location = New System.Drawing.Point(12, 217)
        Me.dgvList3.Name = "dgvList3"
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle35.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList3.RowHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.dgvList3.RowHeadersVisible = False
        DataGridViewCellStyle36.BackColor = System.Drawing.Color.White
        Me.dgvList3.RowsDefaultCellStyle = DataGridViewCellStyle36
        Me.dgvList3.RowTemplate.Height = 21
        Me.dgvList3.Size = New System.Drawing.Size(960, 50)
        Me.dgvList3.TabIndex = 10
        '
        'Column5
        '
        Me.Column5.HeaderText = "登録開始年月"
        Me.Column5.Name = "Column5"
        '
        'Column9
        '
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle37.Format = "C0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle37
        Me.Column9.HeaderText = "授業料（月額）"
        Me.Column9.Name = "Column9"
        '
        'Column10
        '
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle38.Format = "C0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle38
        Me.Column10.HeaderText = "減免額（月額）"
        Me.Column10.Name = "Column10"
        '
        'Column11
        '
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle39.Format = "C0"
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle39
        Me.Column11.HeaderText = "授業料（単位あたり）"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 110
        '
        'Column12
        '
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle40.Format = "C0"
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle40
        Me.Column12.HeaderText = "減免額（単位あたり）"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 110
        '
        'Column13
        '
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle41
        Me.Column13.HeaderText = "支給限度期間"
        Me.Column13.Name = "Column13"
        '
        'Column14
        '
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle42
        Me.Column14.HeaderText = "支給限度単位/年度"
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 115
        '
        'Column17
        '
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle45
        Me.Column17.HeaderText = "支給限度単位/全体"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 115
        '
        'dgvList6
        '
        Me.dgvList6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList6.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle46.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle46.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle46.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle46.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle46.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle46.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle46.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList6.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle46
        Me.dgvList6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column23, Me.Column25, Me.Column26, Me.Column27, Me.Column28, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.Column33, Me.Column34, Me.Column35, Me.Column36, Me.Column24})
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle47.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle47.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle47.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle47.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle47.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle47.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList6.DefaultCellStyle = DataGridViewCellStyle47
        Me.dgvList6.Location = New System.Drawing.Point(12, 386)
        Me.dgvList6.Name = "dgvList6"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList6.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvList6.RowHeadersVisible = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.White
        Me.dgvList6.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvList6.RowTemplate.Height = 21
        Me.dgvList6.Size = New System.Drawing.Size(960, 196)
        Me.dgvList6.TabIndex = 14
        '
        'Column23
        '
        Me.Column23.HeaderText = "区分"
        Me.Column23.Name = "Column23"
        Me.Column23.Width = 60
        '
        'Column25
        '
        Me.Column25.HeaderText = "4月"
        Me.Column25.Name = "Column25"
        Me.Column25.Width = 68
        '
        'Column26
        '
        Me.Column26.HeaderText = "5月"
        Me.Column26.Name = "Column26"
        Me.Column26.Width = 68
        '
        'Column27
        '
        Me.Column27.HeaderText = "6月"
        Me.Column27.Name = "Column27"
        Me.Column27.Width = 68
        '
        'Column28
        '
        Me.Column28.HeaderText = "7月"
        Me.Column28.Name = "Column28"
        Me.Column28.Width = 68
        '
        'Column29
        '
        Me.Column29.HeaderText = "8月"
        Me.Column29.Name = "Column29"
        Me.Column29.Width = 68
        '
        'Column30
        '
        Me.Column30.HeaderText = "9月"
        Me.Column30.Name = "Column30"
        Me.Column30.Width = 68
        '
        'Column31
        '
        Me.Column31.HeaderText = "10月"
        Me.Column31.Name = "Column31"
        Me.Column31.Width = 68
        '
        'Column32
        '
        Me.Column32.HeaderText = "11月"
        Me.Column32.Name = "Column32"
        Me.Column32.Width = 68
        '
        'Column33
        '
        Me.Column33.HeaderText = "12月"
        Me.Column33.Name = "Column33"
        Me.Column33.Width = 68
        '
        'Column34
        '
        Me.Column34.HeaderText = "1月"
        Me.Column34.Name = "Column34"
        Me.Column34.Width = 68
        '
        'Column35
        '
        Me.Column35.HeaderText = "2月"
        Me.Column35.Name = "Column35"
        Me.Column35.Width = 68
        '
        'Column36
        '
        Me.Column36.HeaderText = "3月"
        Me.Column36.Name = "Column36"
        Me.Column36.Width = 68
        '
        'Column24
        '
        Me.Column24.HeaderText = "計"
        Me.Column24.Name = "Column24"
        Me.Column24.Width = 77
        '
        'dgvList7
        '
        Me.dgvList7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList7.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList7.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgvList7.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList7.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column38, Me.Column39, Me.Column40, Me.Column18, Me.Column41, Me.Column19, Me.Column20, Me.Column45, Me.Column21, Me.Column22, Me.Column46, Me.Column37, Me.Column44})
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList7.DefaultCellStyle = DataGridViewCellStyle13
        Me.dgvList7.Location = New System.Drawing.Point(12, 601)
        Me.dgvList7.Name = "dgvList7"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList7.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvList7.RowHeadersVisible = False
        DataGridViewCellStyle15.BackColor = System.Drawing.Color.White
        Me.dgvList7.RowsDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvList7.RowTemplate.Height = 21
        Me.dgvList7.Size = New System.Drawing.Size(960, 105)
        Me.dgvList7.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(580, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 12)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "ふりがな"
        '
        'txtName
        '
        Me.txtName.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtName.Location = New System.Drawing.Point(450, 72)
        Me.txtName.MaxLength = 30
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(120, 19)
        Me.txtName.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(391, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "生徒氏名"
        '
        'txtNameKana
        '
        Me.txtNameKana.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNameKana.Location = New System.Drawing.Point(629, 72)
        Me.txtNameKana.MaxLength = 30
        Me.txtNameKana.Name = "txtNameKana"
        Me.txtNameKana.Size = New System.Drawing.Size(120, 19)
        Me.txtNameKana.TabIndex = 5
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClear.Location = New System.Drawing.Point(880, 64)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(90, 35)
        Me.btnClear.TabIndex = 7
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'dgvList5
        '
        Me.dgvList5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.GROUP_ID})
        Me.dgvList5.Location = New System.Drawing.Point(223, 291)
        Me.dgvList5.Name = "dgvList5"
        Me.dgvList5.RowHeadersVisible = False
        Me.dgvList5.RowTemplate.Height = 21
        Me.dgvList5.Size = New System.Drawing.Size(749, 73)
        Me.dgvList5.TabIndex = 13
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "グループ名"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 80
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle16
        Me.DataGridViewTextBoxColumn2.HeaderText = "単位数"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 70
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle17.Format = "d"
        DataGridViewCellStyle17.NullValue = Nothing
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle17
        Me.DataGridViewTextBoxColumn3.HeaderText = "開始年月"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle18
        Me.DataGridViewTextBoxColumn4.HeaderText = "履修期間"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 80
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle19
        Me.DataGridViewTextBoxColumn5.HeaderText = "支給対象単位数"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 110
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "C0"
        DataGridViewCellStyle20.NullValue = Nothing
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle20
        Me.DataGridViewTextBoxColumn6.HeaderText = "支給額 (月額)"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "備考"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 150
        '
        'GROUP_ID
        '
        Me.GROUP_ID.HeaderText = "グループ番号"
        Me.GROUP_ID.Name = "GROUP_ID"
        Me.GROUP_ID.Visible = False
        '
        'btnCsvOut
        '
        Me.btnCsvOut.Location = New System.Drawing.Point(768, 8)
        Me.btnCsvOut.Name = "btnCsvOut"
        Me.btnCsvOut.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvOut.TabIndex = 0
        Me.btnCsvOut.Text = "CSV出力"
        Me.btnCsvOut.UseVisualStyleBackColor = True
        '
        'lblNendo
        '
        Me.lblNendo.AutoSize = True
        Me.lblNendo.Location = New System.Drawing.Point(14, 276)
        Me.lblNendo.Name = "lblNendo"
        Me.lblNendo.Size = New System.Drawing.Size(53, 12)
        Me.lblNendo.TabIndex = 23
        Me.lblNendo.Text = "表示年度"
        '
        'cmbNendo
        '
        Me.cmbNendo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNendo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbNendo.FormattingEnabled = True
        Me.cmbNendo.Location = New System.Drawing.Point(73, 273)
        Me.cmbNendo.Name = "cmbNendo"
        Me.cmbNendo.Size = New System.Drawing.Size(121, 20)
        Me.cmbNendo.TabIndex = 11
        '
        'dgvList4
        '
        Me.dgvList4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvList4.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle43.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle43.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle43.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle43
        Me.dgvList4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column15, Me.Column16})
        DataGridViewCellStyle44.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle44.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle44.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle44.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle44.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle44.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle44.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList4.DefaultCellStyle = DataGridViewCellStyle44
        Me.dgvList4.Location = New System.Drawing.Point(12, 317)
        Me.dgvList4.Name = "dgvList4"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList4.RowHeadersDefaultCellStyle = DataGridViewCellStyle21
        Me.dgvList4.RowHeadersVisible = False
        DataGridViewCellStyle22.BackColor = System.Drawing.Color.White
        Me.dgvList4.RowsDefaultCellStyle = DataGridViewCellStyle22
        Me.dgvList4.RowTemplate.Height = 21
        Me.dgvList4.Size = New System.Drawing.Size(189, 50)
        Me.dgvList4.TabIndex = 12
        '
        'Column15
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle23
        Me.Column15.HeaderText = "残支給期間"
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 91
        '
        'Column16
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column16.DefaultCellStyle = DataGridViewCellStyle24
        Me.Column16.HeaderText = "残支給単位"
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 91
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(208, 75)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(50, 12)
        Me.lblStatus.TabIndex = 19
        Me.lblStatus.Text = C_CATEGORY_STATUS
        '
        'cmbStatus
        '
        Me.cmbStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStatus.FormattingEnabled = True
        Me.cmbStatus.Location = New System.Drawing.Point(264, 72)
        Me.cmbStatus.Name = "cmbStatus"
        Me.cmbStatus.Size = New System.Drawing.Size(121, 20)
        Me.cmbStatus.TabIndex = 3
        '
        'lblStudentInfo
        '
        Me.lblStudentInfo.AutoSize = True
        Me.lblStudentInfo.Location = New System.Drawing.Point(15, 96)
        Me.lblStudentInfo.Name = "lblStudentInfo"
        Me.lblStudentInfo.Size = New System.Drawing.Size(53, 12)
        Me.lblStudentInfo.TabIndex = 22
        Me.lblStudentInfo.Text = "生徒情報"
        '
        'lblZankikan
        '
        Me.lblZankikan.AutoSize = True
        Me.lblZankikan.Location = New System.Drawing.Point(15, 303)
        Me.lblZankikan.Name = "lblZankikan"
        Me.lblZankikan.Size = New System.Drawing.Size(77, 12)
        Me.lblZankikan.TabIndex = 24
        Me.lblZankikan.Text = "4月時点の残り"
        '
        'lblGroupInfo
        '
        Me.lblGroupInfo.AutoSize = True
        Me.lblGroupInfo.Location = New System.Drawing.Point(221, 276)
        Me.lblGroupInfo.Name = "lblGroupInfo"
        Me.lblGroupInfo.Size = New System.Drawing.Size(67, 12)
        Me.lblGroupInfo.TabIndex = 25
        Me.lblGroupInfo.Text = "グループ情報"
        '
        'lblJukyuState
        '
        Me.lblJukyuState.AutoSize = True
        Me.lblJukyuState.Location = New System.Drawing.Point(15, 372)
        Me.lblJukyuState.Name = "lblJukyuState"
        Me.lblJukyuState.Size = New System.Drawing.Size(53, 12)
        Me.lblJukyuState.TabIndex = 26
        Me.lblJukyuState.Text = "受給情報"
        '
        'lblShinseiInfo
        '
        Me.lblShinseiInfo.AutoSize = True
        Me.lblShinseiInfo.Location = New System.Drawing.Point(14, 587)
        Me.lblShinseiInfo.Name = "lblShinseiInfo"
        Me.lblShinseiInfo.Size = New System.Drawing.Size(53, 12)
        Me.lblShinseiInfo.TabIndex = 27
        Me.lblShinseiInfo.Text = "申請情報"
        '
        'Column38
        '
        Me.Column38.HeaderText = "申請区分"
        Me.Column38.Name = "Column38"
        Me.Column38.Width = 78
        '
        'Column39
        '
        Me.Column39.HeaderText = C_CATEGORY_STATUS
        Me.Column39.Name = "Column39"
        Me.Column39.Width = 56
        '
        'Column40
        '
        Me.Column40.HeaderText = "開始年月"
        Me.Column40.Name = "Column40"
        Me.Column40.Width = 67
        '
        'Column18
        '
        Me.Column18.HeaderText = C_CATEGORY_NIS_ST
        Me.Column18.Name = "Column18"
        Me.Column18.Width = 59
        '
        'Column41
        '
        Me.Column41.HeaderText = SHINSEI_SHINAI_HITO_TAN
        Me.Column41.Name = "Column41"
        Me.Column41.Width = 64
        '
        'Column19
        '
        Me.Column19.HeaderText = "保護者1"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 59
        '
        'Column20
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Format = "C0"
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle25
        Me.Column20.HeaderText = "市町村民税1"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 77
        '
        'Column45
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.Format = "C0"
        Me.Column45.DefaultCellStyle = DataGridViewCellStyle26
        Me.Column45.HeaderText = "道府県民税1"
        Me.Column45.Name = "Column45"
        Me.Column45.Width = 77
        '
        'Column21
        '
        Me.Column21.HeaderText = "保護者2"
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 59
        '
        'Column22
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Format = "C0"
        Me.Column22.DefaultCellStyle = DataGridViewCellStyle27
        Me.Column22.HeaderText = "市町村民税2"
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 77
        '
        'Column46
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle28.Format = "C0"
        Me.Column46.DefaultCellStyle = DataGridViewCellStyle28
        Me.Column46.HeaderText = "道府県民税2"
        Me.Column46.Name = "Column46"
        Me.Column46.Width = 77
        '
        'Column37
        '
        Me.Column37.HeaderText = "所得制限・加算の区分"
        Me.Column37.Name = "Column37"
        Me.Column37.Width = 123
        '
        'Column44
        '
        Me.Column44.HeaderText = "備考"
        Me.Column44.Name = "Column44"
        Me.Column44.Width = 62
        '
        'frmSCSS020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.lblShinseiInfo)
        Me.Controls.Add(Me.lblJukyuState)
        Me.Controls.Add(Me.lblGroupInfo)
        Me.Controls.Add(Me.lblZankikan)
        Me.Controls.Add(Me.lblStudentInfo)
        Me.Controls.Add(Me.cmbStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.dgvList4)
        Me.Controls.Add(Me.cmbNendo)
        Me.Controls.Add(Me.lblNendo)
        Me.Controls.Add(Me.btnCsvOut)
        Me.Controls.Add(Me.dgvList5)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtNameKana)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvList7)
        Me.Controls.Add(Me.dgvList6)
        Me.Controls.Add(Me.dgvList3)
        Me.Controls.Add(Me.dgvList2)
        Me.Controls.Add(Me.BtnSearch)
        Me.Controls.Add(Me.txtCertificationId)
        Me.Controls.Add(Me.lblCertificationId)
        Me.Controls.Add(Me.dgvList1)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.btnClose)
        Me.Name = FRM_ID
        CType(Me.dgvList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvList4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
