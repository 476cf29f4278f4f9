<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCMCM010001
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
        Me.lblShcoolName = New System.Windows.Forms.Label()
        Me.btnBackSearch = New System.Windows.Forms.Button()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.lblShoriNenndo = New System.Windows.Forms.Label()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.tbcShinseiShori = New System.Windows.Forms.TabPage()
        Me.btnSikyuuJissekiKakuteiTuutiKakunin = New System.Windows.Forms.Button()
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin = New System.Windows.Forms.Button()
        Me.btnJissekiHoukoku = New System.Windows.Forms.Button()
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei = New System.Windows.Forms.Button()
        Me.btnHennkouKouhuKetteiTuutiKakunin = New System.Windows.Forms.Button()
        Me.btnKouhuKetteiTuutiKakunin = New System.Windows.Forms.Button()
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin = New System.Windows.Forms.Button()
        Me.btnSikakuNinteiTuutiKakuninTannisei = New System.Windows.Forms.Button()
        Me.btnSikakuNinteiTuutiKakunin = New System.Windows.Forms.Button()
        Me.btnJyukyuushaJouhouHenkouSinsei = New System.Windows.Forms.Button()
        Me.btnHenkouKouhuSinsei = New System.Windows.Forms.Button()
        Me.btnKouhuSinsei = New System.Windows.Forms.Button()
        Me.btnShuunyuuJyoukyouMouside = New System.Windows.Forms.Button()
        Me.btnJyukyuuSikakuSinseiTannisei = New System.Windows.Forms.Button()
        Me.btnJyukyuuSikakuSinsei = New System.Windows.Forms.Button()
        Me.tbcKennsakuShori = New System.Windows.Forms.TabPage()
        Me.btnJyukyuushaJouhouKensaku = New System.Windows.Forms.Button()
        Me.btnShikyuuJissekiShoukai = New System.Windows.Forms.Button()
        Me.btnSinseiSinsaJyokyoKakunin = New System.Windows.Forms.Button()
        Me.tbcMain.SuspendLayout()
        Me.tbcShinseiShori.SuspendLayout()
        Me.tbcKennsakuShori.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblShcoolName
        '
        Me.lblShcoolName.AutoSize = True
        Me.lblShcoolName.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShcoolName.Location = New System.Drawing.Point(57, 121)
        Me.lblShcoolName.Name = "lblShcoolName"
        Me.lblShcoolName.Size = New System.Drawing.Size(261, 19)
        Me.lblShcoolName.TabIndex = 9
        Me.lblShcoolName.Text = "学校名：○○支援高等学校"
        '
        'btnBackSearch
        '
        Me.btnBackSearch.Location = New System.Drawing.Point(830, 34)
        Me.btnBackSearch.Name = "btnBackSearch"
        Me.btnBackSearch.Size = New System.Drawing.Size(115, 35)
        Me.btnBackSearch.TabIndex = 0
        Me.btnBackSearch.Text = "学校検索に戻る"
        Me.btnBackSearch.UseVisualStyleBackColor = True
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
        'lblShoriNenndo
        '
        Me.lblShoriNenndo.AutoSize = True
        Me.lblShoriNenndo.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblShoriNenndo.Location = New System.Drawing.Point(57, 87)
        Me.lblShoriNenndo.Name = "lblShoriNenndo"
        Me.lblShoriNenndo.Size = New System.Drawing.Size(240, 19)
        Me.lblShoriNenndo.TabIndex = 12
        Me.lblShoriNenndo.Text = "処理年度：平成○○年度"
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tbcShinseiShori)
        Me.tbcMain.Controls.Add(Me.tbcKennsakuShori)
        Me.tbcMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbcMain.Location = New System.Drawing.Point(31, 160)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(918, 520)
        Me.tbcMain.TabIndex = 1
        Me.tbcMain.Tag = ""
        '
        'tbcShinseiShori
        '
        Me.tbcShinseiShori.BackColor = System.Drawing.Color.Transparent
        Me.tbcShinseiShori.Controls.Add(Me.btnSikyuuJissekiKakuteiTuutiKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnJyukyuushaJyouhouHenkouTuutiKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnJissekiHoukoku)
        Me.tbcShinseiShori.Controls.Add(Me.btnJyukyuushaJyouhouHenkouSinseiTannisei)
        Me.tbcShinseiShori.Controls.Add(Me.btnHennkouKouhuKetteiTuutiKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnKouhuKetteiTuutiKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnSikakuNinteiTuutiKakuninTannisei)
        Me.tbcShinseiShori.Controls.Add(Me.btnSikakuNinteiTuutiKakunin)
        Me.tbcShinseiShori.Controls.Add(Me.btnJyukyuushaJouhouHenkouSinsei)
        Me.tbcShinseiShori.Controls.Add(Me.btnHenkouKouhuSinsei)
        Me.tbcShinseiShori.Controls.Add(Me.btnKouhuSinsei)
        Me.tbcShinseiShori.Controls.Add(Me.btnShuunyuuJyoukyouMouside)
        Me.tbcShinseiShori.Controls.Add(Me.btnJyukyuuSikakuSinseiTannisei)
        Me.tbcShinseiShori.Controls.Add(Me.btnJyukyuuSikakuSinsei)
        Me.tbcShinseiShori.Location = New System.Drawing.Point(4, 23)
        Me.tbcShinseiShori.Name = "tbcShinseiShori"
        Me.tbcShinseiShori.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcShinseiShori.Size = New System.Drawing.Size(910, 493)
        Me.tbcShinseiShori.TabIndex = 0
        Me.tbcShinseiShori.Text = "申請処理"
        '
        'btnSikyuuJissekiKakuteiTuutiKakunin
        '
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.Location = New System.Drawing.Point(317, 419)
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.Name = "btnSikyuuJissekiKakuteiTuutiKakunin"
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.TabIndex = 13
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.Text = "支給実績確定通知確認"
        Me.btnSikyuuJissekiKakuteiTuutiKakunin.UseVisualStyleBackColor = True
        '
        'btnJyukyuushaJyouhouHenkouTuutiKakunin
        '
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.Location = New System.Drawing.Point(585, 356)
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.Name = "btnJyukyuushaJyouhouHenkouTuutiKakunin"
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.TabIndex = 14
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.Text = "受給者情報変更通知確認"
        Me.btnJyukyuushaJyouhouHenkouTuutiKakunin.UseVisualStyleBackColor = True
        '
        'btnJissekiHoukoku
        '
        Me.btnJissekiHoukoku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJissekiHoukoku.Location = New System.Drawing.Point(49, 419)
        Me.btnJissekiHoukoku.Name = "btnJissekiHoukoku"
        Me.btnJissekiHoukoku.Size = New System.Drawing.Size(180, 35)
        Me.btnJissekiHoukoku.TabIndex = 12
        Me.btnJissekiHoukoku.Text = "実績報告"
        Me.btnJissekiHoukoku.UseVisualStyleBackColor = True
        '
        'btnJyukyuushaJyouhouHenkouSinseiTannisei
        '
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.Location = New System.Drawing.Point(317, 356)
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.Name = "btnJyukyuushaJyouhouHenkouSinseiTannisei"
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.TabIndex = 11
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.Text = "受給者情報変更申請(単位制)"
        Me.btnJyukyuushaJyouhouHenkouSinseiTannisei.UseVisualStyleBackColor = True
        '
        'btnHennkouKouhuKetteiTuutiKakunin
        '
        Me.btnHennkouKouhuKetteiTuutiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHennkouKouhuKetteiTuutiKakunin.Location = New System.Drawing.Point(317, 293)
        Me.btnHennkouKouhuKetteiTuutiKakunin.Name = "btnHennkouKouhuKetteiTuutiKakunin"
        Me.btnHennkouKouhuKetteiTuutiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnHennkouKouhuKetteiTuutiKakunin.TabIndex = 9
        Me.btnHennkouKouhuKetteiTuutiKakunin.Text = "変更交付決定通知確認"
        Me.btnHennkouKouhuKetteiTuutiKakunin.UseVisualStyleBackColor = True
        '
        'btnKouhuKetteiTuutiKakunin
        '
        Me.btnKouhuKetteiTuutiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKouhuKetteiTuutiKakunin.Location = New System.Drawing.Point(317, 230)
        Me.btnKouhuKetteiTuutiKakunin.Name = "btnKouhuKetteiTuutiKakunin"
        Me.btnKouhuKetteiTuutiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnKouhuKetteiTuutiKakunin.TabIndex = 7
        Me.btnKouhuKetteiTuutiKakunin.Text = "交付決定通知確認"
        Me.btnKouhuKetteiTuutiKakunin.UseVisualStyleBackColor = True
        '
        'btnShuunyuuJyoukyouSinnsaKekkaKakunin
        '
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.Location = New System.Drawing.Point(317, 167)
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.Name = "btnShuunyuuJyoukyouSinnsaKekkaKakunin"
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.TabIndex = 5
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.Text = "収入状況審査結果確認"
        Me.btnShuunyuuJyoukyouSinnsaKekkaKakunin.UseVisualStyleBackColor = True
        '
        'btnSikakuNinteiTuutiKakuninTannisei
        '
        Me.btnSikakuNinteiTuutiKakuninTannisei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikakuNinteiTuutiKakuninTannisei.Location = New System.Drawing.Point(317, 104)
        Me.btnSikakuNinteiTuutiKakuninTannisei.Name = "btnSikakuNinteiTuutiKakuninTannisei"
        Me.btnSikakuNinteiTuutiKakuninTannisei.Size = New System.Drawing.Size(180, 35)
        Me.btnSikakuNinteiTuutiKakuninTannisei.TabIndex = 3
        Me.btnSikakuNinteiTuutiKakuninTannisei.Text = "資格認定通知確認(単位制)"
        Me.btnSikakuNinteiTuutiKakuninTannisei.UseVisualStyleBackColor = True
        '
        'btnSikakuNinteiTuutiKakunin
        '
        Me.btnSikakuNinteiTuutiKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSikakuNinteiTuutiKakunin.Location = New System.Drawing.Point(317, 41)
        Me.btnSikakuNinteiTuutiKakunin.Name = "btnSikakuNinteiTuutiKakunin"
        Me.btnSikakuNinteiTuutiKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnSikakuNinteiTuutiKakunin.TabIndex = 1
        Me.btnSikakuNinteiTuutiKakunin.Text = "資格認定通知確認"
        Me.btnSikakuNinteiTuutiKakunin.UseVisualStyleBackColor = True
        '
        'btnJyukyuushaJouhouHenkouSinsei
        '
        Me.btnJyukyuushaJouhouHenkouSinsei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuushaJouhouHenkouSinsei.Location = New System.Drawing.Point(49, 356)
        Me.btnJyukyuushaJouhouHenkouSinsei.Name = "btnJyukyuushaJouhouHenkouSinsei"
        Me.btnJyukyuushaJouhouHenkouSinsei.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuushaJouhouHenkouSinsei.TabIndex = 10
        Me.btnJyukyuushaJouhouHenkouSinsei.Text = "受給者情報変更申請"
        Me.btnJyukyuushaJouhouHenkouSinsei.UseVisualStyleBackColor = True
        '
        'btnHenkouKouhuSinsei
        '
        Me.btnHenkouKouhuSinsei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHenkouKouhuSinsei.Location = New System.Drawing.Point(49, 293)
        Me.btnHenkouKouhuSinsei.Name = "btnHenkouKouhuSinsei"
        Me.btnHenkouKouhuSinsei.Size = New System.Drawing.Size(180, 35)
        Me.btnHenkouKouhuSinsei.TabIndex = 8
        Me.btnHenkouKouhuSinsei.Text = "変更交付申請"
        Me.btnHenkouKouhuSinsei.UseVisualStyleBackColor = True
        '
        'btnKouhuSinsei
        '
        Me.btnKouhuSinsei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnKouhuSinsei.Location = New System.Drawing.Point(49, 230)
        Me.btnKouhuSinsei.Name = "btnKouhuSinsei"
        Me.btnKouhuSinsei.Size = New System.Drawing.Size(180, 35)
        Me.btnKouhuSinsei.TabIndex = 6
        Me.btnKouhuSinsei.Text = "交付申請"
        Me.btnKouhuSinsei.UseVisualStyleBackColor = True
        '
        'btnShuunyuuJyoukyouMouside
        '
        Me.btnShuunyuuJyoukyouMouside.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShuunyuuJyoukyouMouside.Location = New System.Drawing.Point(49, 167)
        Me.btnShuunyuuJyoukyouMouside.Name = "btnShuunyuuJyoukyouMouside"
        Me.btnShuunyuuJyoukyouMouside.Size = New System.Drawing.Size(180, 35)
        Me.btnShuunyuuJyoukyouMouside.TabIndex = 4
        Me.btnShuunyuuJyoukyouMouside.Text = "収入状況届出"
        Me.btnShuunyuuJyoukyouMouside.UseVisualStyleBackColor = True
        '
        'btnJyukyuuSikakuSinseiTannisei
        '
        Me.btnJyukyuuSikakuSinseiTannisei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuuSikakuSinseiTannisei.Location = New System.Drawing.Point(49, 104)
        Me.btnJyukyuuSikakuSinseiTannisei.Name = "btnJyukyuuSikakuSinseiTannisei"
        Me.btnJyukyuuSikakuSinseiTannisei.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuuSikakuSinseiTannisei.TabIndex = 2
        Me.btnJyukyuuSikakuSinseiTannisei.Text = "受給資格申請(単位制)"
        Me.btnJyukyuuSikakuSinseiTannisei.UseVisualStyleBackColor = True
        '
        'btnJyukyuuSikakuSinsei
        '
        Me.btnJyukyuuSikakuSinsei.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuuSikakuSinsei.Location = New System.Drawing.Point(49, 41)
        Me.btnJyukyuuSikakuSinsei.Name = "btnJyukyuuSikakuSinsei"
        Me.btnJyukyuuSikakuSinsei.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuuSikakuSinsei.TabIndex = 0
        Me.btnJyukyuuSikakuSinsei.Text = "受給資格申請"
        Me.btnJyukyuuSikakuSinsei.UseVisualStyleBackColor = True
        '
        'tbcKennsakuShori
        '
        Me.tbcKennsakuShori.BackColor = System.Drawing.Color.Transparent
        Me.tbcKennsakuShori.Controls.Add(Me.btnSinseiSinsaJyokyoKakunin)
        Me.tbcKennsakuShori.Controls.Add(Me.btnJyukyuushaJouhouKensaku)
        Me.tbcKennsakuShori.Controls.Add(Me.btnShikyuuJissekiShoukai)
        Me.tbcKennsakuShori.Location = New System.Drawing.Point(4, 23)
        Me.tbcKennsakuShori.Name = "tbcKennsakuShori"
        Me.tbcKennsakuShori.Padding = New System.Windows.Forms.Padding(3)
        Me.tbcKennsakuShori.Size = New System.Drawing.Size(910, 493)
        Me.tbcKennsakuShori.TabIndex = 3
        Me.tbcKennsakuShori.Text = "検索処理"
        '
        'btnJyukyuushaJouhouKensaku
        '
        Me.btnJyukyuushaJouhouKensaku.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJyukyuushaJouhouKensaku.Location = New System.Drawing.Point(49, 104)
        Me.btnJyukyuushaJouhouKensaku.Name = "btnJyukyuushaJouhouKensaku"
        Me.btnJyukyuushaJouhouKensaku.Size = New System.Drawing.Size(180, 35)
        Me.btnJyukyuushaJouhouKensaku.TabIndex = 1
        Me.btnJyukyuushaJouhouKensaku.Text = "受給者台帳検索"
        Me.btnJyukyuushaJouhouKensaku.UseVisualStyleBackColor = True
        '
        'btnShikyuuJissekiShoukai
        '
        Me.btnShikyuuJissekiShoukai.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnShikyuuJissekiShoukai.Location = New System.Drawing.Point(49, 41)
        Me.btnShikyuuJissekiShoukai.Name = "btnShikyuuJissekiShoukai"
        Me.btnShikyuuJissekiShoukai.Size = New System.Drawing.Size(180, 35)
        Me.btnShikyuuJissekiShoukai.TabIndex = 0
        Me.btnShikyuuJissekiShoukai.Text = "受給実績照会"
        Me.btnShikyuuJissekiShoukai.UseVisualStyleBackColor = True
        '
        'btnSinseiSinsaJyokyoKakunin
        '
        Me.btnSinseiSinsaJyokyoKakunin.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSinseiSinsaJyokyoKakunin.Location = New System.Drawing.Point(49, 166)
        Me.btnSinseiSinsaJyokyoKakunin.Name = "btnSinseiSinsaJyokyoKakunin"
        Me.btnSinseiSinsaJyokyoKakunin.Size = New System.Drawing.Size(180, 35)
        Me.btnSinseiSinsaJyokyoKakunin.TabIndex = 2
        Me.btnSinseiSinsaJyokyoKakunin.Text = "申請・審査状況確認"
        Me.btnSinseiSinsaJyokyoKakunin.UseVisualStyleBackColor = True
        '
        'frmCMCM010001
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.lblShcoolName)
        Me.Controls.Add(Me.btnBackSearch)
        Me.Controls.Add(Me.lblSystemTitle)
        Me.Controls.Add(Me.lblShoriNenndo)
        Me.Name = "frmCMCM010001"
        Me.tbcMain.ResumeLayout(False)
        Me.tbcShinseiShori.ResumeLayout(False)
        Me.tbcKennsakuShori.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblShcoolName As System.Windows.Forms.Label
    Friend WithEvents btnBackSearch As System.Windows.Forms.Button
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents lblShoriNenndo As System.Windows.Forms.Label
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tbcShinseiShori As System.Windows.Forms.TabPage
    Friend WithEvents btnSikyuuJissekiKakuteiTuutiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnJyukyuushaJyouhouHenkouTuutiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnJissekiHoukoku As System.Windows.Forms.Button
    Friend WithEvents btnJyukyuushaJyouhouHenkouSinseiTannisei As System.Windows.Forms.Button
    Friend WithEvents btnHennkouKouhuKetteiTuutiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnKouhuKetteiTuutiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnShuunyuuJyoukyouSinnsaKekkaKakunin As System.Windows.Forms.Button
    Friend WithEvents btnSikakuNinteiTuutiKakuninTannisei As System.Windows.Forms.Button
    Friend WithEvents btnSikakuNinteiTuutiKakunin As System.Windows.Forms.Button
    Friend WithEvents btnJyukyuushaJouhouHenkouSinsei As System.Windows.Forms.Button
    Friend WithEvents btnHenkouKouhuSinsei As System.Windows.Forms.Button
    Friend WithEvents btnKouhuSinsei As System.Windows.Forms.Button
    Friend WithEvents btnShuunyuuJyoukyouMouside As System.Windows.Forms.Button
    Friend WithEvents btnJyukyuuSikakuSinseiTannisei As System.Windows.Forms.Button
    Friend WithEvents btnJyukyuuSikakuSinsei As System.Windows.Forms.Button
    Friend WithEvents tbcKennsakuShori As System.Windows.Forms.TabPage
    Friend WithEvents btnJyukyuushaJouhouKensaku As System.Windows.Forms.Button
    Friend WithEvents btnShikyuuJissekiShoukai As System.Windows.Forms.Button
    Friend WithEvents btnSinseiSinsaJyokyoKakunin As System.Windows.Forms.Button

End Class
