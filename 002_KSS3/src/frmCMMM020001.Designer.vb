<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMM020001
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Me.dgvMain = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.都道府県コード = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.種別ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.課程ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSchoolId = New System.Windows.Forms.TextBox()
        Me.cmbSettisya = New System.Windows.Forms.ComboBox()
        Me.cmbCourse = New System.Windows.Forms.ComboBox()
        Me.txtSchoolName = New System.Windows.Forms.TextBox()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.txtAddress3 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMonthFees = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtUnitFees = New System.Windows.Forms.TextBox()
        Me.chkSchoolInji = New System.Windows.Forms.CheckBox()
        Me.txtDaihyoYaku = New System.Windows.Forms.TextBox()
        Me.txtDaihyoSya = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbSchoolSyu = New System.Windows.Forms.ComboBox()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvMain
        '
        Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column16, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column15, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.都道府県コード, Me.Column14, Me.種別ID, Me.課程ID})
        Me.dgvMain.Location = New System.Drawing.Point(32, 79)
        Me.dgvMain.MultiSelect = False
        Me.dgvMain.Name = "dgvMain"
        Me.dgvMain.ReadOnly = True
        Me.dgvMain.RowHeadersVisible = False
        Me.dgvMain.RowTemplate.Height = 21
        Me.dgvMain.Size = New System.Drawing.Size(915, 379)
        Me.dgvMain.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "学校コード"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 70
        '
        'Column2
        '
        Me.Column2.HeaderText = "学校名称"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 150
        '
        'Column16
        '
        Me.Column16.HeaderText = "設置者区分"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.Width = 80
        '
        'Column3
        '
        Me.Column3.HeaderText = "設置者コード"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "設置者"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Width = 150
        '
        'Column5
        '
        Me.Column5.HeaderText = "設置者区分"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 80
        '
        'Column6
        '
        Me.Column6.HeaderText = "役職"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 80
        '
        'Column7
        '
        Me.Column7.HeaderText = "代表者"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "都道府県"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 70
        '
        'Column9
        '
        Me.Column9.HeaderText = "市区町村"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column15
        '
        Me.Column15.HeaderText = "以下住所"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 200
        '
        'Column10
        '
        Me.Column10.HeaderText = "学校種・課程等"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 200
        '
        'Column11
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Format = "C0"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column11.HeaderText = "月額授業料"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column12.HeaderText = "単位授業料"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column13
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column13.HeaderText = "学校印字"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 70
        '
        '都道府県コード
        '
        Me.都道府県コード.HeaderText = "都道府県コード"
        Me.都道府県コード.Name = "都道府県コード"
        Me.都道府県コード.ReadOnly = True
        Me.都道府県コード.Visible = False
        '
        'Column14
        '
        Me.Column14.HeaderText = "設置者区分ID"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Visible = False
        '
        '種別ID
        '
        Me.種別ID.HeaderText = "種別ID"
        Me.種別ID.Name = "種別ID"
        Me.種別ID.ReadOnly = True
        Me.種別ID.Visible = False
        '
        '課程ID
        '
        Me.課程ID.HeaderText = "課程ID"
        Me.課程ID.Name = "課程ID"
        Me.課程ID.ReadOnly = True
        Me.課程ID.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(27, 26)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(200, 35)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "学校マスタ"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(36, 494)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "学校名称"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(57, 587)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "住所"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(215, 520)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "学校種・課程等"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(45, 545)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "設置者"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(48, 628)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "代表者"
        '
        'txtSchoolId
        '
        Me.txtSchoolId.Enabled = False
        Me.txtSchoolId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolId.Location = New System.Drawing.Point(95, 491)
        Me.txtSchoolId.MaxLength = 4
        Me.txtSchoolId.Name = "txtSchoolId"
        Me.txtSchoolId.Size = New System.Drawing.Size(129, 19)
        Me.txtSchoolId.TabIndex = 1
        '
        'cmbSettisya
        '
        Me.cmbSettisya.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSettisya.FormattingEnabled = True
        Me.cmbSettisya.Location = New System.Drawing.Point(95, 542)
        Me.cmbSettisya.Name = "cmbSettisya"
        Me.cmbSettisya.Size = New System.Drawing.Size(399, 20)
        Me.cmbSettisya.TabIndex = 5
        '
        'cmbCourse
        '
        Me.cmbCourse.Enabled = False
        Me.cmbCourse.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbCourse.FormattingEnabled = True
        Me.cmbCourse.Items.AddRange(New Object() {"1：高等学校（全日制）", "2：高等学校（定時制）", "3：高等学校（通信制）", "4：中等教育学校（後期課程）", "5：特別支援学校（高等部）", "6：高等専門学校（１～３学年）", "7：専修学校（高等課程）昼間学科", "8：専修学校（一般課程）昼間学科", "9：専修学校（高等課程）夜間等学科", "10：専修学校（一般課程）夜間等学科", "11：専修学校（高等課程）通信制学科", "12：専修学校（一般課程）通信制学科", "13：各種学校（外国人学校）", "14：各種学校（その他）"})
        Me.cmbCourse.Location = New System.Drawing.Point(315, 516)
        Me.cmbCourse.Name = "cmbCourse"
        Me.cmbCourse.Size = New System.Drawing.Size(240, 20)
        Me.cmbCourse.TabIndex = 4
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolName.Location = New System.Drawing.Point(245, 491)
        Me.txtSchoolName.MaxLength = 60
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(310, 19)
        Me.txtSchoolName.TabIndex = 2
        '
        'txtAddress2
        '
        Me.txtAddress2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress2.Location = New System.Drawing.Point(230, 584)
        Me.txtAddress2.MaxLength = 100
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(201, 19)
        Me.txtAddress2.TabIndex = 7
        '
        'txtAddress3
        '
        Me.txtAddress3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress3.Location = New System.Drawing.Point(437, 584)
        Me.txtAddress3.MaxLength = 100
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(286, 19)
        Me.txtAddress3.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label6.Location = New System.Drawing.Point(24, 653)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "月額授業料"
        '
        'txtMonthFees
        '
        Me.txtMonthFees.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtMonthFees.Location = New System.Drawing.Point(95, 650)
        Me.txtMonthFees.MaxLength = 7
        Me.txtMonthFees.Name = "txtMonthFees"
        Me.txtMonthFees.Size = New System.Drawing.Size(104, 19)
        Me.txtMonthFees.TabIndex = 11
        Me.txtMonthFees.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label7.Location = New System.Drawing.Point(228, 653)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "単位授業料"
        '
        'txtUnitFees
        '
        Me.txtUnitFees.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtUnitFees.Location = New System.Drawing.Point(299, 650)
        Me.txtUnitFees.MaxLength = 6
        Me.txtUnitFees.Name = "txtUnitFees"
        Me.txtUnitFees.Size = New System.Drawing.Size(104, 19)
        Me.txtUnitFees.TabIndex = 12
        Me.txtUnitFees.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkSchoolInji
        '
        Me.chkSchoolInji.AutoSize = True
        Me.chkSchoolInji.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.chkSchoolInji.Location = New System.Drawing.Point(409, 652)
        Me.chkSchoolInji.Name = "chkSchoolInji"
        Me.chkSchoolInji.Size = New System.Drawing.Size(72, 16)
        Me.chkSchoolInji.TabIndex = 13
        Me.chkSchoolInji.Text = "学校印字"
        Me.chkSchoolInji.UseVisualStyleBackColor = True
        '
        'txtDaihyoYaku
        '
        Me.txtDaihyoYaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoYaku.Location = New System.Drawing.Point(95, 625)
        Me.txtDaihyoYaku.MaxLength = 20
        Me.txtDaihyoYaku.Name = "txtDaihyoYaku"
        Me.txtDaihyoYaku.Size = New System.Drawing.Size(129, 19)
        Me.txtDaihyoYaku.TabIndex = 9
        '
        'txtDaihyoSya
        '
        Me.txtDaihyoSya.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoSya.Location = New System.Drawing.Point(230, 625)
        Me.txtDaihyoSya.MaxLength = 20
        Me.txtDaihyoSya.Name = "txtDaihyoSya"
        Me.txtDaihyoSya.Size = New System.Drawing.Size(201, 19)
        Me.txtDaihyoSya.TabIndex = 10
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(617, 634)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
        Me.btnUpdate.TabIndex = 14
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(846, 634)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 16
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label9.Location = New System.Drawing.Point(93, 476)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "（コード）"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label10.Location = New System.Drawing.Point(243, 476)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 12)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "（学校名称）"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label11.Location = New System.Drawing.Point(93, 570)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "（都道府県）"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label12.Location = New System.Drawing.Point(230, 570)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(77, 12)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "（市区町村）"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label13.Location = New System.Drawing.Point(93, 610)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "（役職）"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label14.Location = New System.Drawing.Point(228, 610)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "（氏名）"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label15.Location = New System.Drawing.Point(26, 519)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 12)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "設置者区分"
        '
        'cmbSchoolSyu
        '
        Me.cmbSchoolSyu.Enabled = False
        Me.cmbSchoolSyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSchoolSyu.FormattingEnabled = True
        Me.cmbSchoolSyu.Items.AddRange(New Object() {"1：国立", "4：市町村立"})
        Me.cmbSchoolSyu.Location = New System.Drawing.Point(95, 516)
        Me.cmbSchoolSyu.Name = "cmbSchoolSyu"
        Me.cmbSchoolSyu.Size = New System.Drawing.Size(104, 20)
        Me.cmbSchoolSyu.TabIndex = 3
        '
        'txtAddress1
        '
        Me.txtAddress1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress1.Location = New System.Drawing.Point(95, 584)
        Me.txtAddress1.MaxLength = 100
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(129, 19)
        Me.txtAddress1.TabIndex = 6
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label18.Location = New System.Drawing.Point(434, 570)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(77, 12)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "（以下住所）"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(723, 634)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(100, 35)
        Me.btnDelete.TabIndex = 15
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmCMMM020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtAddress1)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.cmbSchoolSyu)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.txtDaihyoSya)
        Me.Controls.Add(Me.txtDaihyoYaku)
        Me.Controls.Add(Me.chkSchoolInji)
        Me.Controls.Add(Me.txtUnitFees)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtMonthFees)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtAddress3)
        Me.Controls.Add(Me.txtAddress2)
        Me.Controls.Add(Me.txtSchoolName)
        Me.Controls.Add(Me.cmbCourse)
        Me.Controls.Add(Me.cmbSettisya)
        Me.Controls.Add(Me.txtSchoolId)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvMain)
        Me.Name = "frmCMMM020001"
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolId As System.Windows.Forms.TextBox
    Friend WithEvents cmbSettisya As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCourse As System.Windows.Forms.ComboBox
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMonthFees As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtUnitFees As System.Windows.Forms.TextBox
    Friend WithEvents chkSchoolInji As System.Windows.Forms.CheckBox
    Friend WithEvents txtDaihyoYaku As System.Windows.Forms.TextBox
    Friend WithEvents txtDaihyoSya As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolSyu As System.Windows.Forms.ComboBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 都道府県コード As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 種別ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 課程ID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
