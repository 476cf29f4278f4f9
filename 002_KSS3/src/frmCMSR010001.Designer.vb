<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMSR010001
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
        Me.lblSystemTitle = New System.Windows.Forms.Label
        Me.tbcMain = New System.Windows.Forms.TabControl
        Me.tabSearch = New System.Windows.Forms.TabPage
        Me.cmbSchoolCourse = New System.Windows.Forms.ComboBox
        Me.txtSchoolName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.cmbNendo = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.dgvSchoolList = New System.Windows.Forms.DataGridView
        Me.SchoolCode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SchoolShu = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Katei = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SchoolName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TDFKID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnSearch = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtSchoolCode = New System.Windows.Forms.TextBox
        Me.tabApplication = New System.Windows.Forms.TabPage
        Me.btnApplication = New System.Windows.Forms.Button
        Me.tabMstManage = New System.Windows.Forms.TabPage
        Me.btnConfiguration = New System.Windows.Forms.Button
        Me.btnBackup = New System.Windows.Forms.Button
        Me.btnSettishaMst = New System.Windows.Forms.Button
        Me.btnSchoolMst = New System.Windows.Forms.Button
        Me.btnTDFKMst = New System.Windows.Forms.Button
        Me.btnEnd = New System.Windows.Forms.Button
        Me.tbcMain.SuspendLayout()
        Me.tabSearch.SuspendLayout()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabApplication.SuspendLayout()
        Me.tabMstManage.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(28, 31)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(696, 29)
        Me.lblSystemTitle.TabIndex = 8
        Me.lblSystemTitle.Text = "高等学校等就学支援金事務処理システム(学校用)"
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tabSearch)
        Me.tbcMain.Controls.Add(Me.tabApplication)
        Me.tbcMain.Controls.Add(Me.tabMstManage)
        Me.tbcMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcMain.Location = New System.Drawing.Point(33, 104)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(923, 576)
        Me.tbcMain.TabIndex = 1
        '
        'tabSearch
        '
        Me.tabSearch.BackColor = System.Drawing.Color.Transparent
        Me.tabSearch.Controls.Add(Me.cmbSchoolCourse)
        Me.tabSearch.Controls.Add(Me.txtSchoolName)
        Me.tabSearch.Controls.Add(Me.Label3)
        Me.tabSearch.Controls.Add(Me.btnClear)
        Me.tabSearch.Controls.Add(Me.btnSelect)
        Me.tabSearch.Controls.Add(Me.cmbNendo)
        Me.tabSearch.Controls.Add(Me.Label4)
        Me.tabSearch.Controls.Add(Me.dgvSchoolList)
        Me.tabSearch.Controls.Add(Me.btnSearch)
        Me.tabSearch.Controls.Add(Me.Label1)
        Me.tabSearch.Controls.Add(Me.Label2)
        Me.tabSearch.Controls.Add(Me.txtSchoolCode)
        Me.tabSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSearch.Size = New System.Drawing.Size(915, 550)
        Me.tabSearch.TabIndex = 0
        Me.tabSearch.Text = "処理学校選択"
        '
        'cmbSchoolCourse
        '
        Me.cmbSchoolCourse.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSchoolCourse.FormattingEnabled = True
        Me.cmbSchoolCourse.Location = New System.Drawing.Point(175, 88)
        Me.cmbSchoolCourse.Name = "cmbSchoolCourse"
        Me.cmbSchoolCourse.Size = New System.Drawing.Size(296, 20)
        Me.cmbSchoolCourse.TabIndex = 2
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSchoolName.Location = New System.Drawing.Point(175, 114)
        Me.txtSchoolName.MaxLength = 60
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(430, 19)
        Me.txtSchoolName.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(60, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "学校種・課程等"
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.Location = New System.Drawing.Point(771, 54)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(100, 35)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(771, 120)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(100, 35)
        Me.btnSelect.TabIndex = 6
        Me.btnSelect.Text = "学校選択"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'cmbNendo
        '
        Me.cmbNendo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbNendo.FormattingEnabled = True
        Me.cmbNendo.Location = New System.Drawing.Point(175, 36)
        Me.cmbNendo.Name = "cmbNendo"
        Me.cmbNendo.Size = New System.Drawing.Size(121, 20)
        Me.cmbNendo.TabIndex = 0
        Me.cmbNendo.Text = "平成26年度"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(60, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "処理対象年度"
        '
        'dgvSchoolList
        '
        Me.dgvSchoolList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchoolList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SchoolCode, Me.SchoolShu, Me.Katei, Me.SchoolName, Me.TDFKID})
        Me.dgvSchoolList.Location = New System.Drawing.Point(38, 171)
        Me.dgvSchoolList.Name = "dgvSchoolList"
        Me.dgvSchoolList.RowHeadersVisible = False
        Me.dgvSchoolList.RowTemplate.Height = 21
        Me.dgvSchoolList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSchoolList.Size = New System.Drawing.Size(837, 345)
        Me.dgvSchoolList.TabIndex = 7
        '
        'SchoolCode
        '
        Me.SchoolCode.HeaderText = "学校コード"
        Me.SchoolCode.Name = "SchoolCode"
        '
        'SchoolShu
        '
        Me.SchoolShu.HeaderText = "学校種"
        Me.SchoolShu.Name = "SchoolShu"
        Me.SchoolShu.Visible = False
        '
        'Katei
        '
        Me.Katei.HeaderText = "学校種・課程等"
        Me.Katei.Name = "Katei"
        Me.Katei.Width = 200
        '
        'SchoolName
        '
        Me.SchoolName.HeaderText = "学校名"
        Me.SchoolName.Name = "SchoolName"
        Me.SchoolName.Width = 400
        '
        'TDFKID
        '
        Me.TDFKID.HeaderText = "都道府県コード"
        Me.TDFKID.Name = "TDFKID"
        Me.TDFKID.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(665, 54)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 35)
        Me.btnSearch.TabIndex = 4
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(60, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "学校コード"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(60, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "学校名"
        '
        'txtSchoolCode
        '
        Me.txtSchoolCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSchoolCode.Location = New System.Drawing.Point(175, 62)
        Me.txtSchoolCode.MaxLength = 4
        Me.txtSchoolCode.Name = "txtSchoolCode"
        Me.txtSchoolCode.Size = New System.Drawing.Size(121, 19)
        Me.txtSchoolCode.TabIndex = 1
        '
        'tabApplication
        '
        Me.tabApplication.BackColor = System.Drawing.Color.Transparent
        Me.tabApplication.Controls.Add(Me.btnApplication)
        Me.tabApplication.Location = New System.Drawing.Point(4, 22)
        Me.tabApplication.Name = "tabApplication"
        Me.tabApplication.Padding = New System.Windows.Forms.Padding(3)
        Me.tabApplication.Size = New System.Drawing.Size(936, 578)
        Me.tabApplication.TabIndex = 1
        Me.tabApplication.Text = "様式出力"
        '
        'btnApplication
        '
        Me.btnApplication.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnApplication.Location = New System.Drawing.Point(42, 44)
        Me.btnApplication.Name = "btnApplication"
        Me.btnApplication.Size = New System.Drawing.Size(180, 35)
        Me.btnApplication.TabIndex = 0
        Me.btnApplication.Text = "様式出力"
        Me.btnApplication.UseVisualStyleBackColor = True
        '
        'tabMstManage
        '
        Me.tabMstManage.BackColor = System.Drawing.Color.Transparent
        Me.tabMstManage.Controls.Add(Me.btnConfiguration)
        Me.tabMstManage.Controls.Add(Me.btnBackup)
        Me.tabMstManage.Controls.Add(Me.btnSettishaMst)
        Me.tabMstManage.Controls.Add(Me.btnSchoolMst)
        Me.tabMstManage.Controls.Add(Me.btnTDFKMst)
        Me.tabMstManage.Location = New System.Drawing.Point(4, 22)
        Me.tabMstManage.Name = "tabMstManage"
        Me.tabMstManage.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMstManage.Size = New System.Drawing.Size(936, 578)
        Me.tabMstManage.TabIndex = 2
        Me.tabMstManage.Text = "マスタ管理"
        '
        'btnConfiguration
        '
        Me.btnConfiguration.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnConfiguration.Location = New System.Drawing.Point(264, 105)
        Me.btnConfiguration.Name = "btnConfiguration"
        Me.btnConfiguration.Size = New System.Drawing.Size(180, 35)
        Me.btnConfiguration.TabIndex = 4
        Me.btnConfiguration.Text = "環境設定"
        Me.btnConfiguration.UseVisualStyleBackColor = True
        '
        'btnBackup
        '
        Me.btnBackup.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBackup.Location = New System.Drawing.Point(264, 44)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(180, 35)
        Me.btnBackup.TabIndex = 3
        Me.btnBackup.Text = "バックアップ"
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'btnSettishaMst
        '
        Me.btnSettishaMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSettishaMst.Location = New System.Drawing.Point(42, 105)
        Me.btnSettishaMst.Name = "btnSettishaMst"
        Me.btnSettishaMst.Size = New System.Drawing.Size(180, 35)
        Me.btnSettishaMst.TabIndex = 1
        Me.btnSettishaMst.Text = "設置者マスタ"
        Me.btnSettishaMst.UseVisualStyleBackColor = True
        '
        'btnSchoolMst
        '
        Me.btnSchoolMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSchoolMst.Location = New System.Drawing.Point(42, 166)
        Me.btnSchoolMst.Name = "btnSchoolMst"
        Me.btnSchoolMst.Size = New System.Drawing.Size(180, 35)
        Me.btnSchoolMst.TabIndex = 2
        Me.btnSchoolMst.Text = "学校マスタ"
        Me.btnSchoolMst.UseVisualStyleBackColor = True
        '
        'btnTDFKMst
        '
        Me.btnTDFKMst.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTDFKMst.Location = New System.Drawing.Point(42, 44)
        Me.btnTDFKMst.Name = "btnTDFKMst"
        Me.btnTDFKMst.Size = New System.Drawing.Size(180, 35)
        Me.btnTDFKMst.TabIndex = 0
        Me.btnTDFKMst.Text = "都道府県マスタ"
        Me.btnTDFKMst.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(856, 34)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(100, 35)
        Me.btnEnd.TabIndex = 0
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'frmCMSR010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = "frmCMSR010001"
        Me.tbcMain.ResumeLayout(False)
        Me.tabSearch.ResumeLayout(False)
        Me.tabSearch.PerformLayout()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabApplication.ResumeLayout(False)
        Me.tabMstManage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tabSearch As System.Windows.Forms.TabPage
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents cmbNendo As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dgvSchoolList As System.Windows.Forms.DataGridView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolCode As System.Windows.Forms.TextBox
    Friend WithEvents tabApplication As System.Windows.Forms.TabPage
    Friend WithEvents btnApplication As System.Windows.Forms.Button
    Friend WithEvents tabMstManage As System.Windows.Forms.TabPage
    Friend WithEvents btnConfiguration As System.Windows.Forms.Button
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnSettishaMst As System.Windows.Forms.Button
    Friend WithEvents btnSchoolMst As System.Windows.Forms.Button
    Friend WithEvents btnTDFKMst As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolCourse As System.Windows.Forms.ComboBox
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents SchoolCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SchoolShu As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Katei As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SchoolName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TDFKID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
