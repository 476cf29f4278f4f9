<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCGD030001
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
        Me.lblTargetYear = New System.Windows.Forms.Label()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.pnlKanendo = New System.Windows.Forms.Panel()
        Me.txtBikou = New System.Windows.Forms.TextBox()
        Me.lblBikou = New System.Windows.Forms.Label()
        Me.lblDecideSum = New System.Windows.Forms.Label()
        Me.txtKanendoSum = New System.Windows.Forms.TextBox()
        Me.lblKanendoSum = New System.Windows.Forms.Label()
        Me.txtDecideAmount = New System.Windows.Forms.TextBox()
        Me.txtDecideSum = New System.Windows.Forms.TextBox()
        Me.lblDecideAmount = New System.Windows.Forms.Label()
        Me.lblItem_1 = New System.Windows.Forms.Label()
        Me.txtStudentNum = New System.Windows.Forms.TextBox()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(23, 72)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(170, 19)
        Me.lblTargetYear.TabIndex = 119
        Me.lblTargetYear.Text = "年度 : 平成26年度"
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDisp.Location = New System.Drawing.Point(666, 19)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 1
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 99)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(301, 21)
        Me.lblSchool.TabIndex = 115
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("MS UI Gothic", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(14, 19)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(253, 29)
        Me.lblSystemTitle.TabIndex = 114
        Me.lblSystemTitle.Text = "交付決定通知確認"
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDecide.Location = New System.Drawing.Point(766, 19)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(866, 19)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCsvIn.Location = New System.Drawing.Point(566, 19)
        Me.btnCsvIn.Name = "btnCsvIn"
        Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvIn.TabIndex = 0
        Me.btnCsvIn.Text = "決定通知取込"
        Me.btnCsvIn.UseVisualStyleBackColor = True
        '
        'pnlKanendo
        '
        Me.pnlKanendo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKanendo.Controls.Add(Me.txtBikou)
        Me.pnlKanendo.Controls.Add(Me.lblBikou)
        Me.pnlKanendo.Controls.Add(Me.lblDecideSum)
        Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.txtDecideAmount)
        Me.pnlKanendo.Controls.Add(Me.txtDecideSum)
        Me.pnlKanendo.Controls.Add(Me.lblDecideAmount)
        Me.pnlKanendo.Controls.Add(Me.lblItem_1)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(28, 171)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 104)
        Me.pnlKanendo.TabIndex = 134
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBikou.Location = New System.Drawing.Point(87, 46)
        Me.txtBikou.MaxLength = 1000
        Me.txtBikou.Multiline = True
        Me.txtBikou.Name = "txtBikou"
        Me.txtBikou.Size = New System.Drawing.Size(780, 41)
        Me.txtBikou.TabIndex = 8
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(34, 46)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(29, 12)
        Me.lblBikou.TabIndex = 29
        Me.lblBikou.Text = "備考"
        '
        'lblDecideSum
        '
        Me.lblDecideSum.AutoSize = True
        Me.lblDecideSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDecideSum.Location = New System.Drawing.Point(652, 14)
        Me.lblDecideSum.Name = "lblDecideSum"
        Me.lblDecideSum.Size = New System.Drawing.Size(85, 12)
        Me.lblDecideSum.TabIndex = 6
        Me.lblDecideSum.Text = "決定金額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Window
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.Location = New System.Drawing.Point(498, 11)
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.Size = New System.Drawing.Size(107, 19)
        Me.txtKanendoSum.TabIndex = 7
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(419, 14)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(65, 12)
        Me.lblKanendoSum.TabIndex = 4
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtDecideAmount
        '
        Me.txtDecideAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDecideAmount.Location = New System.Drawing.Point(273, 11)
        Me.txtDecideAmount.Name = "txtDecideAmount"
        Me.txtDecideAmount.ReadOnly = True
        Me.txtDecideAmount.Size = New System.Drawing.Size(107, 19)
        Me.txtDecideAmount.TabIndex = 101
        Me.txtDecideAmount.TabStop = False
        Me.txtDecideAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDecideSum
        '
        Me.txtDecideSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtDecideSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDecideSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDecideSum.Location = New System.Drawing.Point(759, 11)
        Me.txtDecideSum.MaxLength = 20
        Me.txtDecideSum.Name = "txtDecideSum"
        Me.txtDecideSum.ReadOnly = True
        Me.txtDecideSum.Size = New System.Drawing.Size(107, 19)
        Me.txtDecideSum.TabIndex = 105
        Me.txtDecideSum.TabStop = False
        Me.txtDecideSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDecideAmount
        '
        Me.lblDecideAmount.AutoSize = True
        Me.lblDecideAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDecideAmount.Location = New System.Drawing.Point(208, 14)
        Me.lblDecideAmount.Name = "lblDecideAmount"
        Me.lblDecideAmount.Size = New System.Drawing.Size(53, 12)
        Me.lblDecideAmount.TabIndex = 2
        Me.lblDecideAmount.Text = "決定金額"
        '
        'lblItem_1
        '
        Me.lblItem_1.AutoSize = True
        Me.lblItem_1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblItem_1.Location = New System.Drawing.Point(34, 14)
        Me.lblItem_1.Name = "lblItem_1"
        Me.lblItem_1.Size = New System.Drawing.Size(41, 12)
        Me.lblItem_1.TabIndex = 0
        Me.lblItem_1.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(86, 11)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 107
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSCGD030001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Location = New System.Drawing.Point(34, 46)
        Me.Name = "frmSCGD030001"
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents lblDecideSum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtDecideAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtDecideSum As System.Windows.Forms.TextBox
    Friend WithEvents lblDecideAmount As System.Windows.Forms.Label
    Friend WithEvents lblItem_1 As System.Windows.Forms.Label
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
End Class
