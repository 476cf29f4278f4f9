<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMFO010001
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CmdGakkou = New System.Windows.Forms.ComboBox()
        Me.cmbSettiShamei = New System.Windows.Forms.ComboBox()
        Me.txtTodouhuken = New System.Windows.Forms.TextBox()
        Me.txtSikutyouson = New System.Windows.Forms.TextBox()
        Me.txtJyuusho = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnPDF = New System.Windows.Forms.Button()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdoSikyuu03 = New System.Windows.Forms.RadioButton()
        Me.rdoJyukyuu04 = New System.Windows.Forms.RadioButton()
        Me.rdoJyukyuu03 = New System.Windows.Forms.RadioButton()
        Me.rdoSikyuu02 = New System.Windows.Forms.RadioButton()
        Me.rdoSikyuu01 = New System.Windows.Forms.RadioButton()
        Me.rdoJyukyuu02 = New System.Windows.Forms.RadioButton()
        Me.rdoJyukyuu01 = New System.Windows.Forms.RadioButton()
        Me.XlsExport1 = New GrapeCity.ActiveReports.Export.Excel.Section.XlsExport()
        Me.PdfExport1 = New GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport()
        Me.txtKateiTou = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(130, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "学校設置者名"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(130, 170)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "学校名"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(130, 260)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "住所"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(780, 505)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 35)
        Me.btnClose.TabIndex = 9
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(130, 210)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(89, 12)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "学校種・課程等"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("ＭＳ ゴシック", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(100, 50)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(163, 35)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "様式出力"
        '
        'CmdGakkou
        '
        Me.CmdGakkou.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.CmdGakkou.FormattingEnabled = True
        Me.CmdGakkou.Location = New System.Drawing.Point(230, 166)
        Me.CmdGakkou.Name = "CmdGakkou"
        Me.CmdGakkou.Size = New System.Drawing.Size(384, 20)
        Me.CmdGakkou.TabIndex = 1
        '
        'cmbSettiShamei
        '
        Me.cmbSettiShamei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.cmbSettiShamei.FormattingEnabled = True
        Me.cmbSettiShamei.Location = New System.Drawing.Point(230, 126)
        Me.cmbSettiShamei.Name = "cmbSettiShamei"
        Me.cmbSettiShamei.Size = New System.Drawing.Size(384, 20)
        Me.cmbSettiShamei.TabIndex = 0
        '
        'txtTodouhuken
        '
        Me.txtTodouhuken.Enabled = False
        Me.txtTodouhuken.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtTodouhuken.Location = New System.Drawing.Point(230, 256)
        Me.txtTodouhuken.Name = "txtTodouhuken"
        Me.txtTodouhuken.Size = New System.Drawing.Size(95, 19)
        Me.txtTodouhuken.TabIndex = 3
        '
        'txtSikutyouson
        '
        Me.txtSikutyouson.Enabled = False
        Me.txtSikutyouson.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtSikutyouson.Location = New System.Drawing.Point(335, 256)
        Me.txtSikutyouson.Name = "txtSikutyouson"
        Me.txtSikutyouson.Size = New System.Drawing.Size(160, 19)
        Me.txtSikutyouson.TabIndex = 4
        '
        'txtJyuusho
        '
        Me.txtJyuusho.Enabled = False
        Me.txtJyuusho.Location = New System.Drawing.Point(505, 256)
        Me.txtJyuusho.Name = "txtJyuusho"
        Me.txtJyuusho.Size = New System.Drawing.Size(350, 19)
        Me.txtJyuusho.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(230, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 11)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "(都道府県)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(335, 243)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 11)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "(市区町村)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("ＭＳ ゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(505, 243)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 11)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "(以下住所)"
        '
        'btnPDF
        '
        Me.btnPDF.Location = New System.Drawing.Point(560, 505)
        Me.btnPDF.Name = "btnPDF"
        Me.btnPDF.Size = New System.Drawing.Size(90, 35)
        Me.btnPDF.TabIndex = 7
        Me.btnPDF.Text = "PDF出力"
        Me.btnPDF.UseVisualStyleBackColor = True
        '
        'btnExcel
        '
        Me.btnExcel.Location = New System.Drawing.Point(670, 505)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(90, 35)
        Me.btnExcel.TabIndex = 8
        Me.btnExcel.Text = "Excel出力"
        Me.btnExcel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoSikyuu03)
        Me.GroupBox1.Controls.Add(Me.rdoJyukyuu04)
        Me.GroupBox1.Controls.Add(Me.rdoJyukyuu03)
        Me.GroupBox1.Controls.Add(Me.rdoSikyuu02)
        Me.GroupBox1.Controls.Add(Me.rdoSikyuu01)
        Me.GroupBox1.Controls.Add(Me.rdoJyukyuu02)
        Me.GroupBox1.Controls.Add(Me.rdoJyukyuu01)
        Me.GroupBox1.Location = New System.Drawing.Point(130, 300)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(730, 150)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "帳票種別"
        '
        'rdoSikyuu03
        '
        Me.rdoSikyuu03.AutoSize = True
        Me.rdoSikyuu03.Location = New System.Drawing.Point(520, 110)
        Me.rdoSikyuu03.Name = "rdoSikyuu03"
        Me.rdoSikyuu03.Size = New System.Drawing.Size(191, 16)
        Me.rdoSikyuu03.TabIndex = 6
        Me.rdoSikyuu03.TabStop = True
        Me.rdoSikyuu03.Text = "支給再開申出書（課税証明書用）"
        Me.rdoSikyuu03.UseVisualStyleBackColor = True
        '
        'rdoJyukyuu04
        '
        Me.rdoJyukyuu04.AutoSize = True
        Me.rdoJyukyuu04.Location = New System.Drawing.Point(250, 70)
        Me.rdoJyukyuu04.Name = "rdoJyukyuu04"
        Me.rdoJyukyuu04.Size = New System.Drawing.Size(247, 16)
        Me.rdoJyukyuu04.TabIndex = 3
        Me.rdoJyukyuu04.TabStop = True
        Me.rdoJyukyuu04.Text = "受給資格認定申請書（課税証明書用）(別紙)"
        Me.rdoJyukyuu04.UseVisualStyleBackColor = True
        '
        'rdoJyukyuu03
        '
        Me.rdoJyukyuu03.AutoSize = True
        Me.rdoJyukyuu03.Location = New System.Drawing.Point(10, 70)
        Me.rdoJyukyuu03.Name = "rdoJyukyuu03"
        Me.rdoJyukyuu03.Size = New System.Drawing.Size(215, 16)
        Me.rdoJyukyuu03.TabIndex = 2
        Me.rdoJyukyuu03.TabStop = True
        Me.rdoJyukyuu03.Text = "受給資格認定申請書（課税証明書用）"
        Me.rdoJyukyuu03.UseVisualStyleBackColor = True
        '
        'rdoSikyuu02
        '
        Me.rdoSikyuu02.AutoSize = True
        Me.rdoSikyuu02.Location = New System.Drawing.Point(250, 110)
        Me.rdoSikyuu02.Name = "rdoSikyuu02"
        Me.rdoSikyuu02.Size = New System.Drawing.Size(207, 16)
        Me.rdoSikyuu02.TabIndex = 5
        Me.rdoSikyuu02.TabStop = True
        Me.rdoSikyuu02.Text = "支給再開申出書（個人番号カード用）"
        Me.rdoSikyuu02.UseVisualStyleBackColor = True
        '
        'rdoSikyuu01
        '
        Me.rdoSikyuu01.AutoSize = True
        Me.rdoSikyuu01.Location = New System.Drawing.Point(10, 110)
        Me.rdoSikyuu01.Name = "rdoSikyuu01"
        Me.rdoSikyuu01.Size = New System.Drawing.Size(107, 16)
        Me.rdoSikyuu01.TabIndex = 4
        Me.rdoSikyuu01.TabStop = True
        Me.rdoSikyuu01.Text = "支給停止申出書"
        Me.rdoSikyuu01.UseVisualStyleBackColor = True
        '
        'rdoJyukyuu02
        '
        Me.rdoJyukyuu02.AutoSize = True
        Me.rdoJyukyuu02.Location = New System.Drawing.Point(250, 30)
        Me.rdoJyukyuu02.Name = "rdoJyukyuu02"
        Me.rdoJyukyuu02.Size = New System.Drawing.Size(263, 16)
        Me.rdoJyukyuu02.TabIndex = 1
        Me.rdoJyukyuu02.TabStop = True
        Me.rdoJyukyuu02.Text = "受給資格認定申請書（個人番号カード用）(別紙)"
        Me.rdoJyukyuu02.UseVisualStyleBackColor = True
        '
        'rdoJyukyuu01
        '
        Me.rdoJyukyuu01.AutoSize = True
        Me.rdoJyukyuu01.Location = New System.Drawing.Point(10, 30)
        Me.rdoJyukyuu01.Name = "rdoJyukyuu01"
        Me.rdoJyukyuu01.Size = New System.Drawing.Size(231, 16)
        Me.rdoJyukyuu01.TabIndex = 0
        Me.rdoJyukyuu01.TabStop = True
        Me.rdoJyukyuu01.Text = "受給資格認定申請書（個人番号カード用）"
        Me.rdoJyukyuu01.UseVisualStyleBackColor = True
        '
        'XlsExport1
        '
        Me.XlsExport1.Pagination = True
        Me.XlsExport1.Tweak = 0
        '
        'PdfExport1
        '
        Me.PdfExport1.Pagination = True
        '
        'txtKateiTou
        '
        Me.txtKateiTou.Enabled = False
        Me.txtKateiTou.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!)
        Me.txtKateiTou.Location = New System.Drawing.Point(230, 206)
        Me.txtKateiTou.Name = "txtKateiTou"
        Me.txtKateiTou.Size = New System.Drawing.Size(384, 19)
        Me.txtKateiTou.TabIndex = 2
        '
        'frmCMFO010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(890, 573)
        Me.Controls.Add(Me.txtKateiTou)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExcel)
        Me.Controls.Add(Me.btnPDF)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtJyuusho)
        Me.Controls.Add(Me.txtSikutyouson)
        Me.Controls.Add(Me.txtTodouhuken)
        Me.Controls.Add(Me.cmbSettiShamei)
        Me.Controls.Add(Me.CmdGakkou)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmCMFO010001"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CmdGakkou As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSettiShamei As System.Windows.Forms.ComboBox
    Friend WithEvents txtTodouhuken As System.Windows.Forms.TextBox
    Friend WithEvents txtSikutyouson As System.Windows.Forms.TextBox
    Friend WithEvents txtJyuusho As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnPDF As System.Windows.Forms.Button
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoJyukyuu01 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSikyuu02 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSikyuu01 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoJyukyuu02 As System.Windows.Forms.RadioButton
    Friend WithEvents XlsExport1 As GrapeCity.ActiveReports.Export.Excel.Section.XlsExport
    Friend WithEvents PdfExport1 As GrapeCity.ActiveReports.Export.Pdf.Section.PdfExport
    Friend WithEvents txtKateiTou As System.Windows.Forms.TextBox
    Friend WithEvents rdoSikyuu03 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoJyukyuu04 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoJyukyuu03 As System.Windows.Forms.RadioButton
End Class
