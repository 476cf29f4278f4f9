<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPRRA010002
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
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView()
        Me.Column20 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit7 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnDecideFront = New System.Windows.Forms.Button()
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecideEnd = New System.Windows.Forms.Button()
        Me.btnDecideBack = New System.Windows.Forms.Button()
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit6 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.chkShinseiShinaiHito = New System.Windows.Forms.CheckBox()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(17, 20)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(186, 27)
        Me.lblSystemTitle.TabIndex = 75
        Me.lblSystemTitle.Text = "詳細情報変更"
        '
        'dgvEdit5
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column20, Me.DataGridViewTextBoxColumn10, Me.Column13, Me.Column22, Me.Column21, Me.Column14})
        Me.dgvEdit5.Location = New System.Drawing.Point(12, 360)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(773, 73)
        Me.dgvEdit5.TabIndex = 9
        '
        'Column20
        '
        DataGridViewCellStyle1 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle1.NullValue = Nothing
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column20.HeaderText = "保護者1の所得確認"
        Me.Column20.Name = "Column20"
        Me.Column20.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column20.Width = 148
        '
        'DataGridViewTextBoxColumn10
        '
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C0"
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn10.HeaderText = "保護者1の市町村民税所得割額"
        Me.DataGridViewTextBoxColumn10.MaxInputLength = 7
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 118
        '
        'Column13
        '
        DataGridViewCellStyle7 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column13.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column13.MaxInputLength = 7
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 118
        '
        'Column22
        '
        Me.Column22.HeaderText = "保護者2の所得確認"
        Me.Column22.Name = "Column22"
        Me.Column22.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column22.Width = 148
        '
        'Column21
        '
        DataGridViewCellStyle8 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C0"
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column21.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column21.MaxInputLength = 7
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 118
        '
        'Column14
        '
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column14.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column14.MaxInputLength = 7
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 118
        '
        'dgvEdit7
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit7.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgvEdit7.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit7.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn5})
        Me.dgvEdit7.Location = New System.Drawing.Point(12, 507)
        Me.dgvEdit7.Name = "dgvEdit7"
        Me.dgvEdit7.RowHeadersVisible = False
        Me.dgvEdit7.RowTemplate.Height = 21
        Me.dgvEdit7.Size = New System.Drawing.Size(773, 57)
        Me.dgvEdit7.TabIndex = 10
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "備考"
        Me.DataGridViewTextBoxColumn5.MaxInputLength = 300
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 500
        '
        'btnDecideFront
        '
        Me.btnDecideFront.Location = New System.Drawing.Point(314, 23)
        Me.btnDecideFront.Name = "btnDecideFront"
        Me.btnDecideFront.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideFront.TabIndex = 0
        Me.btnDecideFront.Text = "反映して戻る"
        Me.btnDecideFront.UseVisualStyleBackColor = True
        '
        'dgvEdit2
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle17
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.dgvEdit2.Location = New System.Drawing.Point(12, 144)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(773, 55)
        Me.dgvEdit2.TabIndex = 5
        '
        'Column5
        '
        Me.Column5.HeaderText = "住所"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column5.Width = 400
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column6.Width = 300
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle18.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvEdit1.DefaultCellStyle = DataGridViewCellStyle18
        Me.dgvEdit1.Location = New System.Drawing.Point(12, 78)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(773, 58)
        Me.dgvEdit1.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "認定番号(仮)"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 200
        '
        'Column3
        '
        Me.Column3.HeaderText = "ふりがな"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.Width = 250
        '
        'Column4
        '
        Me.Column4.HeaderText = "生年月日"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(692, 23)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(596, 23)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(410, 23)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideBack.TabIndex = 1
        Me.btnDecideBack.Text = "反映して次へ"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'dgvEdit3
        '
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12})
        Me.dgvEdit3.Location = New System.Drawing.Point(12, 206)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(773, 56)
        Me.dgvEdit3.TabIndex = 6
        '
        'Column7
        '
        Me.Column7.HeaderText = "開始年月"
        Me.Column7.MaxInputLength = 10
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column8
        '
        DataGridViewCellStyle9 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C0"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column8.HeaderText = "授業料(月額)"
        Me.Column8.MaxInputLength = 7
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        DataGridViewCellStyle10 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "C0"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column9.HeaderText = "減免額(月額)"
        Me.Column9.MaxInputLength = 7
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column10
        '
        DataGridViewCellStyle11 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "C0"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column10.HeaderText = "限度額(月額)"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        DataGridViewCellStyle12 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "C0"
        DataGridViewCellStyle12.NullValue = Nothing
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column11.HeaderText = "支給額(月額)"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        DataGridViewCellStyle14 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle14
        Me.Column12.HeaderText = "支給限度期間"
        Me.Column12.MaxInputLength = 3
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'dgvEdit4
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvEdit4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewComboBoxColumn1})
        Me.dgvEdit4.Location = New System.Drawing.Point(12, 299)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(773, 55)
        Me.dgvEdit4.TabIndex = 76
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "認定可否"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewTextBoxColumn1.Width = 150
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.HeaderText = "認定可否の理由"
        Me.DataGridViewComboBoxColumn1.MaxInputLength = 600
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.ReadOnly = True
        Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewComboBoxColumn1.Width = 500
        '
        'dgvEdit6
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit6.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvEdit6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewComboBoxColumn2})
        Me.dgvEdit6.Location = New System.Drawing.Point(12, 439)
        Me.dgvEdit6.Name = "dgvEdit6"
        Me.dgvEdit6.RowHeadersVisible = False
        Me.dgvEdit6.RowTemplate.Height = 21
        Me.dgvEdit6.Size = New System.Drawing.Size(773, 62)
        Me.dgvEdit6.TabIndex = 77
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn6.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 370
        '
        'DataGridViewComboBoxColumn2
        '
        Me.DataGridViewComboBoxColumn2.HeaderText = "所得制限・加算の区分"
        Me.DataGridViewComboBoxColumn2.Name = "DataGridViewComboBoxColumn2"
        Me.DataGridViewComboBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewComboBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewComboBoxColumn2.Width = 200
        '
        'chkShinseiShinaiHito
        '
        Me.chkShinseiShinaiHito.AutoSize = True
        Me.chkShinseiShinaiHito.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkShinseiShinaiHito.Location = New System.Drawing.Point(13, 275)
        Me.chkShinseiShinaiHito.Name = "chkShinseiShinaiHito"
        Me.chkShinseiShinaiHito.Size = New System.Drawing.Size(217, 20)
        Me.chkShinseiShinaiHito.TabIndex = 78
        Me.chkShinseiShinaiHito.TabStop = False
        Me.chkShinseiShinaiHito.Text = "申請しない人（希望しない人）"
        Me.chkShinseiShinaiHito.UseVisualStyleBackColor = True
        '
        'frmPRRA010002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(796, 569)
        Me.Controls.Add(Me.chkShinseiShinaiHito)
        Me.Controls.Add(Me.dgvEdit6)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.dgvEdit7)
        Me.Controls.Add(Me.btnDecideFront)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Name = "frmPRRA010002"
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents dgvEdit7 As System.Windows.Forms.DataGridView
    Friend WithEvents btnDecideFront As System.Windows.Forms.Button
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit6 As System.Windows.Forms.DataGridView
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkShinseiShinaiHito As System.Windows.Forms.CheckBox
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn2 As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
