<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCRA010002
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.dgvEdit6 = New System.Windows.Forms.DataGridView()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnDecideBack = New System.Windows.Forms.Button()
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView()
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecideEnd = New System.Windows.Forms.Button()
        Me.btnDecideNext = New System.Windows.Forms.Button()
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgbEdit1 = New System.Windows.Forms.DataGridView()
        Me.lblName1 = New System.Windows.Forms.Label()
        Me.lblName2 = New System.Windows.Forms.Label()
        Me.chkShinseiShinaiHito = New System.Windows.Forms.CheckBox()
        Me.Column14 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgbEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEdit6
        '
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle37.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit6.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.dgvEdit6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column16})
        Me.dgvEdit6.Location = New System.Drawing.Point(12, 469)
        Me.dgvEdit6.Name = "dgvEdit6"
        Me.dgvEdit6.RowHeadersVisible = False
        Me.dgvEdit6.RowTemplate.Height = 21
        Me.dgvEdit6.Size = New System.Drawing.Size(799, 57)
        Me.dgvEdit6.TabIndex = 10
        '
        'Column16
        '
        Me.Column16.HeaderText = "備考"
        Me.Column16.MaxInputLength = 300
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 500
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(12, 20)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(186, 27)
        Me.lblSystemTitle.TabIndex = 63
        Me.lblSystemTitle.Text = "詳細情報変更"
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(313, 22)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideBack.TabIndex = 0
        Me.btnDecideBack.Text = "反映して戻る"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'dgvEdit5
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn7, Me.Column18})
        Me.dgvEdit5.Location = New System.Drawing.Point(12, 401)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(799, 62)
        Me.dgvEdit5.TabIndex = 9
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "C0"
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle12
        Me.DataGridViewTextBoxColumn7.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 370
        '
        'Column18
        '
        Me.Column18.HeaderText = "所得制限・加算の区分"
        Me.Column18.Name = "Column18"
        Me.Column18.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column18.Width = 200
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
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column14, Me.Column13, Me.Column20, Me.Column15, Me.Column17, Me.Column21})
        Me.dgvEdit4.Location = New System.Drawing.Point(12, 321)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(799, 74)
        Me.dgvEdit4.TabIndex = 8
        '
        'dgvEdit2
        '
        DataGridViewCellStyle43.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle43.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle43.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle43.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle43.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle43
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.dgvEdit2.Location = New System.Drawing.Point(12, 145)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(799, 55)
        Me.dgvEdit2.TabIndex = 5
        '
        'Column5
        '
        Me.Column5.HeaderText = "住所"
        Me.Column5.MaxInputLength = 50
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 400
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 250
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column19, Me.Column2, Me.Column3, Me.Column4})
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle20.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle20.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle20.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle20.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle20.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvEdit1.DefaultCellStyle = DataGridViewCellStyle20
        Me.dgvEdit1.Location = New System.Drawing.Point(12, 81)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(799, 58)
        Me.dgvEdit1.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "通し番号 ※"
        Me.Column1.MaxInputLength = 4
        Me.Column1.Name = "Column1"
        '
        'Column19
        '
        Me.Column19.HeaderText = "認定番号（仮）"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 180
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名 ※"
        Me.Column2.MaxInputLength = 30
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 200
        '
        'Column3
        '
        Me.Column3.HeaderText = "ふりがな ※"
        Me.Column3.MaxInputLength = 40
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 200
        '
        'Column4
        '
        DataGridViewCellStyle36.Format = "d"
        DataGridViewCellStyle36.NullValue = Nothing
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle36
        Me.Column4.HeaderText = "生年月日 ※"
        Me.Column4.MaxInputLength = 10
        Me.Column4.Name = "Column4"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(717, 22)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(621, 22)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'btnDecideNext
        '
        Me.btnDecideNext.Location = New System.Drawing.Point(409, 22)
        Me.btnDecideNext.Name = "btnDecideNext"
        Me.btnDecideNext.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideNext.TabIndex = 1
        Me.btnDecideNext.Text = "反映して次へ"
        Me.btnDecideNext.UseVisualStyleBackColor = True
        '
        'dgvEdit3
        '
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle39.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle39.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle39.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle39
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12})
        Me.dgvEdit3.Location = New System.Drawing.Point(12, 206)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(799, 56)
        Me.dgvEdit3.TabIndex = 6
        '
        'Column7
        '
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column7.HeaderText = "開始年月 ※"
        Me.Column7.MaxInputLength = 10
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 120
        '
        'Column8
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C0"
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column8.HeaderText = "授業料(月額) ※"
        Me.Column8.MaxInputLength = 7
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 120
        '
        'Column9
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "C0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column9.HeaderText = "減免額(月額) ※"
        Me.Column9.MaxInputLength = 7
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 120
        '
        'Column10
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column10.HeaderText = "限度額(月額)"
        Me.Column10.MaxInputLength = 7
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C0"
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column11.HeaderText = "支給額(月額)"
        Me.Column11.MaxInputLength = 7
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column12
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column12.HeaderText = "支給限度期間 ※"
        Me.Column12.MaxInputLength = 2
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 120
        '
        'dgbEdit1
        '
        Me.dgbEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle21.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle21.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle21.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle21.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle21.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgbEdit1.DefaultCellStyle = DataGridViewCellStyle21
        Me.dgbEdit1.Location = New System.Drawing.Point(12, 81)
        Me.dgbEdit1.Name = "dgbEdit1"
        Me.dgbEdit1.RowHeadersVisible = False
        Me.dgbEdit1.RowTemplate.Height = 21
        Me.dgbEdit1.Size = New System.Drawing.Size(799, 58)
        Me.dgbEdit1.TabIndex = 4
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(15, 66)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(103, 12)
        Me.lblName1.TabIndex = 64
        Me.lblName1.Text = "※は必須項目です。"
        '
        'lblName2
        '
        Me.lblName2.AutoSize = True
        Me.lblName2.Location = New System.Drawing.Point(15, 306)
        Me.lblName2.Name = "lblName2"
        Me.lblName2.Size = New System.Drawing.Size(401, 12)
        Me.lblName2.TabIndex = 65
        Me.lblName2.Text = "・所得確認が「未提出(書類不備)」の場合、申請は行われず、一時保存となります。"
        '
        'chkShinseiShinaiHito
        '
        Me.chkShinseiShinaiHito.AutoSize = True
        Me.chkShinseiShinaiHito.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkShinseiShinaiHito.Location = New System.Drawing.Point(13, 275)
        Me.chkShinseiShinaiHito.Name = "chkShinseiShinaiHito"
        Me.chkShinseiShinaiHito.Size = New System.Drawing.Size(217, 20)
        Me.chkShinseiShinaiHito.TabIndex = 7
        Me.chkShinseiShinaiHito.TabStop = False
        Me.chkShinseiShinaiHito.Text = "申請しない人（希望しない人）"
        Me.chkShinseiShinaiHito.UseVisualStyleBackColor = True
        '
        'Column14
        '
        Me.Column14.HeaderText = "保護者1の所得確認 ※"
        Me.Column14.Name = "Column14"
        Me.Column14.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column14.Width = 150
        '
        'Column13
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column13.HeaderText = "保護者1の市町村民税所得割額"
        Me.Column13.MaxInputLength = 7
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 123
        '
        'Column20
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C0"
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column20.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column20.MaxInputLength = 7
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 123
        '
        'Column15
        '
        Me.Column15.HeaderText = "保護者2の所得確認 ※"
        Me.Column15.Name = "Column15"
        Me.Column15.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column15.Width = 150
        '
        'Column17
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C0"
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column17.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column17.MaxInputLength = 7
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 123
        '
        'Column21
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "C0"
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column21.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column21.MaxInputLength = 7
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 123
        '
        'frmSCRA010002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 532)
        Me.Controls.Add(Me.chkShinseiShinaiHito)
        Me.Controls.Add(Me.lblName2)
        Me.Controls.Add(Me.lblName1)
        Me.Controls.Add(Me.dgvEdit6)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.btnDecideNext)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Name = "frmSCRA010002"
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgbEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEdit6 As System.Windows.Forms.DataGridView
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents btnDecideNext As System.Windows.Forms.Button
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents dgbEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblName1 As System.Windows.Forms.Label
    Friend WithEvents lblName2 As System.Windows.Forms.Label
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkShinseiShinaiHito As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
