<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCPR020001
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
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.dtpNotifyDay = New System.Windows.Forms.DateTimePicker()
        Me.txtBunsyoNo = New System.Windows.Forms.TextBox()
        Me.lblBunSyoNo = New System.Windows.Forms.Label()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.pnlKanendo = New System.Windows.Forms.Panel()
        Me.txtBikou = New System.Windows.Forms.TextBox()
        Me.lblBikou = New System.Windows.Forms.Label()
        Me.lblShortSum = New System.Windows.Forms.Label()
        Me.txtShortSum = New System.Windows.Forms.TextBox()
        Me.txtApplySum = New System.Windows.Forms.TextBox()
        Me.lblApplySum = New System.Windows.Forms.Label()
        Me.lblDecideSum = New System.Windows.Forms.Label()
        Me.txtKanendoSum = New System.Windows.Forms.TextBox()
        Me.lblKanendoSum = New System.Windows.Forms.Label()
        Me.txtApplyAmount = New System.Windows.Forms.TextBox()
        Me.txtDecideSum = New System.Windows.Forms.TextBox()
        Me.lblResultAmount = New System.Windows.Forms.Label()
        Me.lblStudentNum = New System.Windows.Forms.Label()
        Me.txtStudentNum = New System.Windows.Forms.TextBox()
        Me.pnlKanendo.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(23, 72)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 9
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(23, 99)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 10
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(14, 19)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(339, 29)
        Me.lblSystemTitle.TabIndex = 8
        Me.lblSystemTitle.Text = "支給実績確定通知確認 "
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
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNoticeDay.Location = New System.Drawing.Point(317, 137)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(49, 13)
        Me.lblNoticeDay.TabIndex = 12
        Me.lblNoticeDay.Text = "通知日"
        '
        'dtpNotifyDay
        '
        Me.dtpNotifyDay.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtpNotifyDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpNotifyDay.Location = New System.Drawing.Point(368, 134)
        Me.dtpNotifyDay.Name = "dtpNotifyDay"
        Me.dtpNotifyDay.Size = New System.Drawing.Size(121, 19)
        Me.dtpNotifyDay.TabIndex = 6
        '
        'txtBunsyoNo
        '
        Me.txtBunsyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtBunsyoNo.Location = New System.Drawing.Point(89, 133)
        Me.txtBunsyoNo.MaxLength = 20
        Me.txtBunsyoNo.Name = "txtBunsyoNo"
        Me.txtBunsyoNo.Size = New System.Drawing.Size(184, 19)
        Me.txtBunsyoNo.TabIndex = 5
        '
        'lblBunSyoNo
        '
        Me.lblBunSyoNo.AutoSize = True
        Me.lblBunSyoNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBunSyoNo.Location = New System.Drawing.Point(24, 136)
        Me.lblBunSyoNo.Name = "lblBunSyoNo"
        Me.lblBunSyoNo.Size = New System.Drawing.Size(63, 13)
        Me.lblBunSyoNo.TabIndex = 11
        Me.lblBunSyoNo.Text = "文書番号"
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
        'pnlKanendo
        '
        Me.pnlKanendo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlKanendo.Controls.Add(Me.txtBikou)
        Me.pnlKanendo.Controls.Add(Me.lblBikou)
        Me.pnlKanendo.Controls.Add(Me.lblShortSum)
        Me.pnlKanendo.Controls.Add(Me.txtShortSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblApplySum)
        Me.pnlKanendo.Controls.Add(Me.lblDecideSum)
        Me.pnlKanendo.Controls.Add(Me.txtKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.lblKanendoSum)
        Me.pnlKanendo.Controls.Add(Me.txtApplyAmount)
        Me.pnlKanendo.Controls.Add(Me.txtDecideSum)
        Me.pnlKanendo.Controls.Add(Me.lblResultAmount)
        Me.pnlKanendo.Controls.Add(Me.lblStudentNum)
        Me.pnlKanendo.Controls.Add(Me.txtStudentNum)
        Me.pnlKanendo.Location = New System.Drawing.Point(27, 168)
        Me.pnlKanendo.Name = "pnlKanendo"
        Me.pnlKanendo.Size = New System.Drawing.Size(931, 149)
        Me.pnlKanendo.TabIndex = 7
        '
        'txtBikou
        '
        Me.txtBikou.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBikou.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtBikou.Location = New System.Drawing.Point(64, 92)
        Me.txtBikou.MaxLength = 1000
        Me.txtBikou.Multiline = True
        Me.txtBikou.Name = "txtBikou"
        Me.txtBikou.ReadOnly = True
        Me.txtBikou.Size = New System.Drawing.Size(780, 41)
        Me.txtBikou.TabIndex = 13
        Me.txtBikou.TabStop = False
        '
        'lblBikou
        '
        Me.lblBikou.AutoSize = True
        Me.lblBikou.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblBikou.Location = New System.Drawing.Point(13, 93)
        Me.lblBikou.Name = "lblBikou"
        Me.lblBikou.Size = New System.Drawing.Size(35, 13)
        Me.lblBikou.TabIndex = 12
        Me.lblBikou.Text = "備考"
        '
        'lblShortSum
        '
        Me.lblShortSum.AutoSize = True
        Me.lblShortSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShortSum.Location = New System.Drawing.Point(665, 13)
        Me.lblShortSum.Name = "lblShortSum"
        Me.lblShortSum.Size = New System.Drawing.Size(140, 13)
        Me.lblShortSum.TabIndex = 6
        Me.lblShortSum.Text = "不足額/不要額(合計)"
        '
        'txtShortSum
        '
        Me.txtShortSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtShortSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtShortSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtShortSum.Location = New System.Drawing.Point(807, 10)
        Me.txtShortSum.MaxLength = 20
        Me.txtShortSum.Name = "txtShortSum"
        Me.txtShortSum.ReadOnly = True
        Me.txtShortSum.Size = New System.Drawing.Size(95, 19)
        Me.txtShortSum.TabIndex = 7
        Me.txtShortSum.TabStop = False
        Me.txtShortSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtApplySum
        '
        Me.txtApplySum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplySum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtApplySum.Location = New System.Drawing.Point(263, 11)
        Me.txtApplySum.Name = "txtApplySum"
        Me.txtApplySum.ReadOnly = True
        Me.txtApplySum.Size = New System.Drawing.Size(95, 19)
        Me.txtApplySum.TabIndex = 3
        Me.txtApplySum.TabStop = False
        Me.txtApplySum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplySum
        '
        Me.lblApplySum.AutoSize = True
        Me.lblApplySum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblApplySum.Location = New System.Drawing.Point(170, 14)
        Me.lblApplySum.Name = "lblApplySum"
        Me.lblApplySum.Size = New System.Drawing.Size(91, 13)
        Me.lblApplySum.TabIndex = 2
        Me.lblApplySum.Text = "実績額(合計)"
        '
        'lblDecideSum
        '
        Me.lblDecideSum.AutoSize = True
        Me.lblDecideSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDecideSum.Location = New System.Drawing.Point(402, 13)
        Me.lblDecideSum.Name = "lblDecideSum"
        Me.lblDecideSum.Size = New System.Drawing.Size(119, 13)
        Me.lblDecideSum.TabIndex = 4
        Me.lblDecideSum.Text = "交付決定額(合計)"
        '
        'txtKanendoSum
        '
        Me.txtKanendoSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtKanendoSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKanendoSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtKanendoSum.Location = New System.Drawing.Point(263, 63)
        Me.txtKanendoSum.Name = "txtKanendoSum"
        Me.txtKanendoSum.ReadOnly = True
        Me.txtKanendoSum.Size = New System.Drawing.Size(95, 19)
        Me.txtKanendoSum.TabIndex = 11
        Me.txtKanendoSum.TabStop = False
        Me.txtKanendoSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblKanendoSum
        '
        Me.lblKanendoSum.AutoSize = True
        Me.lblKanendoSum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblKanendoSum.Location = New System.Drawing.Point(184, 66)
        Me.lblKanendoSum.Name = "lblKanendoSum"
        Me.lblKanendoSum.Size = New System.Drawing.Size(77, 13)
        Me.lblKanendoSum.TabIndex = 10
        Me.lblKanendoSum.Text = "過年度支給"
        '
        'txtApplyAmount
        '
        Me.txtApplyAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApplyAmount.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtApplyAmount.Location = New System.Drawing.Point(263, 37)
        Me.txtApplyAmount.Name = "txtApplyAmount"
        Me.txtApplyAmount.ReadOnly = True
        Me.txtApplyAmount.Size = New System.Drawing.Size(95, 19)
        Me.txtApplyAmount.TabIndex = 9
        Me.txtApplyAmount.TabStop = False
        Me.txtApplyAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDecideSum
        '
        Me.txtDecideSum.BackColor = System.Drawing.SystemColors.Control
        Me.txtDecideSum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDecideSum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtDecideSum.Location = New System.Drawing.Point(523, 10)
        Me.txtDecideSum.MaxLength = 20
        Me.txtDecideSum.Name = "txtDecideSum"
        Me.txtDecideSum.ReadOnly = True
        Me.txtDecideSum.Size = New System.Drawing.Size(95, 19)
        Me.txtDecideSum.TabIndex = 5
        Me.txtDecideSum.TabStop = False
        Me.txtDecideSum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblResultAmount
        '
        Me.lblResultAmount.AutoSize = True
        Me.lblResultAmount.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblResultAmount.Location = New System.Drawing.Point(212, 40)
        Me.lblResultAmount.Name = "lblResultAmount"
        Me.lblResultAmount.Size = New System.Drawing.Size(49, 13)
        Me.lblResultAmount.TabIndex = 8
        Me.lblResultAmount.Text = "実績額"
        '
        'lblStudentNum
        '
        Me.lblStudentNum.AutoSize = True
        Me.lblStudentNum.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStudentNum.Location = New System.Drawing.Point(13, 13)
        Me.lblStudentNum.Name = "lblStudentNum"
        Me.lblStudentNum.Size = New System.Drawing.Size(49, 13)
        Me.lblStudentNum.TabIndex = 0
        Me.lblStudentNum.Text = "生徒数"
        '
        'txtStudentNum
        '
        Me.txtStudentNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStudentNum.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.txtStudentNum.Location = New System.Drawing.Point(64, 10)
        Me.txtStudentNum.Name = "txtStudentNum"
        Me.txtStudentNum.ReadOnly = True
        Me.txtStudentNum.Size = New System.Drawing.Size(71, 19)
        Me.txtStudentNum.TabIndex = 1
        Me.txtStudentNum.TabStop = False
        Me.txtStudentNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSCPR020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.pnlKanendo)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.txtBunsyoNo)
        Me.Controls.Add(Me.lblBunSyoNo)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.dtpNotifyDay)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Name = "frmSCPR020001"
        Me.pnlKanendo.ResumeLayout(False)
        Me.pnlKanendo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents dtpNotifyDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtBunsyoNo As System.Windows.Forms.TextBox
    Friend WithEvents lblBunSyoNo As System.Windows.Forms.Label
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents pnlKanendo As System.Windows.Forms.Panel
    Friend WithEvents txtBikou As System.Windows.Forms.TextBox
    Friend WithEvents lblBikou As System.Windows.Forms.Label
    Friend WithEvents lblShortSum As System.Windows.Forms.Label
    Friend WithEvents txtShortSum As System.Windows.Forms.TextBox
    Friend WithEvents txtApplySum As System.Windows.Forms.TextBox
    Friend WithEvents lblApplySum As System.Windows.Forms.Label
    Friend WithEvents lblDecideSum As System.Windows.Forms.Label
    Friend WithEvents txtKanendoSum As System.Windows.Forms.TextBox
    Friend WithEvents lblKanendoSum As System.Windows.Forms.Label
    Friend WithEvents txtApplyAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtDecideSum As System.Windows.Forms.TextBox
    Friend WithEvents lblResultAmount As System.Windows.Forms.Label
    Friend WithEvents lblStudentNum As System.Windows.Forms.Label
    Friend WithEvents txtStudentNum As System.Windows.Forms.TextBox
End Class
