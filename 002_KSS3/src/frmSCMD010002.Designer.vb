<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCMD010002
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
        Dim DataGridViewCellStyle83 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle84 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle85 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle76 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle78 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle77 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle79 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle80 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle81 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle82 As System.Windows.Forms.DataGridViewCellStyle
        Me.dgvEdit4 = New System.Windows.Forms.DataGridView
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnDecideEnd = New System.Windows.Forms.Button
        Me.btnDecideNext = New System.Windows.Forms.Button
        Me.dgvEdit3 = New System.Windows.Forms.DataGridView
        Me.lblName1 = New System.Windows.Forms.Label
        Me.lblSystemTitle = New System.Windows.Forms.Label
        Me.btnDecideBack = New System.Windows.Forms.Button
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvEdit2 = New System.Windows.Forms.DataGridView
        Me.dgvEdit1 = New System.Windows.Forms.DataGridView
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvEdit5 = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvEdit4
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvEdit4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column17, Me.Column14, Me.Column15, Me.Column1, Me.Column16})
        Me.dgvEdit4.Location = New System.Drawing.Point(7, 276)
        Me.dgvEdit4.Name = "dgvEdit4"
        Me.dgvEdit4.RowHeadersVisible = False
        Me.dgvEdit4.RowTemplate.Height = 21
        Me.dgvEdit4.Size = New System.Drawing.Size(970, 60)
        Me.dgvEdit4.TabIndex = 7
        '
        'Column17
        '
        DataGridViewCellStyle76 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle76.Format = "d"
        DataGridViewCellStyle76.NullValue = Nothing
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle76
        Me.Column17.HeaderText = "在学終了年月※"
        Me.Column17.MaxInputLength = 10
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 110
        '
        'Column14
        '
        DataGridViewCellStyle78 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle78.Format = "d"
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle78
        Me.Column14.HeaderText = "開始年月※"
        Me.Column14.MaxInputLength = 10
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 80
        '
        'Column15
        '
        DataGridViewCellStyle77 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle77.Format = "d"
        Me.Column15.DefaultCellStyle = DataGridViewCellStyle77
        Me.Column15.HeaderText = "入学年月※"
        Me.Column15.MaxInputLength = 10
        Me.Column15.Name = "Column15"
        Me.Column15.Width = 80
        '
        'Column1
        '
        Me.Column1.HeaderText = "理由※"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 200
        '
        'Column16
        '
        Me.Column16.HeaderText = "備考"
        Me.Column16.MaxInputLength = 300
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 350
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(887, 18)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecideEnd
        '
        Me.btnDecideEnd.Location = New System.Drawing.Point(791, 18)
        Me.btnDecideEnd.Name = "btnDecideEnd"
        Me.btnDecideEnd.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideEnd.TabIndex = 2
        Me.btnDecideEnd.Text = "反映"
        Me.btnDecideEnd.UseVisualStyleBackColor = True
        '
        'btnDecideNext
        '
        Me.btnDecideNext.Location = New System.Drawing.Point(579, 18)
        Me.btnDecideNext.Name = "btnDecideNext"
        Me.btnDecideNext.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideNext.TabIndex = 1
        Me.btnDecideNext.Text = "反映して次へ"
        Me.btnDecideNext.UseVisualStyleBackColor = True
        '
        'dgvEdit3
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvEdit3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column20, Me.Column11, Me.Column12})
        Me.dgvEdit3.Location = New System.Drawing.Point(7, 210)
        Me.dgvEdit3.Name = "dgvEdit3"
        Me.dgvEdit3.RowHeadersVisible = False
        Me.dgvEdit3.RowTemplate.Height = 21
        Me.dgvEdit3.Size = New System.Drawing.Size(970, 60)
        Me.dgvEdit3.TabIndex = 6
        '
        'lblName1
        '
        Me.lblName1.AutoSize = True
        Me.lblName1.Location = New System.Drawing.Point(15, 62)
        Me.lblName1.Name = "lblName1"
        Me.lblName1.Size = New System.Drawing.Size(103, 12)
        Me.lblName1.TabIndex = 78
        Me.lblName1.Text = "※は必須項目です。"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(12, 16)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(186, 27)
        Me.lblSystemTitle.TabIndex = 77
        Me.lblSystemTitle.Text = "詳細情報変更"
        '
        'btnDecideBack
        '
        Me.btnDecideBack.Location = New System.Drawing.Point(483, 18)
        Me.btnDecideBack.Name = "btnDecideBack"
        Me.btnDecideBack.Size = New System.Drawing.Size(90, 35)
        Me.btnDecideBack.TabIndex = 0
        Me.btnDecideBack.Text = "反映して戻る"
        Me.btnDecideBack.UseVisualStyleBackColor = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 250
        '
        'Column5
        '
        Me.Column5.HeaderText = "住所"
        Me.Column5.MaxInputLength = 50
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 400
        '
        'dgvEdit2
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvEdit2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column5, Me.Column6})
        Me.dgvEdit2.Location = New System.Drawing.Point(7, 144)
        Me.dgvEdit2.Name = "dgvEdit2"
        Me.dgvEdit2.RowHeadersVisible = False
        Me.dgvEdit2.RowTemplate.Height = 21
        Me.dgvEdit2.Size = New System.Drawing.Size(970, 60)
        Me.dgvEdit2.TabIndex = 5
        '
        'dgvEdit1
        '
        Me.dgvEdit1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column19, Me.Column13, Me.Column21, Me.Column2, Me.Column3, Me.Column4})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvEdit1.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvEdit1.Location = New System.Drawing.Point(7, 78)
        Me.dgvEdit1.Name = "dgvEdit1"
        Me.dgvEdit1.RowHeadersVisible = False
        Me.dgvEdit1.RowTemplate.Height = 21
        Me.dgvEdit1.Size = New System.Drawing.Size(970, 60)
        Me.dgvEdit1.TabIndex = 4
        '
        'Column19
        '
        Me.Column19.HeaderText = "登録番号"
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 180
        '
        'Column13
        '
        Me.Column13.HeaderText = "申請区分※"
        Me.Column13.Name = "Column13"
        '
        'Column21
        '
        Me.Column21.HeaderText = "ステータス"
        Me.Column21.Name = "Column21"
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
        DataGridViewCellStyle5.Format = "d"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Column4.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column4.HeaderText = "生年月日 ※"
        Me.Column4.MaxInputLength = 10
        Me.Column4.Name = "Column4"
        '
        'dgvEdit5
        '
        DataGridViewCellStyle83 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle83.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle83.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle83.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle83.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle83.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle83.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle83.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEdit5.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle83
        Me.dgvEdit5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.dgvEdit5.Location = New System.Drawing.Point(7, 342)
        Me.dgvEdit5.Name = "dgvEdit5"
        Me.dgvEdit5.RowHeadersVisible = False
        Me.dgvEdit5.RowTemplate.Height = 21
        Me.dgvEdit5.Size = New System.Drawing.Size(970, 60)
        Me.dgvEdit5.TabIndex = 79
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle84 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle84.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle84
        Me.DataGridViewTextBoxColumn1.HeaderText = "残支給期間※"
        Me.DataGridViewTextBoxColumn1.MaxInputLength = 2
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 90
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle85 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle85.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle85
        Me.DataGridViewTextBoxColumn2.HeaderText = "残支給単位"
        Me.DataGridViewTextBoxColumn2.MaxInputLength = 3
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 90
        '
        'Column7
        '
        DataGridViewCellStyle79 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle79.Format = "d"
        DataGridViewCellStyle79.NullValue = Nothing
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle79
        Me.Column7.Frozen = True
        Me.Column7.HeaderText = "登録開始年月 "
        Me.Column7.MaxInputLength = 10
        Me.Column7.Name = "Column7"
        '
        'Column8
        '
        DataGridViewCellStyle80 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle80.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle80.Format = "C0"
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle80
        Me.Column8.Frozen = True
        Me.Column8.HeaderText = "授業料(月額) ※"
        Me.Column8.MaxInputLength = 7
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 120
        '
        'Column9
        '
        DataGridViewCellStyle81 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle81.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle81.Format = "C0"
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle81
        Me.Column9.Frozen = True
        Me.Column9.HeaderText = "減免額(月額) ※"
        Me.Column9.MaxInputLength = 7
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 120
        '
        'Column10
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "C0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column10.Frozen = True
        Me.Column10.HeaderText = "基準額(月額)"
        Me.Column10.MaxInputLength = 7
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 90
        '
        'Column20
        '
        DataGridViewCellStyle82 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle82.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle82.Format = "C0"
        DataGridViewCellStyle82.NullValue = Nothing
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle82
        Me.Column20.Frozen = True
        Me.Column20.HeaderText = "加算額(月額)"
        Me.Column20.MaxInputLength = 7
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 90
        '
        'Column11
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle7
        Me.Column11.Frozen = True
        Me.Column11.HeaderText = "支給額(月額)"
        Me.Column11.MaxInputLength = 7
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 90
        '
        'Column12
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle8
        Me.Column12.Frozen = True
        Me.Column12.HeaderText = "支給限度期間 ※"
        Me.Column12.MaxInputLength = 2
        Me.Column12.Name = "Column12"
        '
        'frmSCMD010002
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 412)
        Me.Controls.Add(Me.dgvEdit5)
        Me.Controls.Add(Me.dgvEdit4)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecideEnd)
        Me.Controls.Add(Me.btnDecideNext)
        Me.Controls.Add(Me.dgvEdit3)
        Me.Controls.Add(Me.lblName1)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.btnDecideBack)
        Me.Controls.Add(Me.dgvEdit2)
        Me.Controls.Add(Me.dgvEdit1)
        Me.Name = FRM_ID
        CType(Me.dgvEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvEdit4 As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecideEnd As System.Windows.Forms.Button
    Friend WithEvents btnDecideNext As System.Windows.Forms.Button
    Friend WithEvents dgvEdit3 As System.Windows.Forms.DataGridView
    Friend WithEvents lblName1 As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecideBack As System.Windows.Forms.Button
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvEdit2 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit1 As System.Windows.Forms.DataGridView
    Friend WithEvents dgvEdit5 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
