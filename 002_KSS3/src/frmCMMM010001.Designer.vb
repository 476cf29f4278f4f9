<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMM010001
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
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtKyouikuIinkai = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtKouritsuTantousha = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtKouritsuTel = New System.Windows.Forms.TextBox
        Me.txtTijiName = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtShiritsuTel = New System.Windows.Forms.TextBox
        Me.txtShiritsuTantousha = New System.Windows.Forms.TextBox
        Me.txtTiji = New System.Windows.Forms.TextBox
        Me.txtTDFK = New System.Windows.Forms.TextBox
        Me.txtCode = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.dgvMain = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label11.Location = New System.Drawing.Point(47, 557)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 12)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "教育委員会"
        '
        'txtKyouikuIinkai
        '
        Me.txtKyouikuIinkai.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtKyouikuIinkai.Location = New System.Drawing.Point(117, 553)
        Me.txtKyouikuIinkai.MaxLength = 100
        Me.txtKyouikuIinkai.Name = "txtKyouikuIinkai"
        Me.txtKyouikuIinkai.Size = New System.Drawing.Size(241, 19)
        Me.txtKyouikuIinkai.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label10.Location = New System.Drawing.Point(58, 610)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "公立担当"
        '
        'txtKouritsuTantousha
        '
        Me.txtKouritsuTantousha.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtKouritsuTantousha.Location = New System.Drawing.Point(117, 607)
        Me.txtKouritsuTantousha.MaxLength = 100
        Me.txtKouritsuTantousha.Name = "txtKouritsuTantousha"
        Me.txtKouritsuTantousha.Size = New System.Drawing.Size(241, 19)
        Me.txtKouritsuTantousha.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label8.Location = New System.Drawing.Point(378, 610)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 12)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "公立担当電話番号"
        '
        'txtKouritsuTel
        '
        Me.txtKouritsuTel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtKouritsuTel.Location = New System.Drawing.Point(486, 607)
        Me.txtKouritsuTel.MaxLength = 40
        Me.txtKouritsuTel.Name = "txtKouritsuTel"
        Me.txtKouritsuTel.Size = New System.Drawing.Size(156, 19)
        Me.txtKouritsuTel.TabIndex = 9
        '
        'txtTijiName
        '
        Me.txtTijiName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtTijiName.Location = New System.Drawing.Point(484, 524)
        Me.txtTijiName.MaxLength = 100
        Me.txtTijiName.Name = "txtTijiName"
        Me.txtTijiName.Size = New System.Drawing.Size(156, 19)
        Me.txtTijiName.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label7.Location = New System.Drawing.Point(424, 527)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "知事氏名"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label6.Location = New System.Drawing.Point(378, 583)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(101, 12)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "私立担当電話番号"
        '
        'txtShiritsuTel
        '
        Me.txtShiritsuTel.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtShiritsuTel.Location = New System.Drawing.Point(486, 579)
        Me.txtShiritsuTel.MaxLength = 40
        Me.txtShiritsuTel.Name = "txtShiritsuTel"
        Me.txtShiritsuTel.Size = New System.Drawing.Size(156, 19)
        Me.txtShiritsuTel.TabIndex = 7
        '
        'txtShiritsuTantousha
        '
        Me.txtShiritsuTantousha.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtShiritsuTantousha.Location = New System.Drawing.Point(117, 580)
        Me.txtShiritsuTantousha.MaxLength = 100
        Me.txtShiritsuTantousha.Name = "txtShiritsuTantousha"
        Me.txtShiritsuTantousha.Size = New System.Drawing.Size(241, 19)
        Me.txtShiritsuTantousha.TabIndex = 6
        '
        'txtTiji
        '
        Me.txtTiji.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtTiji.Location = New System.Drawing.Point(117, 526)
        Me.txtTiji.MaxLength = 100
        Me.txtTiji.Name = "txtTiji"
        Me.txtTiji.Size = New System.Drawing.Size(156, 19)
        Me.txtTiji.TabIndex = 3
        '
        'txtTDFK
        '
        Me.txtTDFK.Enabled = False
        Me.txtTDFK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtTDFK.Location = New System.Drawing.Point(484, 499)
        Me.txtTDFK.MaxLength = 20
        Me.txtTDFK.Name = "txtTDFK"
        Me.txtTDFK.Size = New System.Drawing.Size(156, 19)
        Me.txtTDFK.TabIndex = 2
        '
        'txtCode
        '
        Me.txtCode.Enabled = False
        Me.txtCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCode.Location = New System.Drawing.Point(117, 499)
        Me.txtCode.MaxLength = 4
        Me.txtCode.Name = "txtCode"
        Me.txtCode.Size = New System.Drawing.Size(104, 19)
        Me.txtCode.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(58, 584)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "私立担当"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(81, 530)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "知事"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(424, 502)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "都道府県"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(72, 503)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "コード"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(45, 44)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(274, 35)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "都道府県マスタ"
        '
        'dgvMain
        '
        Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column6, Me.Column9, Me.Column4, Me.Column5, Me.Column7, Me.Column8})
        Me.dgvMain.Location = New System.Drawing.Point(47, 114)
        Me.dgvMain.MultiSelect = False
        Me.dgvMain.Name = "dgvMain"
        Me.dgvMain.RowHeadersVisible = False
        Me.dgvMain.RowTemplate.Height = 21
        Me.dgvMain.Size = New System.Drawing.Size(885, 359)
        Me.dgvMain.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "コード"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.HeaderText = "都道府県"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "知事"
        Me.Column3.Name = "Column3"
        '
        'Column6
        '
        Me.Column6.HeaderText = "知事氏名"
        Me.Column6.Name = "Column6"
        '
        'Column9
        '
        Me.Column9.HeaderText = "教育委員会"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 150
        '
        'Column4
        '
        Me.Column4.HeaderText = "私立担当"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 150
        '
        'Column5
        '
        Me.Column5.HeaderText = "私立担当電話番号"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 150
        '
        'Column7
        '
        Me.Column7.HeaderText = "公立担当"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 150
        '
        'Column8
        '
        Me.Column8.HeaderText = "公立担当電話番号"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 150
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(726, 583)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
        Me.btnUpdate.TabIndex = 9
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(832, 583)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 12)
        Me.Label1.TabIndex = 0
        '
        'frmCMMM010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.txtKyouikuIinkai)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtKouritsuTel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtKouritsuTantousha)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtTijiName)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtShiritsuTel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtShiritsuTantousha)
        Me.Controls.Add(Me.txtTiji)
        Me.Controls.Add(Me.txtTDFK)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.dgvMain)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmCMMM010001"
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtKyouikuIinkai As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtKouritsuTantousha As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtKouritsuTel As System.Windows.Forms.TextBox
    Friend WithEvents txtTijiName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtShiritsuTel As System.Windows.Forms.TextBox
    Friend WithEvents txtShiritsuTantousha As System.Windows.Forms.TextBox
    Friend WithEvents txtTiji As System.Windows.Forms.TextBox
    Friend WithEvents txtTDFK As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
