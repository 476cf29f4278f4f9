<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMFP010001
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
        Me.lblText = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.dgvFormList = New System.Windows.Forms.DataGridView()
        Me.Column4 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvFormSchoolList = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chbAllForm = New System.Windows.Forms.CheckBox()
        Me.chbAllSchool = New System.Windows.Forms.CheckBox()
        Me.btnOutPDF = New System.Windows.Forms.Button()
        Me.btnOutExcel = New System.Windows.Forms.Button()
        Me.XlsExport1 = New GrapeCity.ActiveReports.Export.Excel.Section.XlsExport()
        Me.PdfExport1 = New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport()
        CType(Me.dgvFormList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFormSchoolList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(43, 71)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(122, 12)
        Me.lblText.TabIndex = 29
        Me.lblText.Text = "必要書類を出力します。"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(693, 34)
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
        Me.dgvFormList.Location = New System.Drawing.Point(440, 121)
        Me.dgvFormList.Name = "dgvFormList"
        Me.dgvFormList.RowHeadersVisible = False
        Me.dgvFormList.RowTemplate.Height = 21
        Me.dgvFormList.Size = New System.Drawing.Size(344, 391)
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
        Me.Column5.Width = 250
        '
        'dgvFormSchoolList
        '
        Me.dgvFormSchoolList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFormSchoolList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.dgvFormSchoolList.Location = New System.Drawing.Point(25, 121)
        Me.dgvFormSchoolList.Name = "dgvFormSchoolList"
        Me.dgvFormSchoolList.RowHeadersVisible = False
        Me.dgvFormSchoolList.RowTemplate.Height = 21
        Me.dgvFormSchoolList.Size = New System.Drawing.Size(400, 392)
        Me.dgvFormSchoolList.TabIndex = 25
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
        Me.Label1.Location = New System.Drawing.Point(25, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(244, 27)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "帳票ファイル出力"
        '
        'chbAllForm
        '
        Me.chbAllForm.AutoSize = True
        Me.chbAllForm.Checked = True
        Me.chbAllForm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAllForm.Location = New System.Drawing.Point(447, 99)
        Me.chbAllForm.Name = "chbAllForm"
        Me.chbAllForm.Size = New System.Drawing.Size(86, 16)
        Me.chbAllForm.TabIndex = 31
        Me.chbAllForm.Text = "すべてを選択"
        Me.chbAllForm.UseVisualStyleBackColor = True
        Me.chbAllForm.Visible = False
        '
        'chbAllSchool
        '
        Me.chbAllSchool.AutoSize = True
        Me.chbAllSchool.Checked = True
        Me.chbAllSchool.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbAllSchool.Location = New System.Drawing.Point(30, 99)
        Me.chbAllSchool.Name = "chbAllSchool"
        Me.chbAllSchool.Size = New System.Drawing.Size(86, 16)
        Me.chbAllSchool.TabIndex = 30
        Me.chbAllSchool.Text = "すべてを選択"
        Me.chbAllSchool.UseVisualStyleBackColor = True
        Me.chbAllSchool.Visible = False
        '
        'btnOutPDF
        '
        Me.btnOutPDF.Location = New System.Drawing.Point(501, 34)
        Me.btnOutPDF.Name = "btnOutPDF"
        Me.btnOutPDF.Size = New System.Drawing.Size(90, 35)
        Me.btnOutPDF.TabIndex = 32
        Me.btnOutPDF.Text = "PDF出力"
        Me.btnOutPDF.UseVisualStyleBackColor = True
        '
        'btnOutExcel
        '
        Me.btnOutExcel.Location = New System.Drawing.Point(597, 34)
        Me.btnOutExcel.Name = "btnOutExcel"
        Me.btnOutExcel.Size = New System.Drawing.Size(90, 35)
        Me.btnOutExcel.TabIndex = 33
        Me.btnOutExcel.Text = "Excel出力"
        Me.btnOutExcel.UseVisualStyleBackColor = True
        '
        'XlsExport1
        '
        Me.XlsExport1.Pagination = True
        Me.XlsExport1.Tweak = CType(0, Short)
        '
        'PdfExport1
        '
        Me.PdfExport1.Pagination = True
        '
        'frmCMFP010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 532)
        Me.Controls.Add(Me.btnOutExcel)
        Me.Controls.Add(Me.btnOutPDF)
        Me.Controls.Add(Me.chbAllForm)
        Me.Controls.Add(Me.chbAllSchool)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvFormList)
        Me.Controls.Add(Me.dgvFormSchoolList)
        Me.Controls.Add(Me.Label1)
        Me.Name = FRM_ID
        CType(Me.dgvFormList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFormSchoolList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvFormList As System.Windows.Forms.DataGridView
    Friend WithEvents dgvFormSchoolList As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chbAllForm As System.Windows.Forms.CheckBox
    Friend WithEvents chbAllSchool As System.Windows.Forms.CheckBox
    Friend WithEvents btnOutPDF As System.Windows.Forms.Button
    Friend WithEvents btnOutExcel As System.Windows.Forms.Button
    Friend WithEvents XlsExport1 As GrapeCity.ActiveReports.Export.Excel.Section.XlsExport
    Friend WithEvents PdfExport1 As GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
