<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMM030001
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
        Me.dgvMain = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSettisyaId = New System.Windows.Forms.TextBox()
        Me.txtSettisyaName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.txtDaihyoYaku = New System.Windows.Forms.TextBox()
        Me.txtDaihyoName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lstKubun = New System.Windows.Forms.ListBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvMain
        '
        Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6})
        Me.dgvMain.Location = New System.Drawing.Point(58, 95)
        Me.dgvMain.MultiSelect = False
        Me.dgvMain.Name = "dgvMain"
        Me.dgvMain.RowTemplate.Height = 21
        Me.dgvMain.Size = New System.Drawing.Size(858, 365)
        Me.dgvMain.TabIndex = 0
        '
        'Column1
        '
        Me.Column1.HeaderText = "都道府県コード"
        Me.Column1.Name = "Column1"
        Me.Column1.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "設置者区分"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "設置者コード"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "設置者名"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 150
        '
        'Column5
        '
        Me.Column5.HeaderText = "代表者(役職)"
        Me.Column5.Name = "Column5"
        '
        'Column6
        '
        Me.Column6.HeaderText = "代表者(氏名)"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 150
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(161, 494)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "設置者コード"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(53, 494)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "設置者区分"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(269, 494)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "設置者名"
        '
        'txtSettisyaId
        '
        Me.txtSettisyaId.Enabled = False
        Me.txtSettisyaId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSettisyaId.Location = New System.Drawing.Point(159, 509)
        Me.txtSettisyaId.MaxLength = 4
        Me.txtSettisyaId.Name = "txtSettisyaId"
        Me.txtSettisyaId.Size = New System.Drawing.Size(82, 19)
        Me.txtSettisyaId.TabIndex = 2
        '
        'txtSettisyaName
        '
        Me.txtSettisyaName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSettisyaName.Location = New System.Drawing.Point(271, 509)
        Me.txtSettisyaName.MaxLength = 60
        Me.txtSettisyaName.Name = "txtSettisyaName"
        Me.txtSettisyaName.Size = New System.Drawing.Size(456, 19)
        Me.txtSettisyaName.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(269, 542)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "代表者（役職、氏名）"
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(584, 604)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
        Me.btnUpdate.TabIndex = 6
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(817, 604)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 8
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtDaihyoYaku
        '
        Me.txtDaihyoYaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoYaku.Location = New System.Drawing.Point(271, 557)
        Me.txtDaihyoYaku.MaxLength = 60
        Me.txtDaihyoYaku.Name = "txtDaihyoYaku"
        Me.txtDaihyoYaku.Size = New System.Drawing.Size(123, 19)
        Me.txtDaihyoYaku.TabIndex = 4
        '
        'txtDaihyoName
        '
        Me.txtDaihyoName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtDaihyoName.Location = New System.Drawing.Point(411, 557)
        Me.txtDaihyoName.MaxLength = 60
        Me.txtDaihyoName.Name = "txtDaihyoName"
        Me.txtDaihyoName.Size = New System.Drawing.Size(316, 19)
        Me.txtDaihyoName.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(46, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(237, 35)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "設置者マスタ"
        '
        'lstKubun
        '
        Me.lstKubun.Enabled = False
        Me.lstKubun.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lstKubun.FormattingEnabled = True
        Me.lstKubun.ItemHeight = 12
        Me.lstKubun.Location = New System.Drawing.Point(55, 509)
        Me.lstKubun.Name = "lstKubun"
        Me.lstKubun.Size = New System.Drawing.Size(82, 52)
        Me.lstKubun.TabIndex = 1
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(690, 604)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(100, 35)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmCMMM030001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lstKubun)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtDaihyoName)
        Me.Controls.Add(Me.txtDaihyoYaku)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSettisyaName)
        Me.Controls.Add(Me.txtSettisyaId)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dgvMain)
        Me.Name = "frmCMMM030001"
        CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSettisyaId As System.Windows.Forms.TextBox
    Friend WithEvents txtSettisyaName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtDaihyoYaku As System.Windows.Forms.TextBox
    Friend WithEvents txtDaihyoName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lstKubun As System.Windows.Forms.ListBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
