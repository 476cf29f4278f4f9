Partial Class frmSCGD020001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnStore = New System.Windows.Forms.Button()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.btnSum = New System.Windows.Forms.Button()
        Me.txtCBunSyoNo = New System.Windows.Forms.TextBox()
        Me.lblCBunSyoNo = New System.Windows.Forms.Label()
        Me.lblApplyDay = New System.Windows.Forms.Label()
        Me.dtpApplyDay = New System.Windows.Forms.DateTimePicker()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.dgvRegister = New System.Windows.Forms.DataGridView()
        Me.EDIT = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CERTIFICATION_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CREDIT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STUDENT_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FEES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UNITS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PRE_DECIDE_SUM = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.lblItem_1 = New System.Windows.Forms.Label()
        Me.txtStudentNum = New System.Windows.Forms.TextBox()
        Me.lblModifyKbn = New System.Windows.Forms.Label()
        Me.txtModifyKbn = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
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
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 99)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 15
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(14, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(199, 29)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "変更交付申請"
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
        'txtCBunSyoNo
        '
        Me.txtCBunSyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNo.Location = New System.Drawing.Point(232, 133)
        Me.txtCBunSyoNo.MaxLength = 20
        Me.txtCBunSyoNo.Name = "txtCBunSyoNo"
        Me.txtCBunSyoNo.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNo.TabIndex = 9
        '
        'lblCBunSyoNo
        '
        Me.lblCBunSyoNo.AutoSize = True
        Me.lblCBunSyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCBunSyoNo.Location = New System.Drawing.Point(135, 135)
        Me.lblCBunSyoNo.Name = "lblCBunSyoNo"
        Me.lblCBunSyoNo.Size = New System.Drawing.Size(91, 13)
        Me.lblCBunSyoNo.TabIndex = 19
        Me.lblCBunSyoNo.Text = "申請文書番号"
        '
        'lblApplyDay
        '
        Me.lblApplyDay.AutoSize = True
        Me.lblApplyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplyDay.Location = New System.Drawing.Point(447, 135)
        Me.lblApplyDay.Name = "lblApplyDay"
        Me.lblApplyDay.Size = New System.Drawing.Size(49, 13)
        Me.lblApplyDay.TabIndex = 18
        Me.lblApplyDay.Text = "申請日"
        '
        'dtpApplyDay
        '
        Me.dtpApplyDay.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtpApplyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpApplyDay.Location = New System.Drawing.Point(502, 133)
        Me.dtpApplyDay.Name = "dtpApplyDay"
        Me.dtpApplyDay.Size = New System.Drawing.Size(121, 19)
        Me.dtpApplyDay.TabIndex = 10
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
        'dgvRegister
        '
        Me.dgvRegister.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvRegister.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle32
        Me.dgvRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EDIT, Me.CERTIFICATION_ID, Me.STATUS, Me.CREDIT, Me.STUDENT_NAME, Me.SCHOOL_SYU, Me.FEES, Me.UNITS, Me.PRE_DECIDE_SUM, Me.APPLY_SUM, Me.KUBUN, Me.NENKAN, Me.APPLY_1, Me.APPLY_2, Me.APPLY_3, Me.APPLY_4, Me.APPLY_5, Me.APPLY_6, Me.APPLY_7, Me.APPLY_8, Me.APPLY_9, Me.APPLY_10, Me.APPLY_11, Me.APPLY_12, Me.BIKOU})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegister.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvRegister.Location = New System.Drawing.Point(28, 162)
        Me.dgvRegister.Name = "dgvRegister"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvRegister.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        Me.dgvRegister.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvRegister.RowTemplate.Height = 21
        Me.dgvRegister.Size = New System.Drawing.Size(932, 379)
        Me.dgvRegister.TabIndex = 11
        '
        'EDIT
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.EDIT.DefaultCellStyle = DataGridViewCellStyle1
        Me.EDIT.Frozen = True
        Me.EDIT.HeaderText = "詳細情報"
        Me.EDIT.Name = "EDIT"
        Me.EDIT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.EDIT.Text = "編集"
        Me.EDIT.Width = 50
        '
        'CERTIFICATION_ID
        '
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CERTIFICATION_ID.DefaultCellStyle = DataGridViewCellStyle5
        Me.CERTIFICATION_ID.Frozen = True
        Me.CERTIFICATION_ID.HeaderText = "認定番号"
        Me.CERTIFICATION_ID.Name = "CERTIFICATION_ID"
        Me.CERTIFICATION_ID.Width = 125
        '
        'STATUS
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.STATUS.DefaultCellStyle = DataGridViewCellStyle6
        Me.STATUS.Frozen = True
        Me.STATUS.HeaderText = C_CATEGORY_STATUS
        Me.STATUS.Name = "STATUS"
        '
        'CREDIT
        '
        DataGridViewCellStyle7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CREDIT.DefaultCellStyle = DataGridViewCellStyle7
        Me.CREDIT.Frozen = True
        Me.CREDIT.HeaderText = "単位制"
        Me.CREDIT.Name = "CREDIT"
        Me.CREDIT.Width = 70
        '
        'STUDENT_NAME
        '
        DataGridViewCellStyle8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.STUDENT_NAME.DefaultCellStyle = DataGridViewCellStyle8
        Me.STUDENT_NAME.Frozen = True
        Me.STUDENT_NAME.HeaderText = "生徒氏名"
        Me.STUDENT_NAME.Name = "STUDENT_NAME"
        '
        'SCHOOL_SYU
        '
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SCHOOL_SYU.DefaultCellStyle = DataGridViewCellStyle9
        Me.SCHOOL_SYU.HeaderText = "学校種・課程等"
        Me.SCHOOL_SYU.Name = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Width = 200
        '
        'FEES
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle10.Format = "\\#,0;\\-#,0"
        Me.FEES.DefaultCellStyle = DataGridViewCellStyle10
        Me.FEES.HeaderText = "授業料額（月額）"
        Me.FEES.Name = "FEES"
        Me.FEES.Width = 115
        '
        'UNITS
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UNITS.DefaultCellStyle = DataGridViewCellStyle11
        Me.UNITS.HeaderText = "単位数"
        Me.UNITS.Name = "UNITS"
        Me.UNITS.Width = 80
        '
        'PRE_DECIDE_SUM
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle12.Format = "\\#,0;\\-#,0"
        Me.PRE_DECIDE_SUM.DefaultCellStyle = DataGridViewCellStyle12
        Me.PRE_DECIDE_SUM.HeaderText = "既交付決定額（個人）"
        Me.PRE_DECIDE_SUM.Name = "PRE_DECIDE_SUM"
        '
        'APPLY_SUM
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle13.Format = "\\#,0;\\-#,0"
        Me.APPLY_SUM.DefaultCellStyle = DataGridViewCellStyle13
        Me.APPLY_SUM.HeaderText = "変更交付金額合計"
        Me.APPLY_SUM.Name = "APPLY_SUM"
        Me.APPLY_SUM.Width = 110
        '
        'KUBUN
        '
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.KUBUN.DefaultCellStyle = DataGridViewCellStyle14
        Me.KUBUN.HeaderText = "区分"
        Me.KUBUN.Name = "KUBUN"
        Me.KUBUN.Width = 60
        '
        'NENKAN
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.Format = "\\#,0;\\-#,0"
        Me.NENKAN.DefaultCellStyle = DataGridViewCellStyle15
        Me.NENKAN.HeaderText = "年間"
        Me.NENKAN.Name = "NENKAN"
        Me.NENKAN.Width = 80
        '
        'APPLY_1
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle16.Format = "\\#,0;\\-#,0"
        Me.APPLY_1.DefaultCellStyle = DataGridViewCellStyle16
        Me.APPLY_1.HeaderText = "4月"
        Me.APPLY_1.Name = "APPLY_1"
        Me.APPLY_1.Width = 80
        '
        'APPLY_2
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle17.Format = "\\#,0;\\-#,0"
        Me.APPLY_2.DefaultCellStyle = DataGridViewCellStyle17
        Me.APPLY_2.HeaderText = "5月"
        Me.APPLY_2.Name = "APPLY_2"
        Me.APPLY_2.Width = 80
        '
        'APPLY_3
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle18.Format = "\\#,0;\\-#,0"
        Me.APPLY_3.DefaultCellStyle = DataGridViewCellStyle18
        Me.APPLY_3.HeaderText = "6月"
        Me.APPLY_3.Name = "APPLY_3"
        Me.APPLY_3.Width = 80
        '
        'APPLY_4
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle19.Format = "\\#,0;\\-#,0"
        Me.APPLY_4.DefaultCellStyle = DataGridViewCellStyle19
        Me.APPLY_4.HeaderText = "7月"
        Me.APPLY_4.Name = "APPLY_4"
        Me.APPLY_4.Width = 80
        '
        'APPLY_5
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle20.Format = "\\#,0;\\-#,0"
        Me.APPLY_5.DefaultCellStyle = DataGridViewCellStyle20
        Me.APPLY_5.HeaderText = "8月"
        Me.APPLY_5.Name = "APPLY_5"
        Me.APPLY_5.Width = 80
        '
        'APPLY_6
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.Format = "\\#,0;\\-#,0"
        Me.APPLY_6.DefaultCellStyle = DataGridViewCellStyle21
        Me.APPLY_6.HeaderText = "9月"
        Me.APPLY_6.Name = "APPLY_6"
        Me.APPLY_6.Width = 80
        '
        'APPLY_7
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle22.Format = "\\#,0;\\-#,0"
        Me.APPLY_7.DefaultCellStyle = DataGridViewCellStyle22
        Me.APPLY_7.HeaderText = "10月"
        Me.APPLY_7.Name = "APPLY_7"
        Me.APPLY_7.Width = 80
        '
        'APPLY_8
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle23.Format = "\\#,0;\\-#,0"
        Me.APPLY_8.DefaultCellStyle = DataGridViewCellStyle23
        Me.APPLY_8.HeaderText = "11月"
        Me.APPLY_8.Name = "APPLY_8"
        Me.APPLY_8.Width = 80
        '
        'APPLY_9
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle24.Format = "\\#,0;\\-#,0"
        Me.APPLY_9.DefaultCellStyle = DataGridViewCellStyle24
        Me.APPLY_9.HeaderText = "12月"
        Me.APPLY_9.Name = "APPLY_9"
        Me.APPLY_9.Width = 80
        '
        'APPLY_10
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle25.Format = "\\#,0;\\-#,0"
        Me.APPLY_10.DefaultCellStyle = DataGridViewCellStyle25
        Me.APPLY_10.HeaderText = "1月"
        Me.APPLY_10.Name = "APPLY_10"
        Me.APPLY_10.Width = 80
        '
        'APPLY_11
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle26.Format = "\\#,0;\\-#,0"
        Me.APPLY_11.DefaultCellStyle = DataGridViewCellStyle26
        Me.APPLY_11.HeaderText = "2月"
        Me.APPLY_11.Name = "APPLY_11"
        Me.APPLY_11.Width = 80
        '
        'APPLY_12
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle27.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle27.Format = "\\#,0;\\-#,0"
        Me.APPLY_12.DefaultCellStyle = DataGridViewCellStyle27
        Me.APPLY_12.HeaderText = "3月"
        Me.APPLY_12.Name = "APPLY_12"
        Me.APPLY_12.Width = 80
        '
        'BIKOU
        '
        DataGridViewCellStyle28.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.BIKOU.DefaultCellStyle = DataGridViewCellStyle28
        Me.BIKOU.HeaderText = "備考"
        Me.BIKOU.MaxInputLength = 100
        Me.BIKOU.Name = "BIKOU"
        Me.BIKOU.Width = 200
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
        Me.pnlKanendo.Controls.Add(Me.lblItem_1)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(28, 551)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(932, 146)
        Me.pnlKanendo.TabIndex = 12
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBikou.Location = New System.Drawing.Point(86, 88)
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
        Me.lblBikou.Location = New System.Drawing.Point(34, 88)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(29, 12)
        Me.lblBikou.TabIndex = 13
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
        Me.txtKanendoSum.TabIndex = 0
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(494, 63)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(65, 12)
        Me.lblKanendoSum.TabIndex = 12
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
        Me.txtChgApplyAmount.TabIndex = 11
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
        Me.lblChgApplyAmount.TabIndex = 10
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
        Me.lblBalance.TabIndex = 8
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
        Me.txtChgApplySum.TabIndex = 7
        Me.txtChgApplySum.TabStop = False
        Me.txtChgApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblChgApplySum
        '
        Me.lblChgApplySum.AutoSize = True
        Me.lblChgApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblChgApplySum.Location = New System.Drawing.Point(424, 13)
        Me.lblChgApplySum.Name = "lblChgApplySum"
        Me.lblChgApplySum.Size = New System.Drawing.Size(132, 13)
        Me.lblChgApplySum.TabIndex = 6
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
        Me.txtPreDecideAmount.TabIndex = 5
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
        Me.txtBalance.TabIndex = 9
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
        Me.lblPreDecideAmount.TabIndex = 4
        Me.lblPreDecideAmount.Text = "既交付決定額"
        Me.lblPreDecideAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblItem_1
        '
        Me.lblItem_1.AutoSize = True
        Me.lblItem_1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblItem_1.Location = New System.Drawing.Point(34, 13)
        Me.lblItem_1.Name = "lblItem_1"
        Me.lblItem_1.Size = New System.Drawing.Size(41, 12)
        Me.lblItem_1.TabIndex = 2
        Me.lblItem_1.Text = "生徒数"
        Me.lblItem_1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(86, 10)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 3
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblModifyKbn
        '
        Me.lblModifyKbn.AutoSize = True
        Me.lblModifyKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblModifyKbn.Location = New System.Drawing.Point(25, 135)
        Me.lblModifyKbn.Name = "lblModifyKbn"
        Me.lblModifyKbn.Size = New System.Drawing.Size(35, 13)
        Me.lblModifyKbn.TabIndex = 16
        Me.lblModifyKbn.Text = "区分"
        '
        'txtModifyKbn
        '
        Me.txtModifyKbn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtModifyKbn.Location = New System.Drawing.Point(65, 133)
        Me.txtModifyKbn.MaxLength = 40
        Me.txtModifyKbn.Name = "txtModifyKbn"
        Me.txtModifyKbn.ReadOnly = True
        Me.txtModifyKbn.Size = New System.Drawing.Size(39, 19)
        Me.txtModifyKbn.TabIndex = 17
        Me.txtModifyKbn.TabStop = False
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
        'frmSCGD020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtModifyKbn)
        Me.Controls.Add(Me.lblModifyKbn)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.dgvRegister)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtCBunSyoNo)
        Me.Controls.Add(Me.lblCBunSyoNo)
        Me.Controls.Add(Me.lblApplyDay)
        Me.Controls.Add(Me.dtpApplyDay)
        Me.Controls.Add(Me.btnSum)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnStore)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.Label12)
        Me.Name = FRM_ID
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
