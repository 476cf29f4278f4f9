<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPRRA020002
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
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnDecideFront = New System.Windows.Forms.Button()
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecideEnd = New System.Windows.Forms.Button()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnDecideBack = New System.Windows.Forms.Button()
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit6 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView()
        Me.Column11 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit7 = New System.Windows.Forms.DataGridView()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkShinseiShinaiHito = New System.Windows.Forms.CheckBox()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnDecideFront
        '
        Me.btnDecideFront.Location = New System.Drawing.Point(460, 15)
        Me.btnDecideFront.Name = "btnDecideFront"
        Me.btnDecideFront.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideFront.TabIndex = 0
        Me.btnDecideFront.Text = "反映して戻る"
        Me.btnDecideFront.UseVisualStyleBackColor = True
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.dgvEdit1.Location = New System.Drawing.Point(12, 72)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(986, 58)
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
        Me.Column3.Width = 200
        '
        'Column4
        '
        Me.Column4.HeaderText = "生年月日"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(909, 15)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(803, 15)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(12, 23)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(186, 27)
        Me.lblSystemTitle.TabIndex = 87
        Me.lblSystemTitle.Text = "詳細情報変更"
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(568, 15)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideBack.TabIndex = 1
        Me.btnDecideBack.Text = "反映して次へ"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'dgvEdit4
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvEdit4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvEdit4.Location = New System.Drawing.Point(12, 300)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(985, 58)
        Me.dgvEdit4.TabIndex = 106
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "認定可否"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewTextBoxColumn1.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "認定可否の理由"
        Me.DataGridViewTextBoxColumn2.MaxInputLength = 600
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 500
        '
        'dgvEdit6
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle22.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle22.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle22.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle22.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle22.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle22.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit6.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle22
        Me.dgvEdit6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewComboBoxColumn1})
        Me.dgvEdit6.EnableHeadersVisualStyles = False
        Me.dgvEdit6.Location = New System.Drawing.Point(12, 442)
        Me.dgvEdit6.Name = "dgvEdit6"
        Me.dgvEdit6.RowHeadersVisible = False
        Me.dgvEdit6.RowTemplate.Height = 21
        Me.dgvEdit6.Size = New System.Drawing.Size(986, 62)
        Me.dgvEdit6.TabIndex = 105
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "C0"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn3.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 370
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.HeaderText = "所得制限・加算の区分 ※"
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewComboBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewComboBoxColumn1.Width = 200
        '
        'dgvEdit5
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle24.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle24
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column11, Me.Col1, Me.Column19, Me.Column12, Me.Col2, Me.Column21})
        Me.dgvEdit5.EnableHeadersVisualStyles = False
        Me.dgvEdit5.Location = New System.Drawing.Point(13, 364)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(985, 72)
        Me.dgvEdit5.TabIndex = 104
        '
        'Column11
        '
        Me.Column11.HeaderText = "保護者1の所得確認 ※"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 160
        '
        'Col1
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "C0"
        Me.Col1.DefaultCellStyle = DataGridViewCellStyle23
        Me.Col1.HeaderText = "保護者1の市町村民税所得割額"
        Me.Col1.MaxInputLength = 7
        Me.Col1.Name = "Col1"
        Me.Col1.Width = 123
        '
        'Column19
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Format = "C0"
        Me.Column19.DefaultCellStyle = DataGridViewCellStyle25
        Me.Column19.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column19.MaxInputLength = 7
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 123
        '
        'Column12
        '
        Me.Column12.HeaderText = "保護者2の所得確認 ※"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 160
        '
        'Col2
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "C0"
        Me.Col2.DefaultCellStyle = DataGridViewCellStyle17
        Me.Col2.HeaderText = "保護者2の市町村民税所得割額"
        Me.Col2.MaxInputLength = 7
        Me.Col2.Name = "Col2"
        Me.Col2.Width = 123
        '
        'Column21
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "C0"
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column21.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column21.MaxInputLength = 7
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 123
        '
        'dgvEdit7
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit7.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvEdit7.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit7.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column16})
        Me.dgvEdit7.EnableHeadersVisualStyles = False
        Me.dgvEdit7.Location = New System.Drawing.Point(12, 510)
        Me.dgvEdit7.Name = "dgvEdit7"
        Me.dgvEdit7.RowHeadersVisible = False
        Me.dgvEdit7.RowTemplate.Height = 21
        Me.dgvEdit7.Size = New System.Drawing.Size(986, 57)
        Me.dgvEdit7.TabIndex = 103
        '
        'Column16
        '
        Me.Column16.HeaderText = "備考"
        Me.Column16.MaxInputLength = 300
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 500
        '
        'dgvEdit3
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column18, Me.Column17, Me.Column20, Me.Column13, Me.Column15})
        Me.dgvEdit3.Location = New System.Drawing.Point(13, 205)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(985, 56)
        Me.dgvEdit3.TabIndex = 102
        '
        'Column7
        '
        Me.Column7.HeaderText = "開始年月"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 80
        '
        'Column8
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C0"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column8.HeaderText = "授業料(単位あたり)"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Width = 130
        '
        'Column9
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column9.HeaderText = "減免額(単位あたり)"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 130
        '
        'Column10
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C0"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column10.HeaderText = "限度額(単位あたり)"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 110
        '
        'Column18
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column18.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column18.HeaderText = "登録単位数"
        Me.Column18.Name = "Column18"
        Me.Column18.Width = 80
        '
        'Column17
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column17.HeaderText = "支給額(月額)"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 90
        '
        'Column20
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column20.HeaderText = "支給限度期間"
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.Width = 110
        '
        'Column13
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column13.HeaderText = "支給限度単位/年度"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 120
        '
        'Column15
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle13
        Me.Column15.HeaderText = "支給限度単位/全体"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 130
        '
        'dgvEdit2
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.dgvEdit2.Location = New System.Drawing.Point(12, 140)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(986, 55)
        Me.dgvEdit2.TabIndex = 101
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
        Me.Column6.Width = 250
        '
        'chkShinseiShinaiHito
        '
        Me.chkShinseiShinaiHito.AutoSize = True
        Me.chkShinseiShinaiHito.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkShinseiShinaiHito.Location = New System.Drawing.Point(13, 276)
        Me.chkShinseiShinaiHito.Name = "chkShinseiShinaiHito"
        Me.chkShinseiShinaiHito.Size = New System.Drawing.Size(217, 20)
        Me.chkShinseiShinaiHito.TabIndex = 107
        Me.chkShinseiShinaiHito.TabStop = False
        Me.chkShinseiShinaiHito.Text = "申請しない人（希望しない人）"
        Me.chkShinseiShinaiHito.UseVisualStyleBackColor = True
        '
        'frmPRRA020002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1010, 573)
        Me.Controls.Add(Me.chkShinseiShinaiHito)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.dgvEdit6)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.dgvEdit7)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.btnDecideFront)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Name = "frmPRRA020002"
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDecideFront As System.Windows.Forms.Button
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit6 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit7 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkShinseiShinaiHito As System.Windows.Forms.CheckBox
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewComboBoxColumn1 As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
