Partial Class frmSCGD010001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle7 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle8 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle9 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle10 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle11 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle12 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle13 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle14 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle15 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle16 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle17 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle18 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle19 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle20 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle21 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle22 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle23 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle24 = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle25 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvRegister = New System.Windows.Forms.DataGridView()
        Me.EDIT = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CERTIFICATION_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CREDIT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STUDENT_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FEES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UNITS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_SUM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KUBUN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NENKAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.APPLY_12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BIKOU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnStore = New System.Windows.Forms.Button()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.lblCertificateDay = New System.Windows.Forms.Label()
        Me.dtpApplyDay = New System.Windows.Forms.DateTimePicker()
        Me.lblCBunSyoNo = New System.Windows.Forms.Label()
        Me.txtCBunSyoNo = New System.Windows.Forms.TextBox()
        Me.btnSum = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.pnlKanendo = New System.Windows.Forms.Panel()
        Me.txtBikou = New System.Windows.Forms.TextBox()
        Me.lblBikou = New System.Windows.Forms.Label()
        Me.lblApplySum = New System.Windows.Forms.Label()
        Me.txtKanendoSum = New System.Windows.Forms.TextBox()
        Me.lblKanendoSum = New System.Windows.Forms.Label()
        Me.txtApplyAmount = New System.Windows.Forms.TextBox()
        Me.txtApplySum = New System.Windows.Forms.TextBox()
        Me.lblApplyAmount = New System.Windows.Forms.Label()
        Me.lblItem_1 = New System.Windows.Forms.Label()
        Me.txtStudentNum = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvRegister
        '
        Me.dgvRegister.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRegister.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EDIT, Me.CERTIFICATION_ID, Me.STATUS, Me.CREDIT, Me.STUDENT_NAME, Me.SCHOOL_SYU, Me.FEES, Me.UNITS, Me.APPLY_SUM, Me.KUBUN, Me.NENKAN, Me.APPLY_1, Me.APPLY_2, Me.APPLY_3, Me.APPLY_4, Me.APPLY_5, Me.APPLY_6, Me.APPLY_7, Me.APPLY_8, Me.APPLY_9, Me.APPLY_10, Me.APPLY_11, Me.APPLY_12, Me.BIKOU})
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegister.DefaultCellStyle = DataGridViewCellStyle26
        Me.dgvRegister.Location = New System.Drawing.Point(28, 162)
        Me.dgvRegister.Name = "dgvRegister"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.RowHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.dgvRegister.RowHeadersVisible = False
        DataGridViewCellStyle28.BackColor = System.Drawing.Color.White
        Me.dgvRegister.RowsDefaultCellStyle = DataGridViewCellStyle28
        Me.dgvRegister.RowTemplate.Height = 21
        Me.dgvRegister.Size = New System.Drawing.Size(932, 409)
        Me.dgvRegister.TabIndex = 11
        '
        'EDIT
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EDIT.DefaultCellStyle = DataGridViewCellStyle2
        Me.EDIT.Frozen = True
        Me.EDIT.HeaderText = "詳細情報"
        Me.EDIT.Name = "EDIT"
        Me.EDIT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.EDIT.Text = "編集"
        Me.EDIT.Width = 50
        '
        'CERTIFICATION_ID
        '
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CERTIFICATION_ID.DefaultCellStyle = DataGridViewCellStyle3
        Me.CERTIFICATION_ID.Frozen = True
        Me.CERTIFICATION_ID.HeaderText = "認定番号"
        Me.CERTIFICATION_ID.Name = "CERTIFICATION_ID"
        Me.CERTIFICATION_ID.Width = 125
        '
        'STATUS
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.STATUS.DefaultCellStyle = DataGridViewCellStyle4
        Me.STATUS.Frozen = True
        Me.STATUS.HeaderText = C_CATEGORY_STATUS
        Me.STATUS.Name = "STATUS"
        '
        'CREDIT
        '
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CREDIT.DefaultCellStyle = DataGridViewCellStyle5
        Me.CREDIT.Frozen = True
        Me.CREDIT.HeaderText = "単位制"
        Me.CREDIT.Name = "CREDIT"
        Me.CREDIT.Width = 70
        '
        'STUDENT_NAME
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.STUDENT_NAME.DefaultCellStyle = DataGridViewCellStyle6
        Me.STUDENT_NAME.Frozen = True
        Me.STUDENT_NAME.HeaderText = "生徒氏名"
        Me.STUDENT_NAME.Name = "STUDENT_NAME"
        '
        'SCHOOL_SYU
        '
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SCHOOL_SYU.DefaultCellStyle = DataGridViewCellStyle7
        Me.SCHOOL_SYU.HeaderText = "学校種・課程等"
        Me.SCHOOL_SYU.Name = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Width = 200
        '
        'FEES
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle8.Format = "\\#,0;\\-#,0"
        Me.FEES.DefaultCellStyle = DataGridViewCellStyle8
        Me.FEES.HeaderText = "授業料額（月額）"
        Me.FEES.Name = "FEES"
        Me.FEES.Width = 115
        '
        'UNITS
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UNITS.DefaultCellStyle = DataGridViewCellStyle9
        Me.UNITS.HeaderText = "単位数"
        Me.UNITS.Name = "UNITS"
        Me.UNITS.Width = 80
        '
        'APPLY_SUM
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle10.Format = "\\#,0;\\-#,0"
        Me.APPLY_SUM.DefaultCellStyle = DataGridViewCellStyle10
        Me.APPLY_SUM.HeaderText = "交付金額合計"
        Me.APPLY_SUM.Name = "APPLY_SUM"
        '
        'KUBUN
        '
        DataGridViewCellStyle11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KUBUN.DefaultCellStyle = DataGridViewCellStyle11
        Me.KUBUN.HeaderText = "区分"
        Me.KUBUN.Name = "KUBUN"
        Me.KUBUN.Width = 60
        '
        'NENKAN
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle12.Format = "\\#,0;\\-#,0"
        Me.NENKAN.DefaultCellStyle = DataGridViewCellStyle12
        Me.NENKAN.HeaderText = "年間"
        Me.NENKAN.Name = "NENKAN"
        Me.NENKAN.Width = 80
        '
        'APPLY_1
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle13.Format = "\\#,0;\\-#,0"
        Me.APPLY_1.DefaultCellStyle = DataGridViewCellStyle13
        Me.APPLY_1.HeaderText = "4月"
        Me.APPLY_1.Name = "APPLY_1"
        Me.APPLY_1.Width = 80
        '
        'APPLY_2
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.Format = "\\#,0;\\-#,0"
        Me.APPLY_2.DefaultCellStyle = DataGridViewCellStyle14
        Me.APPLY_2.HeaderText = "5月"
        Me.APPLY_2.Name = "APPLY_2"
        Me.APPLY_2.Width = 80
        '
        'APPLY_3
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.Format = "\\#,0;\\-#,0"
        Me.APPLY_3.DefaultCellStyle = DataGridViewCellStyle15
        Me.APPLY_3.HeaderText = "6月"
        Me.APPLY_3.Name = "APPLY_3"
        Me.APPLY_3.Width = 80
        '
        'APPLY_4
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle16.Format = "\\#,0;\\-#,0"
        Me.APPLY_4.DefaultCellStyle = DataGridViewCellStyle16
        Me.APPLY_4.HeaderText = "7月"
        Me.APPLY_4.Name = "APPLY_4"
        Me.APPLY_4.Width = 80
        '
        'APPLY_5
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle17.Format = "\\#,0;\\-#,0"
        Me.APPLY_5.DefaultCellStyle = DataGridViewCellStyle17
        Me.APPLY_5.HeaderText = "8月"
        Me.APPLY_5.Name = "APPLY_5"
        Me.APPLY_5.Width = 80
        '
        'APPLY_6
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle18.Format = "\\#,0;\\-#,0"
        Me.APPLY_6.DefaultCellStyle = DataGridViewCellStyle18
        Me.APPLY_6.HeaderText = "9月"
        Me.APPLY_6.Name = "APPLY_6"
        Me.APPLY_6.Width = 80
        '
        'APPLY_7
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle19.Format = "\\#,0;\\-#,0"
        Me.APPLY_7.DefaultCellStyle = DataGridViewCellStyle19
        Me.APPLY_7.HeaderText = "10月"
        Me.APPLY_7.Name = "APPLY_7"
        Me.APPLY_7.Width = 80
        '
        'APPLY_8
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle20.Format = "\\#,0;\\-#,0"
        Me.APPLY_8.DefaultCellStyle = DataGridViewCellStyle20
        Me.APPLY_8.HeaderText = "11月"
        Me.APPLY_8.Name = "APPLY_8"
        Me.APPLY_8.Width = 80
        '
        'APPLY_9
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.Format = "\\#,0;\\-#,0"
        Me.APPLY_9.DefaultCellStyle = DataGridViewCellStyle21
        Me.APPLY_9.HeaderText = "12月"
        Me.APPLY_9.Name = "APPLY_9"
        Me.APPLY_9.Width = 80
        '
        'APPLY_10
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle22.Format = "\\#,0;\\-#,0"
        Me.APPLY_10.DefaultCellStyle = DataGridViewCellStyle22
        Me.APPLY_10.HeaderText = "1月"
        Me.APPLY_10.Name = "APPLY_10"
        Me.APPLY_10.Width = 80
        '
        'APPLY_11
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle23.Format = "\\#,0;\\-#,0"
        Me.APPLY_11.DefaultCellStyle = DataGridViewCellStyle23
        Me.APPLY_11.HeaderText = "2月"
        Me.APPLY_11.Name = "APPLY_11"
        Me.APPLY_11.Width = 80
        '
        'APPLY_12
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle24.Format = "\\#,0;\\-#,0"
        Me.APPLY_12.DefaultCellStyle = DataGridViewCellStyle24
        Me.APPLY_12.HeaderText = "3月"
        Me.APPLY_12.Name = "APPLY_12"
        Me.APPLY_12.Width = 80
        '
        'BIKOU
        '
        DataGridViewCellStyle25.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.BIKOU.DefaultCellStyle = DataGridViewCellStyle25
        Me.BIKOU.HeaderText = "備考"
        Me.BIKOU.MaxInputLength = 100
        Me.BIKOU.Name = "BIKOU"
        Me.BIKOU.Width = 200
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(23, 72)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(190, 19)
        Me.lblTargetYear.TabIndex = 14
        Me.lblTargetYear.Text = "年度 : 平成26年度"
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(666, 19)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 4
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRestore.Location = New System.Drawing.Point(366, 19)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(90, 35)
        Me.btnRestore.TabIndex = 1
        Me.btnRestore.Text = "復元"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'btnStore
        '
        Me.btnStore.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStore.Location = New System.Drawing.Point(266, 19)
        Me.btnStore.Name = "btnStore"
        Me.btnStore.Size = New System.Drawing.Size(90, 35)
        Me.btnStore.TabIndex = 0
        Me.btnStore.Text = "一時保存"
        Me.btnStore.UseVisualStyleBackColor = True
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 99)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(301, 21)
        Me.lblSchool.TabIndex = 15
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(14, 19)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(137, 29)
        Me.lblSystemTitle.TabIndex = 13
        Me.lblSystemTitle.Text = "交付申請"
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(766, 19)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 5
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(866, 19)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnFileOut.Location = New System.Drawing.Point(866, 67)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 8
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
        '
        'lblCertificateDay
        '
        Me.lblCertificateDay.AutoSize = True
        Me.lblCertificateDay.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCertificateDay.Location = New System.Drawing.Point(337, 135)
        Me.lblCertificateDay.Name = "lblCertificateDay"
        Me.lblCertificateDay.Size = New System.Drawing.Size(41, 12)
        Me.lblCertificateDay.TabIndex = 17
        Me.lblCertificateDay.Text = "申請日"
        '
        'dtpApplyDay
        '
        Me.dtpApplyDay.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtpApplyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpApplyDay.Location = New System.Drawing.Point(392, 133)
        Me.dtpApplyDay.Name = "dtpApplyDay"
        Me.dtpApplyDay.Size = New System.Drawing.Size(121, 19)
        Me.dtpApplyDay.TabIndex = 10
        '
        'lblCBunSyoNo
        '
        Me.lblCBunSyoNo.AutoSize = True
        Me.lblCBunSyoNo.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCBunSyoNo.Location = New System.Drawing.Point(25, 135)
        Me.lblCBunSyoNo.Name = "lblCBunSyoNo"
        Me.lblCBunSyoNo.Size = New System.Drawing.Size(77, 12)
        Me.lblCBunSyoNo.TabIndex = 16
        Me.lblCBunSyoNo.Text = "申請文書番号"
        '
        'txtCBunSyoNo
        '
        Me.txtCBunSyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCBunSyoNo.Location = New System.Drawing.Point(122, 133)
        Me.txtCBunSyoNo.MaxLength = 20
        Me.txtCBunSyoNo.Name = "txtCBunSyoNo"
        Me.txtCBunSyoNo.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNo.TabIndex = 9
        '
        'btnSum
        '
        Me.btnSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnSum.Location = New System.Drawing.Point(566, 19)
        Me.btnSum.Name = "btnSum"
        Me.btnSum.Size = New System.Drawing.Size(90, 35)
        Me.btnSum.TabIndex = 3
        Me.btnSum.Text = "集計"
        Me.btnSum.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClear.Location = New System.Drawing.Point(466, 19)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(90, 35)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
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
        Me.pnlKanendo.Location = New System.Drawing.Point(28, 588)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 104)
        Me.pnlKanendo.TabIndex = 12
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
        Me.txtBikou.TabIndex = 1
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(34, 46)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(29, 12)
        Me.lblBikou.TabIndex = 9
        Me.lblBikou.Text = "備考"
        '
        'lblApplySum
        '
        Me.lblApplySum.AutoSize = True
        Me.lblApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplySum.Location = New System.Drawing.Point(652, 14)
        Me.lblApplySum.Name = "lblApplySum"
        Me.lblApplySum.Size = New System.Drawing.Size(85, 12)
        Me.lblApplySum.TabIndex = 7
        Me.lblApplySum.Text = "申請金額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Window
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.Location = New System.Drawing.Point(498, 11)
        Me.txtKanendoSum.MaxLength = 10
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.Size = New System.Drawing.Size(107, 19)
        Me.txtKanendoSum.TabIndex = 0
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(419, 14)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(65, 12)
        Me.lblKanendoSum.TabIndex = 6
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtApplyAmount
        '
        Me.txtApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplyAmount.Location = New System.Drawing.Point(273, 11)
        Me.txtApplyAmount.Name = "txtApplyAmount"
        Me.txtApplyAmount.ReadOnly = True
        Me.txtApplyAmount.Size = New System.Drawing.Size(107, 19)
        Me.txtApplyAmount.TabIndex = 5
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
        Me.txtApplySum.TabIndex = 8
        Me.txtApplySum.TabStop = False
        Me.txtApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplyAmount
        '
        Me.lblApplyAmount.AutoSize = True
        Me.lblApplyAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplyAmount.Location = New System.Drawing.Point(208, 14)
        Me.lblApplyAmount.Name = "lblApplyAmount"
        Me.lblApplyAmount.Size = New System.Drawing.Size(53, 12)
        Me.lblApplyAmount.TabIndex = 4
        Me.lblApplyAmount.Text = "申請金額"
        '
        'lblItem_1
        '
        Me.lblItem_1.AutoSize = True
        Me.lblItem_1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblItem_1.Location = New System.Drawing.Point(34, 14)
        Me.lblItem_1.Name = "lblItem_1"
        Me.lblItem_1.Size = New System.Drawing.Size(41, 12)
        Me.lblItem_1.TabIndex = 2
        Me.lblItem_1.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(86, 11)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 3
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCancel.Location = New System.Drawing.Point(766, 67)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 35)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "申請取消し"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSCGD010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSum)
        Me.Controls.Add(Me.txtCBunSyoNo)
        Me.Controls.Add(Me.lblCBunSyoNo)
        Me.Controls.Add(Me.lblCertificateDay)
        Me.Controls.Add(Me.dtpApplyDay)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.dgvRegister)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnStore)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = FRM_ID
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
