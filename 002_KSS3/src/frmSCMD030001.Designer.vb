<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCMD030001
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
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dtpNoticeDay = New System.Windows.Forms.DateTimePicker()
        Me.txtCBunSyoNoOk = New System.Windows.Forms.TextBox()
        Me.lblNoticeDay = New System.Windows.Forms.Label()
        Me.lblCBunSyoNoOk = New System.Windows.Forms.Label()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.btnFileOut = New System.Windows.Forms.Button()
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblTargetYear = New System.Windows.Forms.Label()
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
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(22, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(370, 29)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "受給者情報変更通知確認 "
        '
        'dtpNoticeDay
        '
        Me.dtpNoticeDay.Location = New System.Drawing.Point(336, 145)
        Me.dtpNoticeDay.Name = "dtpNoticeDay"
        Me.dtpNoticeDay.Size = New System.Drawing.Size(138, 19)
        Me.dtpNoticeDay.TabIndex = 8
        '
        'txtCBunSyoNoOk
        '
        Me.txtCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtCBunSyoNoOk.Location = New System.Drawing.Point(87, 145)
        Me.txtCBunSyoNoOk.MaxLength = 20
        Me.txtCBunSyoNoOk.Name = "txtCBunSyoNoOk"
        Me.txtCBunSyoNoOk.Size = New System.Drawing.Size(184, 19)
        Me.txtCBunSyoNoOk.TabIndex = 7
        '
        'lblNoticeDay
        '
        Me.lblNoticeDay.AutoSize = True
        Me.lblNoticeDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblNoticeDay.Location = New System.Drawing.Point(289, 148)
        Me.lblNoticeDay.Name = "lblNoticeDay"
        Me.lblNoticeDay.Size = New System.Drawing.Size(41, 12)
        Me.lblNoticeDay.TabIndex = 13
        Me.lblNoticeDay.Text = "通知日"
        '
        'lblCBunSyoNoOk
        '
        Me.lblCBunSyoNoOk.AutoSize = True
        Me.lblCBunSyoNoOk.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.lblCBunSyoNoOk.Location = New System.Drawing.Point(28, 148)
        Me.lblCBunSyoNoOk.Name = "lblCBunSyoNoOk"
        Me.lblCBunSyoNoOk.Size = New System.Drawing.Size(53, 12)
        Me.lblCBunSyoNoOk.TabIndex = 12
        Me.lblCBunSyoNoOk.Text = "文書番号"
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(774, 30)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 2
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(874, 30)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(677, 30)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 1
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCsvIn.Location = New System.Drawing.Point(579, 30)
        Me.btnCsvIn.Name = "btnCsvIn"
        Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvIn.TabIndex = 0
        Me.btnCsvIn.Text = "CSV取込み"
        Me.btnCsvIn.UseVisualStyleBackColor = True
        '
        'btnFileOut
        '
        Me.btnFileOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnFileOut.Location = New System.Drawing.Point(874, 71)
        Me.btnFileOut.Name = "btnFileOut"
        Me.btnFileOut.Size = New System.Drawing.Size(90, 35)
        Me.btnFileOut.TabIndex = 6
        Me.btnFileOut.Text = "ファイル出力"
        Me.btnFileOut.UseVisualStyleBackColor = True
        '
        'dgvList
        '
        Me.dgvList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvList.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column13})
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvList.DefaultCellStyle = DataGridViewCellStyle34
        Me.dgvList.Location = New System.Drawing.Point(21, 170)
        Me.dgvList.Name = "dgvList"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvList.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgvList.RowHeadersVisible = False
        DataGridViewCellStyle35.BackColor = System.Drawing.Color.White
        Me.dgvList.RowsDefaultCellStyle = DataGridViewCellStyle35
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(943, 520)
        Me.dgvList.TabIndex = 14
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchool.Location = New System.Drawing.Point(26, 96)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(332, 21)
        Me.lblSchool.TabIndex = 11
        Me.lblSchool.Text = "学校名称：　○×特別支援学校"
        '
        'lblTargetYear
        '
        Me.lblTargetYear.AutoSize = True
        Me.lblTargetYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTargetYear.Location = New System.Drawing.Point(26, 71)
        Me.lblTargetYear.Name = "lblTargetYear"
        Me.lblTargetYear.Size = New System.Drawing.Size(274, 19)
        Me.lblTargetYear.TabIndex = 10
        Me.lblTargetYear.Text = "処理対象年度 : 平成26年度"
        '
        'Column1
        '
        Me.Column1.HeaderText = "登録番号"
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "申請区分"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "ステータス"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "生徒氏名"
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.HeaderText = "学校種・課程等"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 200
        '
        'Column6
        '
        Me.Column6.HeaderText = "単位制"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 50
        '
        'Column7
        '
        Me.Column7.HeaderText = "在学終了年月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 85
        '
        'Column8
        '
        Me.Column8.HeaderText = "消滅年月"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 80
        '
        'Column9
        '
        Me.Column9.HeaderText = "入学年月"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 80
        '
        'Column10
        '
        Me.Column10.HeaderText = "理由"
        Me.Column10.Name = "Column10"
        '
        'Column11
        '
        Me.Column11.HeaderText = "備考"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 250
        '
        'Column12
        '
        DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column12.DefaultCellStyle = DataGridViewCellStyle36
        Me.Column12.HeaderText = "残支給期間"
        Me.Column12.Name = "Column12"
        Me.Column12.Width = 90
        '
        'Column13
        '
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle37
        Me.Column13.HeaderText = "残支給単位"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 90
        '
        'frmSCMD030001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.lblTargetYear)
        Me.Controls.Add(Me.dgvList)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.btnFileOut)
        Me.Controls.Add(Me.dtpNoticeDay)
        Me.Controls.Add(Me.txtCBunSyoNoOk)
        Me.Controls.Add(Me.lblNoticeDay)
        Me.Controls.Add(Me.lblCBunSyoNoOk)
        Me.Controls.Add(Me.Label12)
        Me.Name = "frmSCMD030001"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents dtpNoticeDay As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtCBunSyoNoOk As System.Windows.Forms.TextBox
    Friend WithEvents lblNoticeDay As System.Windows.Forms.Label
    Friend WithEvents lblCBunSyoNoOk As System.Windows.Forms.Label
    Friend WithEvents btnDecide As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnDisp As System.Windows.Forms.Button
    Friend WithEvents btnCsvIn As System.Windows.Forms.Button
    Friend WithEvents btnFileOut As System.Windows.Forms.Button
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTargetYear As System.Windows.Forms.Label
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
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
