Partial Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Column11CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column5CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column10CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column23CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column1CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column3CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column4CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column7CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column14CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column15CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column16CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column17CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim NENKANCellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column21CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim DECIDE_AMOUNTCellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim Column26CellStyle As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim FEESCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Column20CellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim Column25CellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim BIKOUCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnSum = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnStore = New System.Windows.Forms.Button()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.lblReportDay = New System.Windows.Forms.Label()
        Me.dtpReportDay = New System.Windows.Forms.DateTimePicker()
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.EDIT = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CERTIFICATION_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CREDIT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STUDENT_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FEES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KUBUN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NENKAN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DECIDE_AMOUNT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BIKOU = New System.Windows.Forms.DataGridViewTextBoxColumn()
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
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(14, 19)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(153, 29)
        Me.lblSystemTitle.TabIndex = 11
        Me.lblSystemTitle.Text = FRM_NAME
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 99)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 13
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(23, 72)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 12
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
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
        'lblReportDay
        '
        Me.lblReportDay.AutoSize = True
        Me.lblReportDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReportDay.Location = New System.Drawing.Point(31, 141)
        Me.lblReportDay.Name = "lblReportDay"
        Me.lblReportDay.Size = New System.Drawing.Size(49, 13)
        Me.lblReportDay.TabIndex = 14
        Me.lblReportDay.Text = "報告日"
        '
        'dtpReportDay
        '
        Me.dtpReportDay.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtpReportDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpReportDay.Location = New System.Drawing.Point(85, 137)
        Me.dtpReportDay.Name = "dtpReportDay"
        Me.dtpReportDay.Size = New System.Drawing.Size(121, 19)
        Me.dtpReportDay.TabIndex = 9
        '
        'dgvList
        '
        Me.dgvList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EDIT, Me.CERTIFICATION_ID, Me.STATUS, Me.CREDIT, Me.STUDENT_NAME, Me.SCHOOL_SYU, Me.FEES, Me.Column20, Me.Column25, Me.KUBUN, Me.Column11, Me.Column5, Me.Column10, Me.Column23, Me.Column1, Me.Column3, Me.Column4, Me.Column7, Me.Column14, Me.Column15, Me.Column16, Me.Column17, Me.NENKAN, Me.Column21, Me.DECIDE_AMOUNT, Me.Column26, Me.BIKOU})
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList.DefaultCellStyle = DataGridViewCellStyle15
        Me.dgvList.Location = New System.Drawing.Point(24, 162)
        Me.dgvList.Name = "dgvList"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvList.RowHeadersVisible = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        Me.dgvList.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(932, 381)
        Me.dgvList.TabIndex = 15
        '
        'EDIT
        '
        Me.EDIT.Frozen = True
        Me.EDIT.HeaderText = "詳細情報"
        Me.EDIT.Name = "EDIT"
        Me.EDIT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.EDIT.Text = "編集"
        Me.EDIT.Width = 50
        '
        'CERTIFICATION_ID
        '
        Me.CERTIFICATION_ID.Frozen = True
        Me.CERTIFICATION_ID.HeaderText = "認定番号"
        Me.CERTIFICATION_ID.Name = "CERTIFICATION_ID"
        Me.CERTIFICATION_ID.Width = 125
        '
        'STATUS
        '
        Me.STATUS.Frozen = True
        Me.STATUS.HeaderText = C_CATEGORY_STATUS
        Me.STATUS.Name = "STATUS"
        '
        'CREDIT
        '
        Me.CREDIT.Frozen = True
        Me.CREDIT.HeaderText = "単位制"
        Me.CREDIT.Name = "CREDIT"
        Me.CREDIT.Width = 70
        '
        'STUDENT_NAME
        '
        Me.STUDENT_NAME.Frozen = True
        Me.STUDENT_NAME.HeaderText = "生徒氏名"
        Me.STUDENT_NAME.Name = "STUDENT_NAME"
        '
        'SCHOOL_SYU
        '
        Me.SCHOOL_SYU.HeaderText = "学校種・課程等"
        Me.SCHOOL_SYU.Name = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Width = 200
        '
        'FEES
        '
        FEESCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        FEESCellStyle.Format = "\\#,0;\\-#,0"
        Me.FEES.DefaultCellStyle = FEESCellStyle
        Me.FEES.HeaderText = "授業料額（月額）"
        Me.FEES.Name = "FEES"
        Me.FEES.Width = 115
        '
        'Column20
        '
        Column20CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column20.DefaultCellStyle = Column20CellStyle
        Me.Column20.HeaderText = "残支給期間"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 80
        '
        'Column25
        '
        Column25CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column25.DefaultCellStyle = Column25CellStyle
        Me.Column25.HeaderText = "残支給単位"
        Me.Column25.Name = "Column25"
        Me.Column25.Width = 80
        '
        'KUBUN
        '
        Me.KUBUN.HeaderText = "区分"
        Me.KUBUN.Name = "KUBUN"
        Me.KUBUN.Width = 60
        '
        'Column11
        '
        Column11CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column11CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column11CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column11.DefaultCellStyle = Column11CellStyle
        Me.Column11.HeaderText = "4月"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 80
        '
        'Column5
        '
        Column5CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column5CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column5CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column5.DefaultCellStyle = Column5CellStyle
        Me.Column5.HeaderText = "5月"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 80
        '
        'Column10
        '
        Column10CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column10CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column10CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column10.DefaultCellStyle = Column10CellStyle
        Me.Column10.HeaderText = "6月"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 80
        '
        'Column23
        '
        Column23CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column23CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column23CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column23.DefaultCellStyle = Column23CellStyle
        Me.Column23.HeaderText = "7月"
        Me.Column23.Name = "Column23"
        Me.Column23.Width = 80
        '
        'Column1
        '
        Column1CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column1CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column1CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column1.DefaultCellStyle = Column1CellStyle
        Me.Column1.HeaderText = "8月"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 80
        '
        'Column3
        '
        Column3CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column3CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column3CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column3.DefaultCellStyle = Column3CellStyle
        Me.Column3.HeaderText = "9月"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 80
        '
        'Column4
        '
        Column4CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column4CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column4CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column4.DefaultCellStyle = Column4CellStyle
        Me.Column4.HeaderText = "10月"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 80
        '
        'Column7
        '
        Column7CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column7CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column7CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column7.DefaultCellStyle = Column7CellStyle
        Me.Column7.HeaderText = "11月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        'Column14
        '
        Column14CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column14CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column14CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column14.DefaultCellStyle = Column14CellStyle
        Me.Column14.HeaderText = "12月"
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 80
        '
        'Column15
        '
        Column15CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column15CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column15CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column15.DefaultCellStyle = Column15CellStyle
        Me.Column15.HeaderText = "1月"
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 80
        '
        'Column16
        '
        Column16CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column16CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column16CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column16.DefaultCellStyle = Column16CellStyle
        Me.Column16.HeaderText = "2月"
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 80
        '
        'Column17
        '
        Column17CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column17CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column17CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column17.DefaultCellStyle = Column17CellStyle
        Me.Column17.HeaderText = "3月"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 80
        '
        'NENKAN
        '
        NENKANCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        NENKANCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        NENKANCellStyle.Format = "\\#,0;\\-#,0"
        Me.NENKAN.DefaultCellStyle = NENKANCellStyle
        Me.NENKAN.HeaderText = "年間"
        Me.NENKAN.Name = "NENKAN"
        Me.NENKAN.Width = 80
        '
        'Column21
        '
        Column21CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column21CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column21CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column21.DefaultCellStyle = Column21CellStyle
        Me.Column21.HeaderText = "実績額"
        Me.Column21.Name = "Column21"
        '
        'DECIDE_AMOUNT
        '
        DECIDE_AMOUNTCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DECIDE_AMOUNTCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DECIDE_AMOUNTCellStyle.Format = "\\#,0;\\-#,0"
        Me.DECIDE_AMOUNT.DefaultCellStyle = DECIDE_AMOUNTCellStyle
        Me.DECIDE_AMOUNT.HeaderText = "交付決定額"
        Me.DECIDE_AMOUNT.Name = "DECIDE_AMOUNT"
        '
        'Column26
        '
        Column26CellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Column26CellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Column26CellStyle.Format = "\\#,0;\\-#,0"
        Me.Column26.DefaultCellStyle = Column26CellStyle
        Me.Column26.HeaderText = "不足額(不要額)"
        Me.Column26.Name = "Column26"
        '
        'BIKOU
        '
        BIKOUCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.BIKOU.DefaultCellStyle = BIKOUCellStyle
        Me.BIKOU.HeaderText = "備考"
        Me.BIKOU.MaxInputLength = 100
        Me.BIKOU.Name = "BIKOU"
        Me.BIKOU.Width = 300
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
        Me.pnlKanendo.Location = New System.Drawing.Point(25, 549)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 149)
        Me.pnlKanendo.TabIndex = 10
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtShortSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtApplyAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtDecideSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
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
        Me.txtStudentNum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtStudentNum.Location = New System.Drawing.Point(64, 10)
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
        Me.btnCancel.Location = New System.Drawing.Point(770, 67)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 35)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "申請取消し"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSCPR010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.dgvList)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.lblReportDay)
        Me.Controls.Add(Me.dtpReportDay)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnSum)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnStore)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = FRM_ID
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
