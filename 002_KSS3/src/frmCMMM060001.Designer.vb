<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMM060001
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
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
    Me.lstKubun = New System.Windows.Forms.ListBox()
    Me.txtAddress3 = New System.Windows.Forms.TextBox()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.txtAddress2 = New System.Windows.Forms.TextBox()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.txtAddress1 = New System.Windows.Forms.TextBox()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.txtPost = New System.Windows.Forms.TextBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.txtTDFK = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.txtDaihyoName = New System.Windows.Forms.TextBox()
    Me.txtDaihyoYaku = New System.Windows.Forms.TextBox()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.btnUpdate = New System.Windows.Forms.Button()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.txtSettisyaName = New System.Windows.Forms.TextBox()
    Me.txtSettisyaId = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.dgvMain = New System.Windows.Forms.DataGridView()
    Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lstKubun
    '
    Me.lstKubun.Enabled = False
    Me.lstKubun.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.lstKubun.FormattingEnabled = True
    Me.lstKubun.ItemHeight = 12
    Me.lstKubun.Items.AddRange(New Object() {"0：その他", "1：国立", "2：専修"})
    Me.lstKubun.Location = New System.Drawing.Point(130, 336)
    Me.lstKubun.Name = "lstKubun"
    Me.lstKubun.Size = New System.Drawing.Size(82, 52)
    Me.lstKubun.TabIndex = 34
    '
    'txtAddress3
    '
    Me.txtAddress3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtAddress3.Location = New System.Drawing.Point(114, 475)
    Me.txtAddress3.Name = "txtAddress3"
    Me.txtAddress3.Size = New System.Drawing.Size(472, 19)
    Me.txtAddress3.TabIndex = 44
    Me.txtAddress3.Visible = False
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label10.Location = New System.Drawing.Point(22, 478)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(35, 12)
    Me.Label10.TabIndex = 53
    Me.Label10.Text = "住所3"
    Me.Label10.Visible = False
    '
    'txtAddress2
    '
    Me.txtAddress2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtAddress2.Location = New System.Drawing.Point(114, 450)
    Me.txtAddress2.Name = "txtAddress2"
    Me.txtAddress2.Size = New System.Drawing.Size(472, 19)
    Me.txtAddress2.TabIndex = 43
    Me.txtAddress2.Visible = False
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label8.Location = New System.Drawing.Point(22, 453)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(35, 12)
    Me.Label8.TabIndex = 52
    Me.Label8.Text = "住所2"
    Me.Label8.Visible = False
    '
    'txtAddress1
    '
    Me.txtAddress1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtAddress1.Location = New System.Drawing.Point(114, 425)
    Me.txtAddress1.Name = "txtAddress1"
    Me.txtAddress1.Size = New System.Drawing.Size(472, 19)
    Me.txtAddress1.TabIndex = 42
    Me.txtAddress1.Visible = False
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label7.Location = New System.Drawing.Point(22, 428)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(35, 12)
    Me.Label7.TabIndex = 51
    Me.Label7.Text = "住所1"
    Me.Label7.Visible = False
    '
    'txtPost
    '
    Me.txtPost.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtPost.Location = New System.Drawing.Point(114, 400)
    Me.txtPost.Name = "txtPost"
    Me.txtPost.Size = New System.Drawing.Size(82, 19)
    Me.txtPost.TabIndex = 38
    Me.txtPost.Visible = False
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label6.Location = New System.Drawing.Point(22, 403)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(53, 12)
    Me.Label6.TabIndex = 50
    Me.Label6.Text = "郵便番号"
    Me.Label6.Visible = False
    '
    'txtTDFK
    '
    Me.txtTDFK.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtTDFK.Location = New System.Drawing.Point(114, 502)
    Me.txtTDFK.Name = "txtTDFK"
    Me.txtTDFK.Size = New System.Drawing.Size(82, 19)
    Me.txtTDFK.TabIndex = 45
    Me.txtTDFK.Visible = False
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label5.Location = New System.Drawing.Point(22, 509)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(89, 12)
    Me.Label5.TabIndex = 49
    Me.Label5.Text = "都道府県コード"
    Me.Label5.Visible = False
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Label9.Location = New System.Drawing.Point(18, 27)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(237, 35)
    Me.Label9.TabIndex = 48
    Me.Label9.Text = "設置者マスタ"
    '
    'txtDaihyoName
    '
    Me.txtDaihyoName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtDaihyoName.Location = New System.Drawing.Point(361, 400)
    Me.txtDaihyoName.Name = "txtDaihyoName"
    Me.txtDaihyoName.Size = New System.Drawing.Size(347, 19)
    Me.txtDaihyoName.TabIndex = 40
    '
    'txtDaihyoYaku
    '
    Me.txtDaihyoYaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtDaihyoYaku.Location = New System.Drawing.Point(252, 400)
    Me.txtDaihyoYaku.Name = "txtDaihyoYaku"
    Me.txtDaihyoYaku.Size = New System.Drawing.Size(82, 19)
    Me.txtDaihyoYaku.TabIndex = 39
    '
    'btnClose
    '
    Me.btnClose.Location = New System.Drawing.Point(673, 417)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(100, 35)
    Me.btnClose.TabIndex = 47
    Me.btnClose.Text = "閉じる"
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'btnUpdate
    '
    Me.btnUpdate.Location = New System.Drawing.Point(557, 417)
    Me.btnUpdate.Name = "btnUpdate"
    Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
    Me.btnUpdate.TabIndex = 46
    Me.btnUpdate.Text = "更新"
    Me.btnUpdate.UseVisualStyleBackColor = True
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label4.Location = New System.Drawing.Point(250, 381)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(125, 12)
    Me.Label4.TabIndex = 41
    Me.Label4.Text = "代表者（役職、氏名）"
    '
    'txtSettisyaName
    '
    Me.txtSettisyaName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtSettisyaName.Location = New System.Drawing.Point(252, 336)
    Me.txtSettisyaName.Name = "txtSettisyaName"
    Me.txtSettisyaName.Size = New System.Drawing.Size(456, 19)
    Me.txtSettisyaName.TabIndex = 37
    '
    'txtSettisyaId
    '
    Me.txtSettisyaId.Enabled = False
    Me.txtSettisyaId.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.txtSettisyaId.Location = New System.Drawing.Point(20, 336)
    Me.txtSettisyaId.Name = "txtSettisyaId"
    Me.txtSettisyaId.Size = New System.Drawing.Size(82, 19)
    Me.txtSettisyaId.TabIndex = 32
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label3.Location = New System.Drawing.Point(250, 321)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(53, 12)
    Me.Label3.TabIndex = 36
    Me.Label3.Text = "設置者名"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label2.Location = New System.Drawing.Point(128, 321)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(29, 12)
    Me.Label2.TabIndex = 35
    Me.Label2.Text = "区分"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
    Me.Label1.Location = New System.Drawing.Point(22, 321)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(77, 12)
    Me.Label1.TabIndex = 33
    Me.Label1.Text = "設置者コード"
    '
    'dgvMain
    '
    Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10})
    Me.dgvMain.Location = New System.Drawing.Point(24, 75)
    Me.dgvMain.MultiSelect = False
    Me.dgvMain.Name = "dgvMain"
    Me.dgvMain.RowTemplate.Height = 21
    Me.dgvMain.Size = New System.Drawing.Size(772, 226)
    Me.dgvMain.TabIndex = 31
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
    Me.Column2.Visible = False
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
    Me.Column4.Width = 300
    '
    'Column5
    '
    Me.Column5.HeaderText = "代表者役職"
    Me.Column5.Name = "Column5"
    Me.Column5.Visible = False
    '
    'Column6
    '
    Me.Column6.HeaderText = "代表者名"
    Me.Column6.Name = "Column6"
    Me.Column6.Visible = False
    '
    'Column7
    '
    Me.Column7.HeaderText = "郵便番号"
    Me.Column7.Name = "Column7"
    Me.Column7.Visible = False
    '
    'Column8
    '
    Me.Column8.HeaderText = "住所1"
    Me.Column8.Name = "Column8"
    Me.Column8.Visible = False
    '
    'Column9
    '
    Me.Column9.HeaderText = "住所2"
    Me.Column9.Name = "Column9"
    Me.Column9.Visible = False
    '
    'Column10
    '
    Me.Column10.HeaderText = "住所3"
    Me.Column10.Name = "Column10"
    Me.Column10.Visible = False
    '
    'frmCMMM060001
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(826, 540)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.btnUpdate)
    Me.Controls.Add(Me.lstKubun)
    Me.Controls.Add(Me.txtAddress3)
    Me.Controls.Add(Me.Label10)
    Me.Controls.Add(Me.txtAddress2)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.txtAddress1)
    Me.Controls.Add(Me.Label7)
    Me.Controls.Add(Me.txtPost)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.txtTDFK)
    Me.Controls.Add(Me.Label5)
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
    Me.Name = "frmCMMM060001"
    CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lstKubun As System.Windows.Forms.ListBox
  Friend WithEvents txtAddress3 As System.Windows.Forms.TextBox
  Friend WithEvents Label10 As System.Windows.Forms.Label
  Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents txtPost As System.Windows.Forms.TextBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents txtTDFK As System.Windows.Forms.TextBox
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents txtDaihyoName As System.Windows.Forms.TextBox
  Friend WithEvents txtDaihyoYaku As System.Windows.Forms.TextBox
  Friend WithEvents btnClose As System.Windows.Forms.Button
  Friend WithEvents btnUpdate As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents txtSettisyaName As System.Windows.Forms.TextBox
  Friend WithEvents txtSettisyaId As System.Windows.Forms.TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents dgvMain As System.Windows.Forms.DataGridView
  Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class
