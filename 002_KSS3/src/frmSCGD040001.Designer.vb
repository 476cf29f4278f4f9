<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCGD040001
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
        Me.lblApplySum = New System.Windows.Forms.Label()
        Me.txtKanendoSum = New System.Windows.Forms.TextBox()
        Me.lblKanendoSum = New System.Windows.Forms.Label()
        Me.txtApplyAmount = New System.Windows.Forms.TextBox()
        Me.txtApplySum = New System.Windows.Forms.TextBox()
        Me.lblApplyAmount = New System.Windows.Forms.Label()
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
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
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
        Me.lblSystemTitle.Size = New System.Drawing.Size(313, 29)
        Me.lblSystemTitle.TabIndex = 114
        Me.lblSystemTitle.Text = "変更交付決定通知確認"
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(766, 19)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(866, 19)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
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
        Me.pnlKanendo.Controls.Add(Me.lblApplySum)
        Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.txtApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.lblItem_1)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(28, 171)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 102)
        Me.pnlKanendo.TabIndex = 134
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBikou.Location = New System.Drawing.Point(86, 45)
        Me.txtBikou.MaxLength = 1000
        Me.txtBikou.Multiline = True
        Me.txtBikou.Name = "txtBikou"
        Me.txtBikou.ReadOnly = True
        Me.txtBikou.Size = New System.Drawing.Size(780, 41)
        Me.txtBikou.TabIndex = 7
        Me.txtBikou.TabStop = False
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(34, 45)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(29, 12)
        Me.lblBikou.TabIndex = 29
        Me.lblBikou.Text = "備考"
        '
        'lblApplySum
        '
        Me.lblApplySum.AutoSize = True
        Me.lblApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplySum.Location = New System.Drawing.Point(638, 13)
        Me.lblApplySum.Name = "lblApplySum"
        Me.lblApplySum.Size = New System.Drawing.Size(85, 12)
        Me.lblApplySum.TabIndex = 6
        Me.lblApplySum.Text = "申請金額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.Location = New System.Drawing.Point(484, 10)
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.ReadOnly = True
        Me.txtKanendoSum.Size = New System.Drawing.Size(107, 19)
        Me.txtKanendoSum.TabIndex = 7
        Me.txtKanendoSum.TabStop = False
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(405, 13)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(65, 12)
        Me.lblKanendoSum.TabIndex = 4
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtApplyAmount
        '
        Me.txtApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplyAmount.Location = New System.Drawing.Point(254, 10)
        Me.txtApplyAmount.Name = "txtApplyAmount"
        Me.txtApplyAmount.ReadOnly = True
        Me.txtApplyAmount.Size = New System.Drawing.Size(107, 19)
        Me.txtApplyAmount.TabIndex = 101
        Me.txtApplyAmount.TabStop = False
        Me.txtApplyAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtApplySum
        '
        Me.txtApplySum.BackColor = System.Drawing.SystemColors.Control
        Me.txtApplySum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtApplySum.Location = New System.Drawing.Point(745, 10)
        Me.txtApplySum.MaxLength = 20
        Me.txtApplySum.Name = "txtApplySum"
        Me.txtApplySum.ReadOnly = True
        Me.txtApplySum.Size = New System.Drawing.Size(107, 19)
        Me.txtApplySum.TabIndex = 105
        Me.txtApplySum.TabStop = False
        Me.txtApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplyAmount
        '
        Me.lblApplyAmount.AutoSize = True
        Me.lblApplyAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplyAmount.Location = New System.Drawing.Point(189, 13)
        Me.lblApplyAmount.Name = "lblApplyAmount"
        Me.lblApplyAmount.Size = New System.Drawing.Size(53, 12)
        Me.lblApplyAmount.TabIndex = 2
        Me.lblApplyAmount.Text = "申請金額"
        '
        'lblItem_1
        '
        Me.lblItem_1.AutoSize = True
        Me.lblItem_1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblItem_1.Location = New System.Drawing.Point(34, 13)
        Me.lblItem_1.Name = "lblItem_1"
        Me.lblItem_1.Size = New System.Drawing.Size(49, 13)
        Me.lblItem_1.TabIndex = 0
        Me.lblItem_1.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Location = New System.Drawing.Point(86, 10)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 107
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSCGD040001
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
        Me.Name = "frmSCGD040001"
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
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplyAmount As System.Windows.Forms.Label
    Friend WithEvents lblItem_1 As System.Windows.Forms.Label
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
End Class
