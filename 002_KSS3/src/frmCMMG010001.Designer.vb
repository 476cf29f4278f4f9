<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMG010001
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
        Me.dgvSclSettisya = New System.Windows.Forms.DataGridView()
        Me.chkSettiSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TDFK_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SETTISYA_KBN_CNV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SETTISYA_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SETTISYA_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_TDFK_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_SETTISYA_KBN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_SETTISYA_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_DELETE_FLG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SETTISYA_KBN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.tabSclSetting = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvSchool = New System.Windows.Forms.DataGridView()
        Me.chkSclSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TDFK_ID_S = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU_CNV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COURSE_CNV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_TDFK_ID_S = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_SCHOOL_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_COURSE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M_DELETE_FLG_S = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COURSE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.dgvSclSettisya, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcMain.SuspendLayout()
        Me.tabSclSetting.SuspendLayout()
        CType(Me.dgvSchool, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvSclSettisya
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSclSettisya.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSclSettisya.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSclSettisya.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkSettiSelect, Me.TDFK_ID, Me.SETTISYA_KBN_CNV, Me.SETTISYA_ID, Me.SETTISYA_NAME, Me.M_TDFK_ID, Me.M_SETTISYA_KBN, Me.M_SETTISYA_ID, Me.M_DELETE_FLG, Me.SETTISYA_KBN})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSclSettisya.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSclSettisya.Location = New System.Drawing.Point(117, 14)
        Me.dgvSclSettisya.Name = "dgvSclSettisya"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSclSettisya.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSclSettisya.RowHeadersVisible = False
        Me.dgvSclSettisya.RowTemplate.Height = 21
        Me.dgvSclSettisya.Size = New System.Drawing.Size(781, 228)
        Me.dgvSclSettisya.TabIndex = 44
        '
        'chkSettiSelect
        '
        Me.chkSettiSelect.HeaderText = "選択"
        Me.chkSettiSelect.Name = "chkSettiSelect"
        Me.chkSettiSelect.Width = 40
        '
        'TDFK_ID
        '
        Me.TDFK_ID.HeaderText = "都道府県コード"
        Me.TDFK_ID.Name = "TDFK_ID"
        '
        'SETTISYA_KBN_CNV
        '
        Me.SETTISYA_KBN_CNV.HeaderText = "設置者区分"
        Me.SETTISYA_KBN_CNV.Name = "SETTISYA_KBN_CNV"
        Me.SETTISYA_KBN_CNV.ReadOnly = True
        '
        'SETTISYA_ID
        '
        Me.SETTISYA_ID.HeaderText = "設置者コード"
        Me.SETTISYA_ID.Name = "SETTISYA_ID"
        Me.SETTISYA_ID.ReadOnly = True
        '
        'SETTISYA_NAME
        '
        Me.SETTISYA_NAME.HeaderText = "設置者名"
        Me.SETTISYA_NAME.Name = "SETTISYA_NAME"
        Me.SETTISYA_NAME.ReadOnly = True
        Me.SETTISYA_NAME.Width = 350
        '
        'M_TDFK_ID
        '
        Me.M_TDFK_ID.HeaderText = "M_都道府県ID"
        Me.M_TDFK_ID.Name = "M_TDFK_ID"
        Me.M_TDFK_ID.Visible = False
        '
        'M_SETTISYA_KBN
        '
        Me.M_SETTISYA_KBN.HeaderText = "M_設置者区分"
        Me.M_SETTISYA_KBN.Name = "M_SETTISYA_KBN"
        Me.M_SETTISYA_KBN.Visible = False
        '
        'M_SETTISYA_ID
        '
        Me.M_SETTISYA_ID.HeaderText = "M_設置者コード"
        Me.M_SETTISYA_ID.Name = "M_SETTISYA_ID"
        Me.M_SETTISYA_ID.Visible = False
        '
        'M_DELETE_FLG
        '
        Me.M_DELETE_FLG.HeaderText = "M_削除フラグ"
        Me.M_DELETE_FLG.Name = "M_DELETE_FLG"
        Me.M_DELETE_FLG.Visible = False
        '
        'SETTISYA_KBN
        '
        Me.SETTISYA_KBN.HeaderText = "SETTISYA_KBN"
        Me.SETTISYA_KBN.Name = "SETTISYA_KBN"
        Me.SETTISYA_KBN.Visible = False
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tabSclSetting)
        Me.tbcMain.Location = New System.Drawing.Point(27, 89)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(931, 539)
        Me.tbcMain.TabIndex = 47
        '
        'tabSclSetting
        '
        Me.tabSclSetting.BackColor = System.Drawing.SystemColors.Control
        Me.tabSclSetting.Controls.Add(Me.dgvSclSettisya)
        Me.tabSclSetting.Controls.Add(Me.Label1)
        Me.tabSclSetting.Controls.Add(Me.dgvSchool)
        Me.tabSclSetting.Controls.Add(Me.Label6)
        Me.tabSclSetting.Location = New System.Drawing.Point(4, 22)
        Me.tabSclSetting.Name = "tabSclSetting"
        Me.tabSclSetting.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSclSetting.Size = New System.Drawing.Size(923, 513)
        Me.tabSclSetting.TabIndex = 0
        Me.tabSclSetting.Text = "学校用設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 12)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "対象設置者の選択"
        '
        'dgvSchool
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSchool.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvSchool.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchool.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkSclSelect, Me.TDFK_ID_S, Me.SCHOOL_SYU_CNV, Me.SCHOOL_ID, Me.COURSE_CNV, Me.SCHOOL_NAME, Me.M_TDFK_ID_S, Me.M_SCHOOL_SYU, Me.M_SCHOOL_ID, Me.M_COURSE, Me.M_DELETE_FLG_S, Me.SCHOOL_SYU, Me.COURSE})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSchool.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvSchool.Location = New System.Drawing.Point(117, 263)
        Me.dgvSchool.Name = "dgvSchool"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSchool.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dgvSchool.RowHeadersVisible = False
        Me.dgvSchool.RowTemplate.Height = 21
        Me.dgvSchool.Size = New System.Drawing.Size(781, 228)
        Me.dgvSchool.TabIndex = 42
        '
        'chkSclSelect
        '
        Me.chkSclSelect.HeaderText = "選択"
        Me.chkSclSelect.Name = "chkSclSelect"
        Me.chkSclSelect.Width = 40
        '
        'TDFK_ID_S
        '
        Me.TDFK_ID_S.HeaderText = "都道府県コード"
        Me.TDFK_ID_S.Name = "TDFK_ID_S"
        Me.TDFK_ID_S.Width = 90
        '
        'SCHOOL_SYU_CNV
        '
        Me.SCHOOL_SYU_CNV.HeaderText = "設置者区分"
        Me.SCHOOL_SYU_CNV.Name = "SCHOOL_SYU_CNV"
        Me.SCHOOL_SYU_CNV.ReadOnly = True
        Me.SCHOOL_SYU_CNV.Width = 80
        '
        'SCHOOL_ID
        '
        Me.SCHOOL_ID.HeaderText = "学校コード"
        Me.SCHOOL_ID.Name = "SCHOOL_ID"
        Me.SCHOOL_ID.ReadOnly = True
        Me.SCHOOL_ID.Width = 70
        '
        'COURSE_CNV
        '
        Me.COURSE_CNV.HeaderText = "学校種・課程等"
        Me.COURSE_CNV.Name = "COURSE_CNV"
        Me.COURSE_CNV.ReadOnly = True
        Me.COURSE_CNV.Width = 200
        '
        'SCHOOL_NAME
        '
        Me.SCHOOL_NAME.HeaderText = "学校名"
        Me.SCHOOL_NAME.Name = "SCHOOL_NAME"
        Me.SCHOOL_NAME.ReadOnly = True
        Me.SCHOOL_NAME.Width = 280
        '
        'M_TDFK_ID_S
        '
        Me.M_TDFK_ID_S.HeaderText = "M_都道府県ID"
        Me.M_TDFK_ID_S.Name = "M_TDFK_ID_S"
        Me.M_TDFK_ID_S.Visible = False
        '
        'M_SCHOOL_SYU
        '
        Me.M_SCHOOL_SYU.HeaderText = "M_学校種"
        Me.M_SCHOOL_SYU.Name = "M_SCHOOL_SYU"
        Me.M_SCHOOL_SYU.Visible = False
        '
        'M_SCHOOL_ID
        '
        Me.M_SCHOOL_ID.HeaderText = "Ｍ_学校コード"
        Me.M_SCHOOL_ID.Name = "M_SCHOOL_ID"
        Me.M_SCHOOL_ID.Visible = False
        '
        'M_COURSE
        '
        Me.M_COURSE.HeaderText = "M_課程等"
        Me.M_COURSE.Name = "M_COURSE"
        Me.M_COURSE.Visible = False
        '
        'M_DELETE_FLG_S
        '
        Me.M_DELETE_FLG_S.HeaderText = "M_削除フラグ"
        Me.M_DELETE_FLG_S.Name = "M_DELETE_FLG_S"
        Me.M_DELETE_FLG_S.Visible = False
        '
        'SCHOOL_SYU
        '
        Me.SCHOOL_SYU.HeaderText = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Name = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Visible = False
        '
        'COURSE
        '
        Me.COURSE.HeaderText = "COURSE"
        Me.COURSE.Name = "COURSE"
        Me.COURSE.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 266)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 12)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "対象学校の選択"
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(739, 645)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(100, 35)
        Me.btnUpdate.TabIndex = 44
        Me.btnUpdate.Text = "更新"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(29, 28)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(163, 35)
        Me.lblTitle.TabIndex = 45
        Me.lblTitle.Text = "環境設定"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(857, 645)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 46
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmCMMG010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmCMMG010001"
        CType(Me.dgvSclSettisya, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcMain.ResumeLayout(False)
        Me.tabSclSetting.ResumeLayout(False)
        Me.tabSclSetting.PerformLayout()
        CType(Me.dgvSchool, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvSclSettisya As System.Windows.Forms.DataGridView
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tabSclSetting As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgvSchool As System.Windows.Forms.DataGridView
    Friend WithEvents chkSettiSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TDFK_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SETTISYA_KBN_CNV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SETTISYA_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SETTISYA_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_TDFK_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_SETTISYA_KBN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_SETTISYA_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_DELETE_FLG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SETTISYA_KBN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkSclSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TDFK_ID_S As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU_CNV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COURSE_CNV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_TDFK_ID_S As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_SCHOOL_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_COURSE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents M_DELETE_FLG_S As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COURSE As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
