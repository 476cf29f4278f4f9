<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMFP020001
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
        Me.btnClose = New System.Windows.Forms.Button
        Me.dgvFormList = New System.Windows.Forms.DataGridView
        Me.Column4 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvSchoolList = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label1 = New System.Windows.Forms.Label
        Me.chbSchool = New System.Windows.Forms.CheckBox
        Me.chbStudent = New System.Windows.Forms.CheckBox
        Me.lblText = New System.Windows.Forms.Label
        Me.chbFormAll = New System.Windows.Forms.CheckBox
        Me.chbSchoolAll = New System.Windows.Forms.CheckBox
        Me.btnOutPDF = New System.Windows.Forms.Button
        Me.btnOutExcel = New System.Windows.Forms.Button
        Me.XlsExport1 = New GrapeCity.ActiveReports.Export.Excel.Section.XlsExport
        Me.PdfExport1 = New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
        CType(Me.dgvFormList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(698, 20)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 28
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dgvFormList
        '
        Me.dgvFormList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFormList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column5})
        Me.dgvFormList.Location = New System.Drawing.Point(432, 136)
        Me.dgvFormList.Name = "dgvFormList"
        Me.dgvFormList.RowHeadersVisible = False
        Me.dgvFormList.RowTemplate.Height = 21
        Me.dgvFormList.Size = New System.Drawing.Size(358, 405)
        Me.dgvFormList.TabIndex = 26
        '
        'Column4
        '
        Me.Column4.HeaderText = "選択"
        Me.Column4.Name = "Column4"
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column4.Width = 40
        '
        'Column5
        '
        Me.Column5.HeaderText = "帳票名"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 280
        '
        'dgvSchoolList
        '
        Me.dgvSchoolList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchoolList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.dgvSchoolList.Location = New System.Drawing.Point(15, 137)
        Me.dgvSchoolList.Name = "dgvSchoolList"
        Me.dgvSchoolList.RowHeadersVisible = False
        Me.dgvSchoolList.RowTemplate.Height = 21
        Me.dgvSchoolList.Size = New System.Drawing.Size(395, 404)
        Me.dgvSchoolList.TabIndex = 25
        '
        'Column1
        '
        Me.Column1.HeaderText = "選択"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 40
        '
        'Column2
        '
        Me.Column2.HeaderText = "学校コード"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 80
        '
        'Column3
        '
        Me.Column3.HeaderText = "学校名"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 240
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(22, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 27)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "帳票ファイル出力"
        '
        'chbSchool
        '
        Me.chbSchool.AutoSize = True
        Me.chbSchool.Location = New System.Drawing.Point(124, 93)
        Me.chbSchool.Name = "chbSchool"
        Me.chbSchool.Size = New System.Drawing.Size(60, 16)
        Me.chbSchool.TabIndex = 30
        Me.chbSchool.Text = "学校宛"
        Me.chbSchool.UseVisualStyleBackColor = True
        Me.chbSchool.Visible = False
        '
        'chbStudent
        '
        Me.chbStudent.AutoSize = True
        Me.chbStudent.Checked = True
        Me.chbStudent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbStudent.Location = New System.Drawing.Point(42, 93)
        Me.chbStudent.Name = "chbStudent"
        Me.chbStudent.Size = New System.Drawing.Size(60, 16)
        Me.chbStudent.TabIndex = 31
        Me.chbStudent.Text = "生徒宛"
        Me.chbStudent.UseVisualStyleBackColor = True
        Me.chbStudent.Visible = False
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(40, 64)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(122, 12)
        Me.lblText.TabIndex = 32
        Me.lblText.Text = "必要書類を出力します。"
        '
        'chbFormAll
        '
        Me.chbFormAll.AutoSize = True
        Me.chbFormAll.Checked = True
        Me.chbFormAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbFormAll.Location = New System.Drawing.Point(441, 116)
        Me.chbFormAll.Name = "chbFormAll"
        Me.chbFormAll.Size = New System.Drawing.Size(86, 16)
        Me.chbFormAll.TabIndex = 35
        Me.chbFormAll.Text = "すべてを選択"
        Me.chbFormAll.UseVisualStyleBackColor = True
        Me.chbFormAll.Visible = False
        '
        'chbSchoolAll
        '
        Me.chbSchoolAll.AutoSize = True
        Me.chbSchoolAll.Checked = True
        Me.chbSchoolAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSchoolAll.Location = New System.Drawing.Point(25, 117)
        Me.chbSchoolAll.Name = "chbSchoolAll"
        Me.chbSchoolAll.Size = New System.Drawing.Size(86, 16)
        Me.chbSchoolAll.TabIndex = 34
        Me.chbSchoolAll.Text = "すべてを選択"
        Me.chbSchoolAll.UseVisualStyleBackColor = True
        Me.chbSchoolAll.Visible = False
        '
        'btnOutPDF
        '
        Me.btnOutPDF.Location = New System.Drawing.Point(509, 20)
        Me.btnOutPDF.Name = "btnOutPDF"
        Me.btnOutPDF.Size = New System.Drawing.Size(90, 35)
        Me.btnOutPDF.TabIndex = 36
        Me.btnOutPDF.Text = "PDF出力"
        Me.btnOutPDF.UseVisualStyleBackColor = True
        '
        'btnOutExcel
        '
        Me.btnOutExcel.Location = New System.Drawing.Point(605, 20)
        Me.btnOutExcel.Name = "btnOutExcel"
        Me.btnOutExcel.Size = New System.Drawing.Size(90, 35)
        Me.btnOutExcel.TabIndex = 37
        Me.btnOutExcel.Text = "Excel出力"
        Me.btnOutExcel.UseVisualStyleBackColor = True
        '
        'XlsExport1
        '
        Me.XlsExport1.Pagination = True
        Me.XlsExport1.Tweak = 0
        '
        'PdfExport1
        '
        Me.PdfExport1.Pagination = True
        '
        'frmCMFP020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(805, 554)
        Me.Controls.Add(Me.btnOutExcel)
        Me.Controls.Add(Me.btnOutPDF)
        Me.Controls.Add(Me.chbFormAll)
        Me.Controls.Add(Me.chbSchoolAll)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.chbSchool)
        Me.Controls.Add(Me.chbStudent)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvFormList)
        Me.Controls.Add(Me.dgvSchoolList)
        Me.Controls.Add(Me.Label1)
        Me.Name = FRM_ID
        CType(Me.dgvFormList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvFormList As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSchoolList As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chbSchool As System.Windows.Forms.CheckBox
    Friend WithEvents chbStudent As System.Windows.Forms.CheckBox
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents chbFormAll As System.Windows.Forms.CheckBox
    Friend WithEvents chbSchoolAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnOutPDF As System.Windows.Forms.Button
    Friend WithEvents btnOutExcel As System.Windows.Forms.Button
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents XlsExport1 As GrapeCity.ActiveReports.Export.Excel.Section.XlsExport
    Friend WithEvents PdfExport1 As GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
End Class
