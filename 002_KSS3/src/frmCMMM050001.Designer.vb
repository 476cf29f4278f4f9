<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMM050001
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.cmbSchoolCycle = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.cmbSchoolSyu = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.txtDaihyoSya = New System.Windows.Forms.TextBox
        Me.txtDaihyoYaku = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkSchoolInji = New System.Windows.Forms.CheckBox
        Me.txtUnitFees = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtMonthFees = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtAddress3 = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.txtSchoolName = New System.Windows.Forms.TextBox
        Me.cmbCourse = New System.Windows.Forms.ComboBox
        Me.cmbSettisya = New System.Windows.Forms.ComboBox
        Me.txtSchoolId = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.dgvMain = New System.Windows.Forms.DataGridView
        Me.cmbTDFK = New System.Windows.Forms.ComboBox
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.都道府県コード = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.種別ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.課程ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.周期ID = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbSchoolCycle
        '
        Me.cmbSchoolCycle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSchoolCycle.FormattingEnabled = True
        Me.cmbSchoolCycle.Items.AddRange(New Object() {"", "A | 4月", "B | 9月"})
        Me.cmbSchoolCycle.Location = New System.Drawing.Point(609, 507)
        Me.cmbSchoolCycle.Name = "cmbSchoolCycle"
        Me.cmbSchoolCycle.Size = New System.Drawing.Size(102, 20)
        Me.cmbSchoolCycle.TabIndex = 57
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label18.Location = New System.Drawing.Point(461, 423)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(77, 12)
        Me.Label18.TabIndex = 75
        Me.Label18.Text = "（以下住所）"
        '
        'txtAddress1
        '
        Me.txtAddress1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress1.Location = New System.Drawing.Point(83, 437)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(129, 19)
        Me.txtAddress1.TabIndex = 48
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label17.Location = New System.Drawing.Point(23, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(89, 12)
        Me.Label17.TabIndex = 74
        Me.Label17.Text = "都道府県コード"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(200, 35)
        Me.Label16.TabIndex = 73
        Me.Label16.Text = "学校マスタ"
        '
        'cmbSchoolSyu
        '
        Me.cmbSchoolSyu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSchoolSyu.FormattingEnabled = True
        Me.cmbSchoolSyu.Items.AddRange(New Object() {"1：国立", "4：市町村立"})
        Me.cmbSchoolSyu.Location = New System.Drawing.Point(537, 392)
        Me.cmbSchoolSyu.Name = "cmbSchoolSyu"
        Me.cmbSchoolSyu.Size = New System.Drawing.Size(129, 20)
        Me.cmbSchoolSyu.TabIndex = 46
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label15.Location = New System.Drawing.Point(490, 396)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(41, 12)
        Me.Label15.TabIndex = 72
        Me.Label15.Text = "学校種"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label14.Location = New System.Drawing.Point(233, 571)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 71
        Me.Label14.Text = "（氏名）"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label13.Location = New System.Drawing.Point(86, 571)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 12)
        Me.Label13.TabIndex = 70
        Me.Label13.Text = "（役職）"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label12.Location = New System.Drawing.Point(232, 423)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 12)
        Me.Label12.TabIndex = 69
        Me.Label12.Text = "（市町村）"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label11.Location = New System.Drawing.Point(82, 422)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "（都道府県）"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label10.Location = New System.Drawing.Point(232, 378)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(77, 12)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "（学校名称）"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label9.Location = New System.Drawing.Point(82, 378)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 12)
        Me.Label9.TabIndex = 66
        Me.Label9.Text = "（コード）"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(666, 568)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 63
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(540, 568)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
        Me.btnUpdate.TabIndex = 62
        Me.btnUpdate.Text = "登録"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'txtDaihyoSya
        '
        Me.txtDaihyoSya.Enabled = False
        Me.txtDaihyoSya.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoSya.Location = New System.Drawing.Point(235, 584)
        Me.txtDaihyoSya.Name = "txtDaihyoSya"
        Me.txtDaihyoSya.Size = New System.Drawing.Size(249, 19)
        Me.txtDaihyoSya.TabIndex = 60
        '
        'txtDaihyoYaku
        '
        Me.txtDaihyoYaku.Enabled = False
        Me.txtDaihyoYaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoYaku.Location = New System.Drawing.Point(85, 584)
        Me.txtDaihyoYaku.Name = "txtDaihyoYaku"
        Me.txtDaihyoYaku.Size = New System.Drawing.Size(129, 19)
        Me.txtDaihyoYaku.TabIndex = 59
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label8.Location = New System.Drawing.Point(538, 509)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "周期"
        '
        'chkSchoolInji
        '
        Me.chkSchoolInji.AutoSize = True
        Me.chkSchoolInji.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.chkSchoolInji.Location = New System.Drawing.Point(335, 509)
        Me.chkSchoolInji.Name = "chkSchoolInji"
        Me.chkSchoolInji.Size = New System.Drawing.Size(72, 16)
        Me.chkSchoolInji.TabIndex = 56
        Me.chkSchoolInji.Text = "学校印字"
        Me.chkSchoolInji.UseVisualStyleBackColor = True
        '
        'txtUnitFees
        '
        Me.txtUnitFees.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtUnitFees.Location = New System.Drawing.Point(609, 477)
        Me.txtUnitFees.Name = "txtUnitFees"
        Me.txtUnitFees.Size = New System.Drawing.Size(104, 19)
        Me.txtUnitFees.TabIndex = 55
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label7.Location = New System.Drawing.Point(538, 480)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 12)
        Me.Label7.TabIndex = 64
        Me.Label7.Text = "単位授業料"
        '
        'txtMonthFees
        '
        Me.txtMonthFees.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtMonthFees.Location = New System.Drawing.Point(404, 477)
        Me.txtMonthFees.Name = "txtMonthFees"
        Me.txtMonthFees.Size = New System.Drawing.Size(104, 19)
        Me.txtMonthFees.TabIndex = 54
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label6.Location = New System.Drawing.Point(333, 480)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 61
        Me.Label6.Text = "月額授業料"
        '
        'txtAddress3
        '
        Me.txtAddress3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress3.Location = New System.Drawing.Point(453, 437)
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(286, 19)
        Me.txtAddress3.TabIndex = 52
        '
        'txtAddress2
        '
        Me.txtAddress2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtAddress2.Location = New System.Drawing.Point(234, 437)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(201, 19)
        Me.txtAddress2.TabIndex = 50
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolName.Location = New System.Drawing.Point(234, 393)
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(217, 19)
        Me.txtSchoolName.TabIndex = 44
        '
        'cmbCourse
        '
        Me.cmbCourse.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbCourse.FormattingEnabled = True
        Me.cmbCourse.Items.AddRange(New Object() {"1：高等学校（全日制）", "2：高等学校（定時制）", "3：高等学校（通信制）", "4：中等教育学校（後期課程）", "5：特別支援学校（高等部）", "6：高等専門学校（１～３学年）", "7：専修学校（高等課程）昼間学科", "8：専修学校（一般課程）昼間学科", "9：専修学校（高等課程）夜間等学科", "10：専修学校（一般課程）夜間等学科", "11：専修学校（高等課程）通信制学科", "12：専修学校（一般課程）通信制学科", "13：各種学校（外国人学校）", "14：各種学校（その他）"})
        Me.cmbCourse.Location = New System.Drawing.Point(83, 472)
        Me.cmbCourse.Name = "cmbCourse"
        Me.cmbCourse.Size = New System.Drawing.Size(214, 20)
        Me.cmbCourse.TabIndex = 53
        '
        'cmbSettisya
        '
        Me.cmbSettisya.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSettisya.FormattingEnabled = True
        Me.cmbSettisya.Location = New System.Drawing.Point(85, 537)
        Me.cmbSettisya.Name = "cmbSettisya"
        Me.cmbSettisya.Size = New System.Drawing.Size(399, 20)
        Me.cmbSettisya.TabIndex = 58
        '
        'txtSchoolId
        '
        Me.txtSchoolId.Enabled = False
        Me.txtSchoolId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolId.Location = New System.Drawing.Point(84, 393)
        Me.txtSchoolId.Name = "txtSchoolId"
        Me.txtSchoolId.Size = New System.Drawing.Size(129, 19)
        Me.txtSchoolId.TabIndex = 43
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(26, 587)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "代表者"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(26, 540)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "設置者"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(24, 475)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "課程等"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(25, 439)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "住所"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(25, 396)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "学校名称"
        '
        'dgvMain
        '
        Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column15, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.都道府県コード, Me.種別ID, Me.課程ID, Me.周期ID})
        Me.dgvMain.Location = New System.Drawing.Point(18, 105)
        Me.dgvMain.MultiSelect = False
        Me.dgvMain.Name = "dgvMain"
        Me.dgvMain.ReadOnly = True
        Me.dgvMain.RowHeadersVisible = False
        Me.dgvMain.RowTemplate.Height = 21
        Me.dgvMain.Size = New System.Drawing.Size(964, 250)
        Me.dgvMain.TabIndex = 41
        '
        'cmbTDFK
        '
        Me.cmbTDFK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbTDFK.FormattingEnabled = True
        Me.cmbTDFK.Location = New System.Drawing.Point(116, 79)
        Me.cmbTDFK.Name = "cmbTDFK"
        Me.cmbTDFK.Size = New System.Drawing.Size(154, 20)
        Me.cmbTDFK.TabIndex = 40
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
        Me.Column2.Width = 200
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
        '
        'Column5
        '
        Me.Column5.HeaderText = "学校種"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "役職"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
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
        Me.Column9.Width = 150
        '
        'Column15
        '
        Me.Column15.HeaderText = "住所"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 150
        '
        'Column10
        '
        Me.Column10.HeaderText = "課程等"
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
        'Column14
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column14.HeaderText = "周期"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 50
        '
        '都道府県コード
        '
        Me.都道府県コード.HeaderText = "都道府県コード"
        Me.都道府県コード.Name = "都道府県コード"
        Me.都道府県コード.ReadOnly = True
        Me.都道府県コード.Visible = False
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
        '周期ID
        '
        Me.周期ID.HeaderText = "周期ID"
        Me.周期ID.Name = "周期ID"
        Me.周期ID.ReadOnly = True
        Me.周期ID.Visible = False
        '
        'frmCMMM050001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1007, 616)
        Me.Controls.Add(Me.cmbSchoolCycle)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.txtAddress1)
        Me.Controls.Add(Me.Label17)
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
        Me.Controls.Add(Me.Label8)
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
        Me.Controls.Add(Me.cmbTDFK)
        Me.Name = "frmCMMM050001"
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSchoolCycle As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolSyu As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents txtDaihyoSya As System.Windows.Forms.TextBox
    Friend WithEvents txtDaihyoYaku As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkSchoolInji As System.Windows.Forms.CheckBox
    Friend WithEvents txtUnitFees As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMonthFees As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAddress3 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents cmbCourse As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSettisya As System.Windows.Forms.ComboBox
    Friend WithEvents txtSchoolId As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents cmbTDFK As System.Windows.Forms.ComboBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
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
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 都道府県コード As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 種別ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 課程ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 周期ID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
