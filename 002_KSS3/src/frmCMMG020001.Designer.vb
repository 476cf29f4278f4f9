<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMMG020001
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
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.cmbSchoolCourse = New System.Windows.Forms.ComboBox()
        Me.txtSchoolName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnBackUp = New System.Windows.Forms.Button()
        Me.dgvSchoolList = New System.Windows.Forms.DataGridView()
        Me.CHECK_BOX = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TRG_FOLDER_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRG_FOLDER_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_SYU = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COURSE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SCHOOL_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FOLDER_PATH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DATABASE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TDFK_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DB_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSchoolCode = New System.Windows.Forms.TextBox()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.rdoBackUp = New System.Windows.Forms.RadioButton()
        Me.rdoMasking = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbTrgFolder = New System.Windows.Forms.ComboBox()
        Me.btnMasking = New System.Windows.Forms.Button()
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(35, 49)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(237, 35)
        Me.lblSystemTitle.TabIndex = 20
        Me.lblSystemTitle.Text = "バックアップ"
        '
        'cmbSchoolCourse
        '
        Me.cmbSchoolCourse.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbSchoolCourse.FormattingEnabled = True
        Me.cmbSchoolCourse.Location = New System.Drawing.Point(157, 175)
        Me.cmbSchoolCourse.Name = "cmbSchoolCourse"
        Me.cmbSchoolCourse.Size = New System.Drawing.Size(296, 20)
        Me.cmbSchoolCourse.TabIndex = 4
        '
        'txtSchoolName
        '
        Me.txtSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSchoolName.Location = New System.Drawing.Point(157, 201)
        Me.txtSchoolName.MaxLength = 60
        Me.txtSchoolName.Name = "txtSchoolName"
        Me.txtSchoolName.Size = New System.Drawing.Size(430, 19)
        Me.txtSchoolName.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(42, 178)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "学校種・課程等"
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClear.Location = New System.Drawing.Point(851, 122)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(100, 35)
        Me.btnClear.TabIndex = 7
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnBackUp
        '
        Me.btnBackUp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBackUp.Location = New System.Drawing.Point(851, 185)
        Me.btnBackUp.Name = "btnBackUp"
        Me.btnBackUp.Size = New System.Drawing.Size(100, 35)
        Me.btnBackUp.TabIndex = 8
        Me.btnBackUp.Text = "バックアップ"
        Me.btnBackUp.UseVisualStyleBackColor = True
        '
        'dgvSchoolList
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSchoolList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSchoolList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchoolList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CHECK_BOX, Me.TRG_FOLDER_ID, Me.TRG_FOLDER_NAME, Me.SCHOOL_ID, Me.SCHOOL_SYU, Me.COURSE, Me.SCHOOL_NAME, Me.FOLDER_PATH, Me.DATABASE_NAME, Me.TDFK_ID, Me.DB_TYPE})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSchoolList.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSchoolList.Location = New System.Drawing.Point(33, 247)
        Me.dgvSchoolList.Name = "dgvSchoolList"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSchoolList.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSchoolList.RowHeadersVisible = False
        Me.dgvSchoolList.RowTemplate.Height = 21
        Me.dgvSchoolList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSchoolList.Size = New System.Drawing.Size(921, 378)
        Me.dgvSchoolList.TabIndex = 11
        '
        'CHECK_BOX
        '
        Me.CHECK_BOX.HeaderText = ""
        Me.CHECK_BOX.Name = "CHECK_BOX"
        Me.CHECK_BOX.Width = 25
        '
        'TRG_FOLDER_ID
        '
        Me.TRG_FOLDER_ID.HeaderText = "対象フォルダID"
        Me.TRG_FOLDER_ID.Name = "TRG_FOLDER_ID"
        Me.TRG_FOLDER_ID.Visible = False
        '
        'TRG_FOLDER_NAME
        '
        Me.TRG_FOLDER_NAME.HeaderText = "対象フォルダ"
        Me.TRG_FOLDER_NAME.Name = "TRG_FOLDER_NAME"
        Me.TRG_FOLDER_NAME.Visible = False
        Me.TRG_FOLDER_NAME.Width = 120
        '
        'SCHOOL_ID
        '
        Me.SCHOOL_ID.HeaderText = "学校コード"
        Me.SCHOOL_ID.Name = "SCHOOL_ID"
        Me.SCHOOL_ID.Width = 70
        '
        'SCHOOL_SYU
        '
        Me.SCHOOL_SYU.HeaderText = "学校種"
        Me.SCHOOL_SYU.Name = "SCHOOL_SYU"
        Me.SCHOOL_SYU.Visible = False
        '
        'COURSE
        '
        Me.COURSE.HeaderText = "学校種・課程等"
        Me.COURSE.Name = "COURSE"
        Me.COURSE.Width = 190
        '
        'SCHOOL_NAME
        '
        Me.SCHOOL_NAME.HeaderText = "学校名"
        Me.SCHOOL_NAME.Name = "SCHOOL_NAME"
        Me.SCHOOL_NAME.Width = 250
        '
        'FOLDER_PATH
        '
        Me.FOLDER_PATH.HeaderText = "フォルダパス"
        Me.FOLDER_PATH.Name = "FOLDER_PATH"
        Me.FOLDER_PATH.Visible = False
        Me.FOLDER_PATH.Width = 80
        '
        'DATABASE_NAME
        '
        Me.DATABASE_NAME.HeaderText = "データベースファイル名"
        Me.DATABASE_NAME.Name = "DATABASE_NAME"
        Me.DATABASE_NAME.Width = 170
        '
        'TDFK_ID
        '
        Me.TDFK_ID.HeaderText = "都道府県コード"
        Me.TDFK_ID.Name = "TDFK_ID"
        Me.TDFK_ID.Visible = False
        '
        'DB_TYPE
        '
        Me.DB_TYPE.HeaderText = "DBタイプ"
        Me.DB_TYPE.Name = "DB_TYPE"
        Me.DB_TYPE.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(745, 122)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(100, 35)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "検索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(42, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "学校コード"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(42, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "学校名"
        '
        'txtSchoolCode
        '
        Me.txtSchoolCode.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSchoolCode.Location = New System.Drawing.Point(157, 150)
        Me.txtSchoolCode.MaxLength = 4
        Me.txtSchoolCode.Name = "txtSchoolCode"
        Me.txtSchoolCode.Size = New System.Drawing.Size(121, 19)
        Me.txtSchoolCode.TabIndex = 3
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Location = New System.Drawing.Point(40, 228)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(93, 16)
        Me.chkAll.TabIndex = 10
        Me.chkAll.Text = "すべてにチェック"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(851, 651)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 35)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'rdoBackUp
        '
        Me.rdoBackUp.AutoSize = True
        Me.rdoBackUp.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoBackUp.Location = New System.Drawing.Point(44, 94)
        Me.rdoBackUp.Name = "rdoBackUp"
        Me.rdoBackUp.Size = New System.Drawing.Size(93, 20)
        Me.rdoBackUp.TabIndex = 0
        Me.rdoBackUp.TabStop = True
        Me.rdoBackUp.Text = "バックアップ"
        Me.rdoBackUp.UseVisualStyleBackColor = True
        '
        'rdoMasking
        '
        Me.rdoMasking.AutoSize = True
        Me.rdoMasking.Cursor = System.Windows.Forms.Cursors.Default
        Me.rdoMasking.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoMasking.Location = New System.Drawing.Point(157, 94)
        Me.rdoMasking.Name = "rdoMasking"
        Me.rdoMasking.Size = New System.Drawing.Size(268, 20)
        Me.rdoMasking.TabIndex = 1
        Me.rdoMasking.TabStop = True
        Me.rdoMasking.Text = "ヘルプデスク問合せ用（個人情報なし）"
        Me.rdoMasking.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(42, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "対象フォルダ"
        '
        'cmbTrgFolder
        '
        Me.cmbTrgFolder.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbTrgFolder.FormattingEnabled = True
        Me.cmbTrgFolder.Location = New System.Drawing.Point(157, 124)
        Me.cmbTrgFolder.Name = "cmbTrgFolder"
        Me.cmbTrgFolder.Size = New System.Drawing.Size(210, 20)
        Me.cmbTrgFolder.TabIndex = 2
        '
        'btnMasking
        '
        Me.btnMasking.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMasking.Location = New System.Drawing.Point(851, 185)
        Me.btnMasking.Name = "btnMasking"
        Me.btnMasking.Size = New System.Drawing.Size(100, 35)
        Me.btnMasking.TabIndex = 9
        Me.btnMasking.Text = "バックアップ"
        Me.btnMasking.UseVisualStyleBackColor = True
        '
        'frmCMMG020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnMasking)
        Me.Controls.Add(Me.cmbTrgFolder)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.rdoMasking)
        Me.Controls.Add(Me.rdoBackUp)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.cmbSchoolCourse)
        Me.Controls.Add(Me.txtSchoolName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnBackUp)
        Me.Controls.Add(Me.dgvSchoolList)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSchoolCode)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = "frmCMMG020001"
        CType(Me.dgvSchoolList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents cmbSchoolCourse As System.Windows.Forms.ComboBox
    Friend WithEvents txtSchoolName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnBackUp As System.Windows.Forms.Button
    Friend WithEvents dgvSchoolList As System.Windows.Forms.DataGridView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSchoolCode As System.Windows.Forms.TextBox
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents rdoBackUp As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMasking As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbTrgFolder As System.Windows.Forms.ComboBox
    Friend WithEvents btnMasking As System.Windows.Forms.Button
    Friend WithEvents CHECK_BOX As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TRG_FOLDER_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TRG_FOLDER_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_SYU As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COURSE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SCHOOL_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FOLDER_PATH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DATABASE_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TDFK_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DB_TYPE As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
