Partial Class frmSCRA030001
    Inherits System.Windows.Forms.Form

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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnIns = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.dgvRegister = New System.Windows.Forms.DataGridView()
        Me.dtpCertificateDay = New System.Windows.Forms.DateTimePicker()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblShoriNenndo = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnDecide = New System.Windows.Forms.Button()
        Me.btnDisp = New System.Windows.Forms.Button()
        Me.btnCsvIn = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnStore = New System.Windows.Forms.Button()
        Me.lblSchoolName = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.row4 = New System.Windows.Forms.Label()
        Me.row3 = New System.Windows.Forms.Label()
        Me.row2 = New System.Windows.Forms.Label()
        Me.row1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnRecoverCsvOut = New System.Windows.Forms.Button()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.登録情報 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.通し番号 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.授業料 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.登録期間 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.登録単位数 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Location = New System.Drawing.Point(27, 181)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(93, 16)
        Me.chkAll.TabIndex = 10
        Me.chkAll.Text = "すべてにチェック"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDelete.Location = New System.Drawing.Point(873, 149)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(90, 35)
        Me.btnDelete.TabIndex = 13
        Me.btnDelete.Text = "削除"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCopy.Location = New System.Drawing.Point(776, 149)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(90, 35)
        Me.btnCopy.TabIndex = 12
        Me.btnCopy.Text = "コピー"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnIns
        '
        Me.btnIns.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnIns.Location = New System.Drawing.Point(680, 149)
        Me.btnIns.Name = "btnIns"
        Me.btnIns.Size = New System.Drawing.Size(90, 35)
        Me.btnIns.TabIndex = 11
        Me.btnIns.Text = "追加"
        Me.btnIns.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnPrint.Location = New System.Drawing.Point(873, 55)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(90, 35)
        Me.btnPrint.TabIndex = 8
        Me.btnPrint.Text = "ファイル出力"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'dgvRegister
        '
        Me.dgvRegister.BackgroundColor = System.Drawing.SystemColors.ActiveBorder
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvRegister.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegister.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column15, Me.登録情報, Me.Column16, Me.通し番号, Me.Column18, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.授業料, Me.登録期間, Me.Column10, Me.登録単位数, Me.Column13, Me.Column11, Me.Column8, Me.Column9, Me.Column19, Me.Column27, Me.Column17, Me.Column21, Me.Column29, Me.Column20, Me.Column22, Me.Column14, Me.Column24, Me.Column12})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvRegister.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvRegister.Location = New System.Drawing.Point(19, 203)
        Me.dgvRegister.Name = "dgvRegister"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvRegister.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvRegister.RowHeadersVisible = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        Me.dgvRegister.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvRegister.RowTemplate.Height = 21
        Me.dgvRegister.Size = New System.Drawing.Size(946, 489)
        Me.dgvRegister.TabIndex = 14
        '
        'dtpCertificateDay
        '
        Me.dtpCertificateDay.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.dtpCertificateDay.Location = New System.Drawing.Point(84, 145)
        Me.dtpCertificateDay.Name = "dtpCertificateDay"
        Me.dtpCertificateDay.Size = New System.Drawing.Size(123, 19)
        Me.dtpCertificateDay.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(31, 148)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 137
        Me.Label7.Text = "申請日"
        '
        'lblShoriNenndo
        '
        Me.lblShoriNenndo.AutoSize = True
        Me.lblShoriNenndo.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShoriNenndo.Location = New System.Drawing.Point(25, 69)
        Me.lblShoriNenndo.Name = "lblShoriNenndo"
        Me.lblShoriNenndo.Size = New System.Drawing.Size(284, 19)
        Me.lblShoriNenndo.TabIndex = 136
        Me.lblShoriNenndo.Text = "処理対象年度 :　平成26年度"
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClose.Location = New System.Drawing.Point(873, 14)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnDecide
        '
        Me.btnDecide.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDecide.Location = New System.Drawing.Point(778, 14)
        Me.btnDecide.Name = "btnDecide"
        Me.btnDecide.Size = New System.Drawing.Size(90, 35)
        Me.btnDecide.TabIndex = 5
        Me.btnDecide.Text = "確定"
        Me.btnDecide.UseVisualStyleBackColor = True
        '
        'btnDisp
        '
        Me.btnDisp.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnDisp.Location = New System.Drawing.Point(683, 14)
        Me.btnDisp.Name = "btnDisp"
        Me.btnDisp.Size = New System.Drawing.Size(90, 35)
        Me.btnDisp.TabIndex = 4
        Me.btnDisp.Text = "表示"
        Me.btnDisp.UseVisualStyleBackColor = True
        '
        'btnCsvIn
        '
        Me.btnCsvIn.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnCsvIn.Location = New System.Drawing.Point(588, 14)
        Me.btnCsvIn.Name = "btnCsvIn"
        Me.btnCsvIn.Size = New System.Drawing.Size(90, 35)
        Me.btnCsvIn.TabIndex = 3
        Me.btnCsvIn.Text = "生徒情報取込"
        Me.btnCsvIn.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.btnClear.Location = New System.Drawing.Point(493, 14)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(90, 35)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "クリア"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRestore.Location = New System.Drawing.Point(398, 14)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(90, 35)
        Me.btnRestore.TabIndex = 1
        Me.btnRestore.Text = "復元"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'btnStore
        '
        Me.btnStore.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnStore.Location = New System.Drawing.Point(303, 14)
        Me.btnStore.Name = "btnStore"
        Me.btnStore.Size = New System.Drawing.Size(90, 35)
        Me.btnStore.TabIndex = 0
        Me.btnStore.Text = "一時保存"
        Me.btnStore.UseVisualStyleBackColor = True
        '
        'lblSchoolName
        '
        Me.lblSchoolName.AutoSize = True
        Me.lblSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchoolName.Location = New System.Drawing.Point(25, 97)
        Me.lblSchoolName.Name = "lblSchoolName"
        Me.lblSchoolName.Size = New System.Drawing.Size(332, 21)
        Me.lblSchoolName.TabIndex = 128
        Me.lblSchoolName.Text = "学校名称：　○×特別支援学校"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("ＭＳ ゴシック", 20.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.Location = New System.Drawing.Point(7, 18)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(318, 28)
        Me.Label12.TabIndex = 127
        Me.Label12.Text = "受給資格申請(単位制) "
        '
        'row4
        '
        Me.row4.AutoSize = True
        Me.row4.Location = New System.Drawing.Point(471, 175)
        Me.row4.Name = "row4"
        Me.row4.Size = New System.Drawing.Size(13, 12)
        Me.row4.TabIndex = 154
        Me.row4.Text = "  "
        '
        'row3
        '
        Me.row3.AutoSize = True
        Me.row3.Location = New System.Drawing.Point(471, 153)
        Me.row3.Name = "row3"
        Me.row3.Size = New System.Drawing.Size(13, 12)
        Me.row3.TabIndex = 153
        Me.row3.Text = "  "
        '
        'row2
        '
        Me.row2.AutoSize = True
        Me.row2.Location = New System.Drawing.Point(324, 176)
        Me.row2.Name = "row2"
        Me.row2.Size = New System.Drawing.Size(13, 12)
        Me.row2.TabIndex = 152
        Me.row2.Text = "  "
        '
        'row1
        '
        Me.row1.AutoSize = True
        Me.row1.Location = New System.Drawing.Point(324, 155)
        Me.row1.Name = "row1"
        Me.row1.Size = New System.Drawing.Size(13, 12)
        Me.row1.TabIndex = 151
        Me.row1.Text = "  "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(490, 176)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(149, 12)
        Me.Label4.TabIndex = 150
        Me.Label4.Text = "申請対象外（一時保存不可）"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(490, 154)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(125, 12)
        Me.Label3.TabIndex = 149
        Me.Label3.Text = "申請対象外（一時保存）"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(343, 177)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 12)
        Me.Label2.TabIndex = 148
        Me.Label2.Text = "申請対象(要確認)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(343, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 147
        Me.Label1.Text = "申請対象"
        '
        'btnRecoverCsvOut
        '
        Me.btnRecoverCsvOut.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRecoverCsvOut.Location = New System.Drawing.Point(398, 55)
        Me.btnRecoverCsvOut.Name = "btnRecoverCsvOut"
        Me.btnRecoverCsvOut.Size = New System.Drawing.Size(90, 35)
        Me.btnRecoverCsvOut.TabIndex = 7
        Me.btnRecoverCsvOut.Text = "CSV出力"
        Me.btnRecoverCsvOut.UseVisualStyleBackColor = True
        '
        'Column1
        '
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column1.Width = 25
        '
        'Column15
        '
        Me.Column15.HeaderText = "詳細情報"
        Me.Column15.Name = "Column15"
        Me.Column15.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column15.Text = ""
        Me.Column15.Width = 60
        '
        '登録情報
        '
        Me.登録情報.HeaderText = "単位情報"
        Me.登録情報.Name = "登録情報"
        Me.登録情報.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.登録情報.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.登録情報.Width = 60
        '
        'Column16
        '
        Me.Column16.HeaderText = ""
        Me.Column16.Name = "Column16"
        Me.Column16.Width = 20
        '
        '通し番号
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        Me.通し番号.DefaultCellStyle = DataGridViewCellStyle5
        Me.通し番号.HeaderText = "通し番号"
        Me.通し番号.Name = "通し番号"
        Me.通し番号.Width = 80
        '
        'Column18
        '
        Me.Column18.HeaderText = "認定番号（仮）"
        Me.Column18.Name = "Column18"
        Me.Column18.Width = 150
        '
        'Column2
        '
        Me.Column2.HeaderText = "生徒氏名"
        Me.Column2.Name = "Column2"
        '
        'Column3
        '
        Me.Column3.HeaderText = "ふりがな"
        Me.Column3.Name = "Column3"
        '
        'Column4
        '
        Me.Column4.HeaderText = "生年月日"
        Me.Column4.Name = "Column4"
        '
        'Column5
        '
        Me.Column5.HeaderText = "住所"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 200
        '
        'Column6
        '
        Me.Column6.HeaderText = "学校種・課程等"
        Me.Column6.Name = "Column6"
        Me.Column6.Width = 200
        '
        'Column7
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Column7.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column7.HeaderText = "開始年月"
        Me.Column7.Name = "Column7"
        Me.Column7.Width = 80
        '
        '授業料
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C0"
        Me.授業料.DefaultCellStyle = DataGridViewCellStyle7
        Me.授業料.HeaderText = "授業料(単位あたり)"
        Me.授業料.Name = "授業料"
        Me.授業料.Width = 120
        '
        '登録期間
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle8.Format = "C0"
        Me.登録期間.DefaultCellStyle = DataGridViewCellStyle8
        Me.登録期間.HeaderText = "減免額(単位あたり)"
        Me.登録期間.Name = "登録期間"
        Me.登録期間.Width = 110
        '
        'Column10
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle9.Format = "C0"
        Me.Column10.DefaultCellStyle = DataGridViewCellStyle9
        Me.Column10.HeaderText = "限度額(単位あたり)"
        Me.Column10.Name = "Column10"
        Me.Column10.Width = 110
        '
        '登録単位数
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.登録単位数.DefaultCellStyle = DataGridViewCellStyle10
        Me.登録単位数.HeaderText = "登録単位数"
        Me.登録単位数.Name = "登録単位数"
        Me.登録単位数.Width = 90
        '
        'Column13
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "C0"
        Me.Column13.DefaultCellStyle = DataGridViewCellStyle11
        Me.Column13.HeaderText = "支給額（月額）"
        Me.Column13.Name = "Column13"
        Me.Column13.Width = 90
        '
        'Column11
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column11.DefaultCellStyle = DataGridViewCellStyle12
        Me.Column11.HeaderText = "支給限度期間"
        Me.Column11.Name = "Column11"
        Me.Column11.Width = 90
        '
        'Column8
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column8.DefaultCellStyle = DataGridViewCellStyle13
        Me.Column8.HeaderText = "支給限度単位/年度"
        Me.Column8.Name = "Column8"
        Me.Column8.Width = 120
        '
        'Column9
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.Column9.DefaultCellStyle = DataGridViewCellStyle14
        Me.Column9.HeaderText = "支給限度単位/全体"
        Me.Column9.Name = "Column9"
        Me.Column9.Width = 120
        '
        'Column19
        '
        Me.Column19.HeaderText = C_CATEGORY_SHINSEI_SHINAI_HITO
        Me.Column19.Name = "Column19"
        Me.Column19.Width = 160
        '
        'Column27
        '
        Me.Column27.HeaderText = "保護者1の所得確認"
        Me.Column27.Name = "Column27"
        Me.Column27.Width = 140
        '
        'Column17
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "C0"
        Me.Column17.DefaultCellStyle = DataGridViewCellStyle15
        Me.Column17.HeaderText = "保護者1の市町村民税所得割額"
        Me.Column17.Name = "Column17"
        Me.Column17.Width = 180
        '
        'Column21
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle16.Format = "C0"
        Me.Column21.DefaultCellStyle = DataGridViewCellStyle16
        Me.Column21.HeaderText = "保護者1の道府県民税所得割額"
        Me.Column21.Name = "Column21"
        Me.Column21.Width = 180
        '
        'Column29
        '
        Me.Column29.HeaderText = "保護者2の所得確認"
        Me.Column29.Name = "Column29"
        Me.Column29.Width = 140
        '
        'Column20
        '
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "C0"
        Me.Column20.DefaultCellStyle = DataGridViewCellStyle17
        Me.Column20.HeaderText = "保護者2の市町村民税所得割額"
        Me.Column20.Name = "Column20"
        Me.Column20.Width = 180
        '
        'Column22
        '
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle18.Format = "C0"
        Me.Column22.DefaultCellStyle = DataGridViewCellStyle18
        Me.Column22.HeaderText = "保護者2の道府県民税所得割額"
        Me.Column22.Name = "Column22"
        Me.Column22.Width = 180
        '
        'Column14
        '
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle19.Format = "C0"
        Me.Column14.DefaultCellStyle = DataGridViewCellStyle19
        Me.Column14.HeaderText = "保護者1と2の市町村民税所得割額と道府県民税所得割額の合計"
        Me.Column14.Name = "Column14"
        Me.Column14.Width = 340
        '
        'Column24
        '
        Me.Column24.HeaderText = C_CATEGORY_KASAN_KUBUN
        Me.Column24.Name = "Column24"
        Me.Column24.Width = 150
        '
        'Column12
        '
        Me.Column12.HeaderText = "備考"
        Me.Column12.Name = "Column12"
        '
        'frmSCRA030001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.btnRecoverCsvOut)
        Me.Controls.Add(Me.row4)
        Me.Controls.Add(Me.row3)
        Me.Controls.Add(Me.row2)
        Me.Controls.Add(Me.row1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkAll)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnIns)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.dgvRegister)
        Me.Controls.Add(Me.dtpCertificateDay)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblShoriNenndo)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDecide)
        Me.Controls.Add(Me.btnDisp)
        Me.Controls.Add(Me.btnCsvIn)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnStore)
        Me.Controls.Add(Me.lblSchoolName)
        Me.Controls.Add(Me.Label12)
        Me.Name = FRM_ID
        CType(Me.dgvRegister, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
