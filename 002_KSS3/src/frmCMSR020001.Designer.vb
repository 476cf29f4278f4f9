<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMSR020001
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
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnConfiguration = New System.Windows.Forms.Button()
        Me.tbcMstKannri = New System.Windows.Forms.TabPage()
        Me.btnBackup = New System.Windows.Forms.Button()
        Me.btnSettishaMst = New System.Windows.Forms.Button()
        Me.btnSchoolMst = New System.Windows.Forms.Button()
        Me.btnTDFKMst = New System.Windows.Forms.Button()
        Me.cmbNendo = New System.Windows.Forms.ComboBox()
        Me.btnApplication = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dgvSchoolList = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.tbcShinseisho = New System.Windows.Forms.TabPage()
        Me.tbcKensakuShori = New System.Windows.Forms.TabPage()
        Me.cmbSchoolCourse = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbSchoolShu = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSchoolCode = New System.Windows.Forms.TextBox()
        Me.txtSchoolName = New System.Windows.Forms.TextBox()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.lblTDFKName = New System.Windows.Forms.Label()
        Me.tbcMstKannri.SuspendLayout()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcShinseisho.SuspendLayout()
        Me.tbcKensakuShori.SuspendLayout()
        Me.tbcMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(767, 118)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(100, 35)
        Me.btnSelect.TabIndex = 8
        Me.btnSelect.Text = "学校選択"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(29, 28)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(758, 29)
        Me.lblSystemTitle.TabIndex = 1
        Me.lblSystemTitle.Text = "高等学校等就学支援金事務処理システム(都道府県用)"
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(767, 51)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(100, 35)
        Me.btnClear.TabIndex = 7
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnConfiguration
        '
        Me.btnConfiguration.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnConfiguration.Location = New System.Drawing.Point(266, 102)
        Me.btnConfiguration.Name = "btnConfiguration"
        Me.btnConfiguration.Size = New System.Drawing.Size(180, 35)
        Me.btnConfiguration.TabIndex = 4
        Me.btnConfiguration.Text = "環境設定"
        Me.btnConfiguration.UseVisualStyleBackColor = True
        '
        'tbcMstKannri
        '
        Me.tbcMstKannri.BackColor = System.Drawing.Color.Transparent
        Me.tbcMstKannri.Controls.Add(Me.btnConfiguration)
        Me.tbcMstKannri.Controls.Add(Me.btnBackup)
        Me.tbcMstKannri.Controls.Add(Me.btnSettishaMst)
        Me.tbcMstKannri.Controls.Add(Me.btnSchoolMst)
        Me.tbcMstKannri.Controls.Add(Me.btnTDFKMst)
        Me.tbcMstKannri.Location = New System.Drawing.Point(4, 22)
        Me.tbcMstKannri.Name = "tbcMstKannri"
        Me.tbcMstKannri.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcMstKannri.Size = New System.Drawing.Size(906, 532)
        Me.tbcMstKannri.TabIndex = 2
        Me.tbcMstKannri.Text = "マスタ管理"
        '
        'btnBackup
        '
        Me.btnBackup.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBackup.Location = New System.Drawing.Point(266, 41)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(180, 35)
        Me.btnBackup.TabIndex = 3
        Me.btnBackup.Text = "バックアップ"
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'btnSettishaMst
        '
        Me.btnSettishaMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSettishaMst.Location = New System.Drawing.Point(44, 102)
        Me.btnSettishaMst.Name = "btnSettishaMst"
        Me.btnSettishaMst.Size = New System.Drawing.Size(180, 35)
        Me.btnSettishaMst.TabIndex = 1
        Me.btnSettishaMst.Text = "設置者マスタ"
        Me.btnSettishaMst.UseVisualStyleBackColor = True
        '
        'btnSchoolMst
        '
        Me.btnSchoolMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSchoolMst.Location = New System.Drawing.Point(44, 163)
        Me.btnSchoolMst.Name = "btnSchoolMst"
        Me.btnSchoolMst.Size = New System.Drawing.Size(180, 35)
        Me.btnSchoolMst.TabIndex = 2
        Me.btnSchoolMst.Text = "学校マスタ"
        Me.btnSchoolMst.UseVisualStyleBackColor = True
        '
        'btnTDFKMst
        '
        Me.btnTDFKMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTDFKMst.Location = New System.Drawing.Point(44, 41)
        Me.btnTDFKMst.Name = "btnTDFKMst"
        Me.btnTDFKMst.Size = New System.Drawing.Size(180, 35)
        Me.btnTDFKMst.TabIndex = 0
        Me.btnTDFKMst.Text = "都道府県マスタ"
        Me.btnTDFKMst.UseVisualStyleBackColor = True
        '
        'cmbNendo
        '
        Me.cmbNendo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbNendo.FormattingEnabled = True
        Me.cmbNendo.Location = New System.Drawing.Point(180, 26)
        Me.cmbNendo.Name = "cmbNendo"
        Me.cmbNendo.Size = New System.Drawing.Size(121, 20)
        Me.cmbNendo.TabIndex = 1
        Me.cmbNendo.Text = "平成26年度"
        '
        'btnApplication
        '
        Me.btnApplication.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnApplication.Location = New System.Drawing.Point(42, 36)
        Me.btnApplication.Name = "btnApplication"
        Me.btnApplication.Size = New System.Drawing.Size(180, 35)
        Me.btnApplication.TabIndex = 0
        Me.btnApplication.Text = "様式出力"
        Me.btnApplication.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(65, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "処理対象年度"
        '
        'dgvSchoolList
        '
        Me.dgvSchoolList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchoolList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column4, Me.Column3, Me.Column2, Me.Column5})
        Me.dgvSchoolList.Location = New System.Drawing.Point(40, 167)
        Me.dgvSchoolList.Name = "dgvSchoolList"
        Me.dgvSchoolList.RowHeadersVisible = False
        Me.dgvSchoolList.RowTemplate.Height = 21
        Me.dgvSchoolList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSchoolList.Size = New System.Drawing.Size(827, 336)
        Me.dgvSchoolList.TabIndex = 9
        '
        'Column1
        '
        Me.Column1.HeaderText = "学校コード"
        Me.Column1.Name = "Column1"
        '
        'Column4
        '
        Me.Column4.HeaderText = "国公私"
        Me.Column4.Name = "Column4"
        '
        'Column3
        '
        Me.Column3.HeaderText = "学校種・課程等"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 200
        '
        'Column2
        '
        Me.Column2.HeaderText = "学校名"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 400
        '
        'Column5
        '
        Me.Column5.HeaderText = "都道府県コード"
        Me.Column5.Name = "Column5"
        Me.Column5.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(661, 51)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 35)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'tbcShinseisho
        '
        Me.tbcShinseisho.BackColor = System.Drawing.Color.Transparent
        Me.tbcShinseisho.Controls.Add(Me.btnApplication)
        Me.tbcShinseisho.Location = New System.Drawing.Point(4, 22)
        Me.tbcShinseisho.Name = "tbcShinseisho"
        Me.tbcShinseisho.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcShinseisho.Size = New System.Drawing.Size(906, 532)
        Me.tbcShinseisho.TabIndex = 1
        Me.tbcShinseisho.Text = "様式出力"
        '
        'tbcKensakuShori
        '
        Me.tbcKensakuShori.BackColor = System.Drawing.Color.Transparent
        Me.tbcKensakuShori.Controls.Add(Me.cmbSchoolCourse)
        Me.tbcKensakuShori.Controls.Add(Me.Label5)
        Me.tbcKensakuShori.Controls.Add(Me.cmbSchoolShu)
        Me.tbcKensakuShori.Controls.Add(Me.Label3)
        Me.tbcKensakuShori.Controls.Add(Me.btnClear)
        Me.tbcKensakuShori.Controls.Add(Me.btnSelect)
        Me.tbcKensakuShori.Controls.Add(Me.cmbNendo)
        Me.tbcKensakuShori.Controls.Add(Me.Label4)
        Me.tbcKensakuShori.Controls.Add(Me.dgvSchoolList)
        Me.tbcKensakuShori.Controls.Add(Me.btnSearch)
        Me.tbcKensakuShori.Controls.Add(Me.Label1)
        Me.tbcKensakuShori.Controls.Add(Me.Label2)
        Me.tbcKensakuShori.Controls.Add(Me.txtSchoolCode)
        Me.tbcKensakuShori.Controls.Add(Me.txtSchoolName)
        Me.tbcKensakuShori.Location = New System.Drawing.Point(4, 22)
        Me.tbcKensakuShori.Name = "tbcKensakuShori"
        Me.tbcKensakuShori.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcKensakuShori.Size = New System.Drawing.Size(906, 532)
        Me.tbcKensakuShori.TabIndex = 0
        Me.tbcKensakuShori.Text = "処理学校選択"
        '
        'cmbSchoolCourse
        '
        Me.cmbSchoolCourse.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSchoolCourse.FormattingEnabled = True
        Me.cmbSchoolCourse.Location = New System.Drawing.Point(180, 108)
        Me.cmbSchoolCourse.Name = "cmbSchoolCourse"
        Me.cmbSchoolCourse.Size = New System.Drawing.Size(249, 20)
        Me.cmbSchoolCourse.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(67, 111)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 12)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "学校種・課程等"
        '
        'cmbSchoolShu
        '
        Me.cmbSchoolShu.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSchoolShu.FormattingEnabled = True
        Me.cmbSchoolShu.Location = New System.Drawing.Point(180, 79)
        Me.cmbSchoolShu.Name = "cmbSchoolShu"
        Me.cmbSchoolShu.Size = New System.Drawing.Size(121, 20)
        Me.cmbSchoolShu.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(66, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "国公私"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(66, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "学校コード"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(67, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "学校名"
        '
        'txtSchoolCode
        '
        Me.txtSchoolCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolCode.Location = New System.Drawing.Point(180, 53)
        Me.txtSchoolCode.MaxLength = 4
        Me.txtSchoolCode.Name = "txtSchoolCode"
        Me.txtSchoolCode.Size = New System.Drawing.Size(121, 19)
        Me.txtSchoolCode.TabIndex = 2
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSchoolName.Location = New System.Drawing.Point(180, 135)
        Me.txtSchoolName.MaxLength = 60
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(388, 19)
        Me.txtSchoolName.TabIndex = 5
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tbcKensakuShori)
        Me.tbcMain.Controls.Add(Me.tbcShinseisho)
        Me.tbcMain.Controls.Add(Me.tbcMstKannri)
        Me.tbcMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcMain.Location = New System.Drawing.Point(38, 123)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(914, 558)
        Me.tbcMain.TabIndex = 1
        '
        'btnEnd
        '
        Me.btnEnd.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.Location = New System.Drawing.Point(848, 33)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(100, 35)
        Me.btnEnd.TabIndex = 0
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'lblTDFKName
        '
        Me.lblTDFKName.AutoSize = True
        Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFKName.Location = New System.Drawing.Point(52, 72)
        Me.lblTDFKName.Name = "lblTDFKName"
        Me.lblTDFKName.Size = New System.Drawing.Size(135, 19)
        Me.lblTDFKName.TabIndex = 2
        Me.lblTDFKName.Text = "都道府県名："
        '
        'frmCMSR020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.btnEnd)
        Me.Name = "frmCMSR020001"
        Me.tbcMstKannri.ResumeLayout(False)
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcShinseisho.ResumeLayout(False)
        Me.tbcKensakuShori.ResumeLayout(False)
        Me.tbcKensakuShori.PerformLayout()
        Me.tbcMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnConfiguration As System.Windows.Forms.Button
    Friend WithEvents tbcMstKannri As System.Windows.Forms.TabPage
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnSettishaMst As System.Windows.Forms.Button
    Friend WithEvents btnSchoolMst As System.Windows.Forms.Button
    Friend WithEvents btnTDFKMst As System.Windows.Forms.Button
    Friend WithEvents cmbNendo As System.Windows.Forms.ComboBox
    Friend WithEvents btnApplication As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dgvSchoolList As System.Windows.Forms.DataGridView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents tbcShinseisho As System.Windows.Forms.TabPage
    Friend WithEvents tbcKensakuShori As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolCode As System.Windows.Forms.TextBox
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolShu As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
