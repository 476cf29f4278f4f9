<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCRA030002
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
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
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnDecideBack = New System.Windows.Forms.Button()
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecideEnd = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnDecideNext = New System.Windows.Forms.Button()
        Me.dgvEdit6 = New System.Windows.Forms.DataGridView()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView()
        Me.Column18 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblName1 = New System.Windows.Forms.Label()
        Me.lblName2 = New System.Windows.Forms.Label()
        Me.chkShinseiShinaiHito = New System.Windows.Forms.CheckBox()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEdit5
        '
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn7})
        Me.dgvEdit5.Location = New System.Drawing.Point(15, 411)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(955, 62)
        Me.dgvEdit5.TabIndex = 8
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle1.Format = "C0"
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn3.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 370
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "所得制限・加算の区分 ※"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewTextBoxColumn7.Width = 200
        '
        'dgvEdit2
        '
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.dgvEdit2.Location = New System.Drawing.Point(13, 139)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(957, 55)
        Me.dgvEdit2.TabIndex = 5
        '
        'Column5
        '
        Me.Column5.HeaderText = "住所"
        Me.Column5.MaxInputLength = 100
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 400
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 250
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(514, 18)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(93, 35)
        Me.btnDecideBack.TabIndex = 0
        Me.btnDecideBack.Text = "反映して戻る"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column11, Me.Column2, Me.Column3, Me.Column4})
        Me.dgvEdit1.Location = New System.Drawing.Point(14, 75)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(956, 58)
        Me.dgvEdit1.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "通し番号 ※"
        Me.Column1.MaxInputLength = 4
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 80
        '
        'Column11
        '
        Me.Column11.HeaderText = "認定番号"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 150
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
        DataGridViewCellStyle2.Format = "d"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column4.HeaderText = "生年月日 ※"
        Me.Column4.MaxInputLength = 10
        Me.Column4.Name = "Column4"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(877, 18)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(91, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(773, 18)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(93, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 27)
        Me.Label1.TabIndex = 73
        Me.Label1.Text = "詳細情報変更"
        '
        'btnDecideNext
        '
        Me.btnDecideNext.Location = New System.Drawing.Point(616, 18)
        Me.btnDecideNext.Name = "btnDecideNext"
        Me.btnDecideNext.Size = New System.Drawing.Size(93, 35)
        Me.btnDecideNext.TabIndex = 1
        Me.btnDecideNext.Text = "反映して次へ"
        Me.btnDecideNext.UseVisualStyleBackColor = True
        '
        'dgvEdit6
        '
        Me.dgvEdit6.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit6.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column16})
        Me.dgvEdit6.Location = New System.Drawing.Point(15, 479)
        Me.dgvEdit6.Name = "dgvEdit6"
        Me.dgvEdit6.RowHeadersVisible = False
        Me.dgvEdit6.RowTemplate.Height = 21
        Me.dgvEdit6.Size = New System.Drawing.Size(955, 57)
        Me.dgvEdit6.TabIndex = 9
        '
        'Column16
        '
        Me.Column16.HeaderText = "備考"
        Me.Column16.MaxInputLength = 50
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 500
        '
        'dgvEdit4
        '
        Me.dgvEdit4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column18, Me.Column13, Me.Column22, Me.Column14, Me.Column15, Me.Column23})
        Me.dgvEdit4.Location = New System.Drawing.Point(15, 332)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(955, 73)
        Me.dgvEdit4.TabIndex = 7
        '
        'Column18
        '
        Me.Column18.HeaderText = "保護者1の所得確認 ※"
        Me.Column18.Name = "Column18"
        Me.Column18.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column18.Width = 150
        '
        'Column13
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "C0"
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column13.HeaderText = "保護者1の市町村民税所得割額"
        Me.Column13.MaxInputLength = 7
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 123
        '
        'Column22
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        Me.Column22.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column22.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column22.MaxInputLength = 7
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 123
        '
        'Column14
        '
        Me.Column14.HeaderText = "保護者2の所得確認 ※"
        Me.Column14.Name = "Column14"
        Me.Column14.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column14.Width = 150
        '
        'Column15
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "C0"
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column15.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column15.MaxInputLength = 7
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 123
        '
        'Column23
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C0"
        Me.Column23.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column23.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column23.MaxInputLength = 7
        Me.Column23.Name = "Column23"
        Me.Column23.Width = 123
        '
        'dgvEdit3
        '
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column9, Me.Column20, Me.Column17, Me.Column10, Me.Column21, Me.Column12, Me.Column19})
        Me.dgvEdit3.Location = New System.Drawing.Point(13, 200)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(957, 69)
        Me.dgvEdit3.TabIndex = 6
        '
        'Column7
        '
        DataGridViewCellStyle7.Format = "d"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column7.HeaderText = "開始年月 ※"
        Me.Column7.MaxInputLength = 10
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        'Column8
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C0"
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column8.HeaderText = "授業料(単位あたり) ※"
        Me.Column8.MaxInputLength = 6
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 125
        '
        'Column9
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column9.HeaderText = "減免額(単位あたり) ※"
        Me.Column9.MaxInputLength = 6
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 125
        '
        'Column20
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle10.Format = "C0"
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle10
        Me.Column20.HeaderText = "限度額(単位あたり)"
        Me.Column20.MaxInputLength = 7
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 110
        '
        'Column17
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column17.HeaderText = "登録単位数"
        Me.Column17.MaxInputLength = 3
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 75
        '
        'Column10
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "C0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column10.HeaderText = "支給額（月額）"
        Me.Column10.MaxInputLength = 7
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 85
        '
        'Column21
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle13
        Me.Column21.HeaderText = "支給限度期間 ※"
        Me.Column21.MaxInputLength = 2
        Me.Column21.Name = "Column21"
        '
        'Column12
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle14
        Me.Column12.HeaderText = "支給限度単位/年度"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 115
        '
        'Column19
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column19.DefaultCellStyle = DataGridViewCellStyle15
        Me.Column19.HeaderText = "支給限度単位/全体 ※"
        Me.Column19.MaxInputLength = 2
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 130
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(18, 58)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(103, 12)
        Me.lblName1.TabIndex = 85
        Me.lblName1.Text = "※は必須項目です。"
        '
        'lblName2
        '
        Me.lblName2.AutoSize = True
        Me.lblName2.Location = New System.Drawing.Point(15, 317)
        Me.lblName2.Name = "lblName2"
        Me.lblName2.Size = New System.Drawing.Size(401, 12)
        Me.lblName2.TabIndex = 86
        Me.lblName2.Text = "・所得確認が「未提出(書類不備)」の場合、申請は行われず、一時保存となります。"
        '
        'chkShinseiShinaiHito
        '
        Me.chkShinseiShinaiHito.AutoSize = True
        Me.chkShinseiShinaiHito.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkShinseiShinaiHito.Location = New System.Drawing.Point(14, 287)
        Me.chkShinseiShinaiHito.Name = "chkShinseiShinaiHito"
        Me.chkShinseiShinaiHito.Size = New System.Drawing.Size(217, 20)
        Me.chkShinseiShinaiHito.TabIndex = 87
        Me.chkShinseiShinaiHito.TabStop = False
        Me.chkShinseiShinaiHito.Text = "申請しない人（希望しない人）"
        Me.chkShinseiShinaiHito.UseVisualStyleBackColor = True
        '
        'frmSCRA030002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 541)
        Me.Controls.Add(Me.chkShinseiShinaiHito)
        Me.Controls.Add(Me.lblName2)
        Me.Controls.Add(Me.lblName1)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDecideNext)
        Me.Controls.Add(Me.dgvEdit6)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Name = "frmSCRA030002"
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDecideNext As System.Windows.Forms.Button
    Friend WithEvents dgvEdit6 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents lblName1 As System.Windows.Forms.Label
    Friend WithEvents lblName2 As System.Windows.Forms.Label
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkShinseiShinaiHito As System.Windows.Forms.CheckBox
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
