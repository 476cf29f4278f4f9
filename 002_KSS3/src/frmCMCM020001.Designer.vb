<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMCM020001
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
        Me.tbcKensaskuShori = New System.Windows.Forms.TabPage()
        Me.btnJyukyuuJouhouKensaku = New System.Windows.Forms.Button()
        Me.btnSinsaSikyuuJyoukyouKensaku = New System.Windows.Forms.Button()
        Me.btnSikyuuTaishoushaKensaku = New System.Windows.Forms.Button()
        Me.btnSikyuuJissekiSanshoukai = New System.Windows.Forms.Button()
        Me.btnShuunyuuJyoukyouSinsa = New System.Windows.Forms.Button()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.tbcSinsaShori = New System.Windows.Forms.TabPage()
        Me.btnShikakuShoumetuTorikeshiTouroku = New System.Windows.Forms.Button()
        Me.btnHenkouKouhusinseikakunin = New System.Windows.Forms.Button()
        Me.btnKouhusinseikakunin = New System.Windows.Forms.Button()
        Me.btnSikyuuSaikaiTouroku = New System.Windows.Forms.Button()
        Me.btnShikakuShoumetuTouroku = New System.Windows.Forms.Button()
        Me.btnSikyuusinsatanni = New System.Windows.Forms.Button()
        Me.btnJissekiKakunin = New System.Windows.Forms.Button()
        Me.btnSikyuuTeisiTouroku = New System.Windows.Forms.Button()
        Me.btnSikyuuJouhyouHenkouTouroku = New System.Windows.Forms.Button()
        Me.btnSikyuuSikakuSinsa = New System.Windows.Forms.Button()
        Me.lblSchoolName = New System.Windows.Forms.Label()
        Me.btnBackSearch = New System.Windows.Forms.Button()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.lblShoriNenndo = New System.Windows.Forms.Label()
        Me.lblTDFKName = New System.Windows.Forms.Label()
        Me.btnSinseiSinsaJyokyoKakunin = New System.Windows.Forms.Button()
        Me.tbcKensaskuShori.SuspendLayout()
        Me.tbcMain.SuspendLayout()
        Me.tbcSinsaShori.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcKensaskuShori
        '
        Me.tbcKensaskuShori.BackColor = System.Drawing.Color.Transparent
        Me.tbcKensaskuShori.Controls.Add(Me.btnSinseiSinsaJyokyoKakunin)
        Me.tbcKensaskuShori.Controls.Add(Me.btnJyukyuuJouhouKensaku)
        Me.tbcKensaskuShori.Controls.Add(Me.btnSinsaSikyuuJyoukyouKensaku)
        Me.tbcKensaskuShori.Controls.Add(Me.btnSikyuuTaishoushaKensaku)
        Me.tbcKensaskuShori.Controls.Add(Me.btnSikyuuJissekiSanshoukai)
        Me.tbcKensaskuShori.Location = New System.Drawing.Point(4, 23)
        Me.tbcKensaskuShori.Name = "tbcKensaskuShori"
        Me.tbcKensaskuShori.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcKensaskuShori.Size = New System.Drawing.Size(903, 489)
        Me.tbcKensaskuShori.TabIndex = 3
        Me.tbcKensaskuShori.Text = "検索処理"
        '
        'btnJyukyuuJouhouKensaku
        '
        Me.btnJyukyuuJouhouKensaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuuJouhouKensaku.Location = New System.Drawing.Point(260, 115)
        Me.btnJyukyuuJouhouKensaku.Name = "btnJyukyuuJouhouKensaku"
        Me.btnJyukyuuJouhouKensaku.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuuJouhouKensaku.TabIndex = 3
        Me.btnJyukyuuJouhouKensaku.Text = "支給者台帳検索"
        Me.btnJyukyuuJouhouKensaku.UseVisualStyleBackColor = True
        '
        'btnSinsaSikyuuJyoukyouKensaku
        '
        Me.btnSinsaSikyuuJyoukyouKensaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSinsaSikyuuJyoukyouKensaku.Location = New System.Drawing.Point(260, 47)
        Me.btnSinsaSikyuuJyoukyouKensaku.Name = "btnSinsaSikyuuJyoukyouKensaku"
        Me.btnSinsaSikyuuJyoukyouKensaku.Size = New System.Drawing.Size(180, 35)
        Me.btnSinsaSikyuuJyoukyouKensaku.TabIndex = 1
        Me.btnSinsaSikyuuJyoukyouKensaku.Text = "審査、支給状況検索"
        Me.btnSinsaSikyuuJyoukyouKensaku.UseVisualStyleBackColor = True
        '
        'btnSikyuuTaishoushaKensaku
        '
        Me.btnSikyuuTaishoushaKensaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuTaishoushaKensaku.Location = New System.Drawing.Point(50, 115)
        Me.btnSikyuuTaishoushaKensaku.Name = "btnSikyuuTaishoushaKensaku"
        Me.btnSikyuuTaishoushaKensaku.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuTaishoushaKensaku.TabIndex = 2
        Me.btnSikyuuTaishoushaKensaku.Text = "支給対象者検索"
        Me.btnSikyuuTaishoushaKensaku.UseVisualStyleBackColor = True
        '
        'btnSikyuuJissekiSanshoukai
        '
        Me.btnSikyuuJissekiSanshoukai.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuJissekiSanshoukai.Location = New System.Drawing.Point(50, 47)
        Me.btnSikyuuJissekiSanshoukai.Name = "btnSikyuuJissekiSanshoukai"
        Me.btnSikyuuJissekiSanshoukai.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuJissekiSanshoukai.TabIndex = 0
        Me.btnSikyuuJissekiSanshoukai.Text = "支給実績照会"
        Me.btnSikyuuJissekiSanshoukai.UseVisualStyleBackColor = True
        '
        'btnShuunyuuJyoukyouSinsa
        '
        Me.btnShuunyuuJyoukyouSinsa.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShuunyuuJyoukyouSinsa.Location = New System.Drawing.Point(51, 115)
        Me.btnShuunyuuJyoukyouSinsa.Name = "btnShuunyuuJyoukyouSinsa"
        Me.btnShuunyuuJyoukyouSinsa.Size = New System.Drawing.Size(180, 35)
        Me.btnShuunyuuJyoukyouSinsa.TabIndex = 2
        Me.btnShuunyuuJyoukyouSinsa.Text = "収入状況審査"
        Me.btnShuunyuuJyoukyouSinsa.UseVisualStyleBackColor = True
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tbcSinsaShori)
        Me.tbcMain.Controls.Add(Me.tbcKensaskuShori)
        Me.tbcMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcMain.Location = New System.Drawing.Point(35, 166)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(911, 516)
        Me.tbcMain.TabIndex = 1
        Me.tbcMain.Tag = ""
        '
        'tbcSinsaShori
        '
        Me.tbcSinsaShori.BackColor = System.Drawing.Color.Transparent
        Me.tbcSinsaShori.Controls.Add(Me.btnShikakuShoumetuTorikeshiTouroku)
        Me.tbcSinsaShori.Controls.Add(Me.btnHenkouKouhusinseikakunin)
        Me.tbcSinsaShori.Controls.Add(Me.btnKouhusinseikakunin)
        Me.tbcSinsaShori.Controls.Add(Me.btnShuunyuuJyoukyouSinsa)
        Me.tbcSinsaShori.Controls.Add(Me.btnSikyuuSaikaiTouroku)
        Me.tbcSinsaShori.Controls.Add(Me.btnShikakuShoumetuTouroku)
        Me.tbcSinsaShori.Controls.Add(Me.btnSikyuusinsatanni)
        Me.tbcSinsaShori.Controls.Add(Me.btnJissekiKakunin)
        Me.tbcSinsaShori.Controls.Add(Me.btnSikyuuTeisiTouroku)
        Me.tbcSinsaShori.Controls.Add(Me.btnSikyuuJouhyouHenkouTouroku)
        Me.tbcSinsaShori.Controls.Add(Me.btnSikyuuSikakuSinsa)
        Me.tbcSinsaShori.Location = New System.Drawing.Point(4, 23)
        Me.tbcSinsaShori.Name = "tbcSinsaShori"
        Me.tbcSinsaShori.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcSinsaShori.Size = New System.Drawing.Size(903, 489)
        Me.tbcSinsaShori.TabIndex = 1
        Me.tbcSinsaShori.Text = "審査処理"
        '
        'btnShikakuShoumetuTorikeshiTouroku
        '
        Me.btnShikakuShoumetuTorikeshiTouroku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShikakuShoumetuTorikeshiTouroku.Location = New System.Drawing.Point(473, 271)
        Me.btnShikakuShoumetuTorikeshiTouroku.Name = "btnShikakuShoumetuTorikeshiTouroku"
        Me.btnShikakuShoumetuTorikeshiTouroku.Size = New System.Drawing.Size(180, 35)
        Me.btnShikakuShoumetuTorikeshiTouroku.TabIndex = 10
        Me.btnShikakuShoumetuTorikeshiTouroku.Text = "資格消滅取消登録"
        Me.btnShikakuShoumetuTorikeshiTouroku.UseVisualStyleBackColor = True
        '
        'btnHenkouKouhusinseikakunin
        '
        Me.btnHenkouKouhusinseikakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHenkouKouhusinseikakunin.Location = New System.Drawing.Point(262, 195)
        Me.btnHenkouKouhusinseikakunin.Name = "btnHenkouKouhusinseikakunin"
        Me.btnHenkouKouhusinseikakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnHenkouKouhusinseikakunin.TabIndex = 4
        Me.btnHenkouKouhusinseikakunin.Text = "変更交付申請確認"
        Me.btnHenkouKouhusinseikakunin.UseVisualStyleBackColor = True
        '
        'btnKouhusinseikakunin
        '
        Me.btnKouhusinseikakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKouhusinseikakunin.Location = New System.Drawing.Point(51, 195)
        Me.btnKouhusinseikakunin.Name = "btnKouhusinseikakunin"
        Me.btnKouhusinseikakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnKouhusinseikakunin.TabIndex = 3
        Me.btnKouhusinseikakunin.Text = "交付申請確認"
        Me.btnKouhusinseikakunin.UseVisualStyleBackColor = True
        '
        'btnSikyuuSaikaiTouroku
        '
        Me.btnSikyuuSaikaiTouroku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuSaikaiTouroku.Location = New System.Drawing.Point(262, 348)
        Me.btnSikyuuSaikaiTouroku.Name = "btnSikyuuSaikaiTouroku"
        Me.btnSikyuuSaikaiTouroku.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuSaikaiTouroku.TabIndex = 8
        Me.btnSikyuuSaikaiTouroku.Text = "支給再開登録"
        Me.btnSikyuuSaikaiTouroku.UseVisualStyleBackColor = True
        '
        'btnShikakuShoumetuTouroku
        '
        Me.btnShikakuShoumetuTouroku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShikakuShoumetuTouroku.Location = New System.Drawing.Point(262, 271)
        Me.btnShikakuShoumetuTouroku.Name = "btnShikakuShoumetuTouroku"
        Me.btnShikakuShoumetuTouroku.Size = New System.Drawing.Size(180, 35)
        Me.btnShikakuShoumetuTouroku.TabIndex = 6
        Me.btnShikakuShoumetuTouroku.Text = "資格消滅登録"
        Me.btnShikakuShoumetuTouroku.UseVisualStyleBackColor = True
        '
        'btnSikyuusinsatanni
        '
        Me.btnSikyuusinsatanni.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuusinsatanni.Location = New System.Drawing.Point(262, 46)
        Me.btnSikyuusinsatanni.Name = "btnSikyuusinsatanni"
        Me.btnSikyuusinsatanni.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuusinsatanni.TabIndex = 1
        Me.btnSikyuusinsatanni.Text = "支給資格審査(単位制)"
        Me.btnSikyuusinsatanni.UseVisualStyleBackColor = True
        '
        'btnJissekiKakunin
        '
        Me.btnJissekiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJissekiKakunin.Location = New System.Drawing.Point(51, 420)
        Me.btnJissekiKakunin.Name = "btnJissekiKakunin"
        Me.btnJissekiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnJissekiKakunin.TabIndex = 9
        Me.btnJissekiKakunin.Text = "実績確認"
        Me.btnJissekiKakunin.UseVisualStyleBackColor = True
        '
        'btnSikyuuTeisiTouroku
        '
        Me.btnSikyuuTeisiTouroku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuTeisiTouroku.Location = New System.Drawing.Point(51, 348)
        Me.btnSikyuuTeisiTouroku.Name = "btnSikyuuTeisiTouroku"
        Me.btnSikyuuTeisiTouroku.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuTeisiTouroku.TabIndex = 7
        Me.btnSikyuuTeisiTouroku.Text = "支給停止登録"
        Me.btnSikyuuTeisiTouroku.UseVisualStyleBackColor = True
        '
        'btnSikyuuJouhyouHenkouTouroku
        '
        Me.btnSikyuuJouhyouHenkouTouroku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuJouhyouHenkouTouroku.Location = New System.Drawing.Point(51, 271)
        Me.btnSikyuuJouhyouHenkouTouroku.Name = "btnSikyuuJouhyouHenkouTouroku"
        Me.btnSikyuuJouhyouHenkouTouroku.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuJouhyouHenkouTouroku.TabIndex = 5
        Me.btnSikyuuJouhyouHenkouTouroku.Text = "支給情報変更登録"
        Me.btnSikyuuJouhyouHenkouTouroku.UseVisualStyleBackColor = True
        '
        'btnSikyuuSikakuSinsa
        '
        Me.btnSikyuuSikakuSinsa.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuSikakuSinsa.Location = New System.Drawing.Point(51, 46)
        Me.btnSikyuuSikakuSinsa.Name = "btnSikyuuSikakuSinsa"
        Me.btnSikyuuSikakuSinsa.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuSikakuSinsa.TabIndex = 0
        Me.btnSikyuuSikakuSinsa.Text = "支給資格審査"
        Me.btnSikyuuSikakuSinsa.UseVisualStyleBackColor = True
        '
        'lblSchoolName
        '
        Me.lblSchoolName.AutoSize = True
        Me.lblSchoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSchoolName.Location = New System.Drawing.Point(52, 128)
        Me.lblSchoolName.Name = "lblSchoolName"
        Me.lblSchoolName.Size = New System.Drawing.Size(273, 19)
        Me.lblSchoolName.TabIndex = 9
        Me.lblSchoolName.Text = "学校名 : ○○支援高等学校"
        '
        'btnBackSearch
        '
        Me.btnBackSearch.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnBackSearch.Location = New System.Drawing.Point(830, 33)
        Me.btnBackSearch.Name = "btnBackSearch"
        Me.btnBackSearch.Size = New System.Drawing.Size(115, 35)
        Me.btnBackSearch.TabIndex = 2
        Me.btnBackSearch.Text = "学校検索に戻る"
        Me.btnBackSearch.UseVisualStyleBackColor = True
        '
        'lblSystemTitle
        '
        Me.lblSystemTitle.AutoSize = True
        Me.lblSystemTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSystemTitle.Location = New System.Drawing.Point(29, 28)
        Me.lblSystemTitle.Name = "lblSystemTitle"
        Me.lblSystemTitle.Size = New System.Drawing.Size(758, 29)
        Me.lblSystemTitle.TabIndex = 8
        Me.lblSystemTitle.Text = "高等学校等就学支援金事務処理システム(都道府県用)"
        '
        'lblShoriNenndo
        '
        Me.lblShoriNenndo.AutoSize = True
        Me.lblShoriNenndo.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShoriNenndo.Location = New System.Drawing.Point(52, 100)
        Me.lblShoriNenndo.Name = "lblShoriNenndo"
        Me.lblShoriNenndo.Size = New System.Drawing.Size(274, 19)
        Me.lblShoriNenndo.TabIndex = 12
        Me.lblShoriNenndo.Text = "処理対象年度 : 平成26年度"
        '
        'lblTDFKName
        '
        Me.lblTDFKName.AutoSize = True
        Me.lblTDFKName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTDFKName.Location = New System.Drawing.Point(52, 72)
        Me.lblTDFKName.Name = "lblTDFKName"
        Me.lblTDFKName.Size = New System.Drawing.Size(126, 19)
        Me.lblTDFKName.TabIndex = 13
        Me.lblTDFKName.Text = "都道府県 : "
        '
        'btnSinseiSinsaJyokyoKakunin
        '
        Me.btnSinseiSinsaJyokyoKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSinseiSinsaJyokyoKakunin.Location = New System.Drawing.Point(50, 180)
        Me.btnSinseiSinsaJyokyoKakunin.Name = "btnSinseiSinsaJyokyoKakunin"
        Me.btnSinseiSinsaJyokyoKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnSinseiSinsaJyokyoKakunin.TabIndex = 4
        Me.btnSinseiSinsaJyokyoKakunin.Text = "申請・審査状況確認"
        Me.btnSinseiSinsaJyokyoKakunin.UseVisualStyleBackColor = True
        '
        'frmCMCM020001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.lblTDFKName)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.lblSchoolName)
        Me.Controls.Add(Me.btnBackSearch)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.lblShoriNenndo)
        Me.Name = "frmCMCM020001"
        Me.tbcKensaskuShori.ResumeLayout(False)
        Me.tbcMain.ResumeLayout(False)
        Me.tbcSinsaShori.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbcKensaskuShori As System.Windows.Forms.TabPage
    Friend WithEvents btnJyukyuuJouhouKensaku As System.Windows.Forms.Button
    Friend WithEvents btnSinsaSikyuuJyoukyouKensaku As System.Windows.Forms.Button
    Friend WithEvents btnSikyuuTaishoushaKensaku As System.Windows.Forms.Button
    Friend WithEvents btnSikyuuJissekiSanshoukai As System.Windows.Forms.Button
    Friend WithEvents btnShuunyuuJyoukyouSinsa As System.Windows.Forms.Button
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tbcSinsaShori As System.Windows.Forms.TabPage
    Friend WithEvents btnSikyuuSaikaiTouroku As System.Windows.Forms.Button
    Friend WithEvents btnShikakuShoumetuTouroku As System.Windows.Forms.Button
    Friend WithEvents btnSikyuusinsatanni As System.Windows.Forms.Button
    Friend WithEvents btnJissekiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnSikyuuTeisiTouroku As System.Windows.Forms.Button
    Friend WithEvents btnSikyuuJouhyouHenkouTouroku As System.Windows.Forms.Button
    Friend WithEvents btnSikyuuSikakuSinsa As System.Windows.Forms.Button
    Friend WithEvents lblSchoolName As System.Windows.Forms.Label
    Friend WithEvents btnBackSearch As System.Windows.Forms.Button
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblShoriNenndo As System.Windows.Forms.Label
    Friend WithEvents lblTDFKName As System.Windows.Forms.Label
    Friend WithEvents btnHenkouKouhusinseikakunin As System.Windows.Forms.Button
    Friend WithEvents btnKouhusinseikakunin As System.Windows.Forms.Button
    Friend WithEvents btnShikakuShoumetuTorikeshiTouroku As System.Windows.Forms.Button
    Friend WithEvents btnSinseiSinsaJyokyoKakunin As System.Windows.Forms.Button
End Class
