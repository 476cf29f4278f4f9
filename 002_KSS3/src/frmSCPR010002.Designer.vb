<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCPR010002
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
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView
        Me.BIKOU = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDecideEnd = New System.Windows.Forms.Button
        Me.btnDecideNext = New System.Windows.Forms.Button
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView
        Me.lblSystemTitle = New System.Windows.Forms.Label
        Me.btnDecideBack = New System.Windows.Forms.Button
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView
        Me.KUBUN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NENKAN = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DECIDE_12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CREDIT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.START_YM = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEdit5
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.BIKOU})
        Me.dgvEdit5.Location = New System.Drawing.Point(12, 431)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(909, 57)
        Me.dgvEdit5.TabIndex = 8
        '
        'BIKOU
        '
        Me.BIKOU.HeaderText = "備考"
        Me.BIKOU.MaxInputLength = 100
        Me.BIKOU.Name = "BIKOU"
        Me.BIKOU.Width = 650
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(831, 22)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(735, 22)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'btnDecideNext
        '
        Me.btnDecideNext.Location = New System.Drawing.Point(556, 22)
        Me.btnDecideNext.Name = "btnDecideNext"
        Me.btnDecideNext.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideNext.TabIndex = 1
        Me.btnDecideNext.Text = "反映して次へ"
        Me.btnDecideNext.UseVisualStyleBackColor = True
        '
        'dgvEdit2
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.START_YM, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column4, Me.Column3})
        Me.dgvEdit2.Location = New System.Drawing.Point(12, 135)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(909, 67)
        Me.dgvEdit2.TabIndex = 5
        Me.dgvEdit2.TabStop = False
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(12, 10)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(331, 27)
        Me.lblSystemTitle.TabIndex = 9
        Me.lblSystemTitle.Text = FRM_NAME
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(460, 22)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideBack.TabIndex = 0
        Me.btnDecideBack.Text = "反映して戻る"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'dgvEdit4
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvEdit4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.KUBUN, Me.NENKAN, Me.DECIDE_1, Me.DECIDE_2, Me.DECIDE_3, Me.DECIDE_4, Me.DECIDE_5, Me.DECIDE_6, Me.DECIDE_7, Me.DECIDE_8, Me.DECIDE_9, Me.DECIDE_10, Me.DECIDE_11, Me.DECIDE_12})
        Me.dgvEdit4.Location = New System.Drawing.Point(12, 286)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(909, 133)
        Me.dgvEdit4.TabIndex = 7
        '
        'KUBUN
        '
        Me.KUBUN.HeaderText = "区分"
        Me.KUBUN.Name = "KUBUN"
        Me.KUBUN.Width = 60
        '
        'NENKAN
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle12.Format = "\\#,0;\\-#,0"
        Me.NENKAN.DefaultCellStyle = DataGridViewCellStyle12
        Me.NENKAN.HeaderText = "年間"
        Me.NENKAN.Name = "NENKAN"
        Me.NENKAN.Width = 65
        '
        'DECIDE_1
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "\\#,0;\\-#,0"
        Me.DECIDE_1.DefaultCellStyle = DataGridViewCellStyle13
        Me.DECIDE_1.HeaderText = "4月"
        Me.DECIDE_1.MaxInputLength = 7
        Me.DECIDE_1.Name = "DECIDE_1"
        Me.DECIDE_1.Width = 65
        '
        'DECIDE_2
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle14.Format = "\\#,0;\\-#,0"
        Me.DECIDE_2.DefaultCellStyle = DataGridViewCellStyle14
        Me.DECIDE_2.HeaderText = "5月"
        Me.DECIDE_2.MaxInputLength = 7
        Me.DECIDE_2.Name = "DECIDE_2"
        Me.DECIDE_2.Width = 65
        '
        'DECIDE_3
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "\\#,0;\\-#,0"
        Me.DECIDE_3.DefaultCellStyle = DataGridViewCellStyle15
        Me.DECIDE_3.HeaderText = "6月"
        Me.DECIDE_3.MaxInputLength = 7
        Me.DECIDE_3.Name = "DECIDE_3"
        Me.DECIDE_3.Width = 65
        '
        'DECIDE_4
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "\\#,0;\\-#,0"
        Me.DECIDE_4.DefaultCellStyle = DataGridViewCellStyle16
        Me.DECIDE_4.HeaderText = "7月"
        Me.DECIDE_4.MaxInputLength = 7
        Me.DECIDE_4.Name = "DECIDE_4"
        Me.DECIDE_4.Width = 65
        '
        'DECIDE_5
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "\\#,0;\\-#,0"
        Me.DECIDE_5.DefaultCellStyle = DataGridViewCellStyle17
        Me.DECIDE_5.HeaderText = "8月"
        Me.DECIDE_5.MaxInputLength = 7
        Me.DECIDE_5.Name = "DECIDE_5"
        Me.DECIDE_5.Width = 65
        '
        'DECIDE_6
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "\\#,0;\\-#,0"
        Me.DECIDE_6.DefaultCellStyle = DataGridViewCellStyle18
        Me.DECIDE_6.HeaderText = "9月"
        Me.DECIDE_6.MaxInputLength = 7
        Me.DECIDE_6.Name = "DECIDE_6"
        Me.DECIDE_6.Width = 65
        '
        'DECIDE_7
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Format = "\\#,0;\\-#,0"
        Me.DECIDE_7.DefaultCellStyle = DataGridViewCellStyle19
        Me.DECIDE_7.HeaderText = "10月"
        Me.DECIDE_7.MaxInputLength = 7
        Me.DECIDE_7.Name = "DECIDE_7"
        Me.DECIDE_7.Width = 65
        '
        'DECIDE_8
        '
        DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle20.Format = "\\#,0;\\-#,0"
        Me.DECIDE_8.DefaultCellStyle = DataGridViewCellStyle20
        Me.DECIDE_8.HeaderText = "11月"
        Me.DECIDE_8.MaxInputLength = 7
        Me.DECIDE_8.Name = "DECIDE_8"
        Me.DECIDE_8.Width = 65
        '
        'DECIDE_9
        '
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle21.Format = "\\#,0;\\-#,0"
        Me.DECIDE_9.DefaultCellStyle = DataGridViewCellStyle21
        Me.DECIDE_9.HeaderText = "12月"
        Me.DECIDE_9.MaxInputLength = 7
        Me.DECIDE_9.Name = "DECIDE_9"
        Me.DECIDE_9.Width = 65
        '
        'DECIDE_10
        '
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle22.Format = "\\#,0;\\-#,0"
        Me.DECIDE_10.DefaultCellStyle = DataGridViewCellStyle22
        Me.DECIDE_10.HeaderText = "1月"
        Me.DECIDE_10.MaxInputLength = 7
        Me.DECIDE_10.Name = "DECIDE_10"
        Me.DECIDE_10.Width = 65
        '
        'DECIDE_11
        '
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle23.Format = "\\#,0;\\-#,0"
        Me.DECIDE_11.DefaultCellStyle = DataGridViewCellStyle23
        Me.DECIDE_11.HeaderText = "2月"
        Me.DECIDE_11.MaxInputLength = 7
        Me.DECIDE_11.Name = "DECIDE_11"
        Me.DECIDE_11.Width = 65
        '
        'DECIDE_12
        '
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle24.Format = "\\#,0;\\-#,0"
        Me.DECIDE_12.DefaultCellStyle = DataGridViewCellStyle24
        Me.DECIDE_12.HeaderText = "3月"
        Me.DECIDE_12.MaxInputLength = 7
        Me.DECIDE_12.Name = "DECIDE_12"
        Me.DECIDE_12.Width = 65
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column19, Me.STATUS, Me.Column2, Me.Column20, Me.CREDIT})
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle29.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle29.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvEdit1.DefaultCellStyle = DataGridViewCellStyle29
        Me.dgvEdit1.Location = New System.Drawing.Point(12, 65)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(909, 62)
        Me.dgvEdit1.TabIndex = 4
        Me.dgvEdit1.TabStop = False
        '
        'Column19
        '
        Me.Column19.HeaderText = "認定番号"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 125
        '
        'STATUS
        '
        Me.STATUS.HeaderText = C_CATEGORY_STATUS
        Me.STATUS.Name = "STATUS"
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名"
        Me.Column2.MaxInputLength = 30
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 200
        '
        'Column20
        '
        Me.Column20.HeaderText = "学校種・課程等"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 200
        '
        'CREDIT
        '
        Me.CREDIT.HeaderText = "単位制"
        Me.CREDIT.Name = "CREDIT"
        Me.CREDIT.Width = 75
        '
        'dgvEdit3
        '
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column18, Me.Column5, Me.Column6})
        Me.dgvEdit3.Location = New System.Drawing.Point(12, 213)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(909, 62)
        Me.dgvEdit3.TabIndex = 6
        Me.dgvEdit3.TabStop = False
        '
        'Column18
        '
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle25.Format = "\\#,0;\\-#,0"
        Me.Column18.DefaultCellStyle = DataGridViewCellStyle25
        Me.Column18.HeaderText = "実績額"
        Me.Column18.Name = "Column18"
        Me.Column18.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column5
        '
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle26.Format = "\\#,0;\\-#,0"
        Me.Column5.DefaultCellStyle = DataGridViewCellStyle26
        Me.Column5.HeaderText = "交付決定額"
        Me.Column5.Name = "Column5"
        '
        'Column6
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle28.Format = "\\#,0;\\-#,0"
        Me.Column6.DefaultCellStyle = DataGridViewCellStyle28
        Me.Column6.HeaderText = "不足額（不要額）"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 120
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(428, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "※金額が異なる時は申請漏れ・取込を忘れたcsvファイルがないか確認してください"
        '
        'START_YM
        '
        Me.START_YM.HeaderText = "登録開始年月"
        Me.START_YM.Name = "START_YM"
        '
        'Column8
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "\\#,0;\\-#,0"
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column8.HeaderText = "授業料(月額) "
        Me.Column8.MaxInputLength = 7
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 120
        '
        'Column9
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "\\#,0;\\-#,0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column9.HeaderText = "減免額(月額) "
        Me.Column9.MaxInputLength = 7
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 120
        '
        'Column10
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "\\#,0;\\-#,0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column10.HeaderText = "限度額(月額)"
        Me.Column10.MaxInputLength = 7
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "\\#,0;\\-#,0"
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column11.HeaderText = "支給予定額(月額)"
        Me.Column11.MaxInputLength = 7
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 120
        '
        'Column4
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column4.HeaderText = "残支給期間"
        Me.Column4.Name = "Column4"
        '
        'Column3
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column3.HeaderText = "残支給単位"
        Me.Column3.Name = "Column3"
        '
        'frmSCPR010002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(934, 503)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.btnDecideNext)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Name = FRM_ID
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents btnDecideNext As System.Windows.Forms.Button
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KUBUN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NENKAN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DECIDE_12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BIKOU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CREDIT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents START_YM As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
