''' <summary>
''' Acts as the menu screen from which the other screens are opened, and fills its header labels
''' from shared values held in clsDefine. On load it runs subInit, which logs its start and end,
''' calls clsCommon.sysInitialize on this form, and sets the title, tab colours, year label and
''' school label; the load handler then sets the prefecture label. Each menu button follows the same
''' pattern: it creates a new instance of one target form, attaches it to the same MDI parent as
''' this menu, and shows it modelessly, so the menu stays usable. Errors in a button handler are
''' reported in a message box captioned with FRM_NAME, and the cursor is reset to the default
''' whether or not the form opened.
''' </summary>
Public Class frmCMCM020001

    ''' <summary>
    ''' Form identifier written as the first bracketed tag of every trace log line from this form,
    ''' so log entries can be picked out per screen.
    ''' </summary>
    Private Const FRM_ID As String = "frmCMCM020001"
    ''' <summary>
    ''' Screen name used as the second bracketed tag in trace logs and as the caption of every error
    ''' message box shown here.
    ''' </summary>
    Private Const FRM_NAME As String = "メインメニュー画面"

    Private Sub frmCMCM020001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' subInit runs first because it calls the common initialisation, and the prefecture label
        ' is filled afterwards from the same shared clsDefine values. subInit shows and absorbs
        ' its own errors, so this catch only sees failures after it returns, and it passes them
        ' upward instead of showing them.
        Try
            '初期処理
            Call subInit()

            ' 都道府県名の設定
            lblTDFKName.Text = "都道府県名：" + clsDefine._strTDFKName

        Catch ex As Exception
            Throw ex
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Closes the menu itself rather than opening another screen. The two trace entries surround
    ''' the close, so the end entry is written only after Close returns.
    ''' </summary>
    Private Sub btnBackSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackSearch.Click

        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]" + "btnBackSearch_Click：開始", Nothing)
        Me.Close()
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]" + "btnBackSearch_Click：終了", Nothing)

    End Sub

    ''' <summary>
    ''' 支給資格審査ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSikyuuSikakuSinsa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuSikakuSinsa.Click
        ' A new form instance is created on every click, so pressing the button twice opens two
        ' independent copies of frmPRRA010001. Setting MdiParent to this menu's own MdiParent
        ' makes the new form a sibling child window in the same container. If the menu has no MDI
        ' parent, the value is Nothing and the new form opens as an ordinary top-level window.
        ' Show is modeless, so control returns here at once and the menu stays active.
        Try
            Dim frmPRRA010001 = New frmPRRA010001
            frmPRRA010001.MdiParent = Me.MdiParent
            frmPRRA010001.Show()

        Catch ex As Exception
            ' Any failure while constructing or showing the target form is shown here with the
            ' exception text and the screen name as caption, and the menu stays open. The Finally
            ' block then restores the default cursor in both the success and the failure case.
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 支給資格審査(単位制)ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSikyuusinsatanni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuusinsatanni.Click
        ' Same create, attach and show pattern as the handler above, this time for frmPRRA020001;
        ' each click makes a new instance.
        Try
            Dim frmPRRA020001 = New frmPRRA020001
            frmPRRA020001.MdiParent = Me.MdiParent
            frmPRRA020001.Show()

        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 収入状況審査ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnShuunyuuJyoukyouSinsa_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShuunyuuJyoukyouSinsa.Click
        Try
            Dim frmPRPD010001 = New frmPRPD010001
            frmPRPD010001.MdiParent = Me.MdiParent
            frmPRPD010001.Show()

        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 交付申請確認ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnKouhusinseikakunin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnKouhusinseikakunin.Click
        ' Only the target class differs from the handlers above; the error box and cursor reset
        ' behave the same way.
        Try
            Dim frmPRGD010001 = New frmPRGD010001
            frmPRGD010001.MdiParent = Me.MdiParent
            frmPRGD010001.Show()

        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 変更交付申請確認ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHenkouKouhusinseikakunin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHenkouKouhusinseikakunin.Click
        Try
            Dim frmPRGD020001 = New frmPRGD020001
            frmPRGD020001.MdiParent = Me.MdiParent
            frmPRGD020001.Show()

        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 支給情報変更登録ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSikyuuJouhyouHenkouTouroku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuJouhyouHenkouTouroku.Click
        Try
            Dim frmPRMD040001 = New frmPRMD040001
            frmPRMD040001.MdiParent = Me.MdiParent
            frmPRMD040001.Show()

        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 資格消滅登録ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnShikakuShoumetuTouroku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShikakuShoumetuTouroku.Click
        Try
            Dim frmPRMD010001 = New frmPRMD010001
            frmPRMD010001.MdiParent = Me.MdiParent
            frmPRMD010001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 資格消滅取消登録ボタンクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnShikakuShoumetuTorikeshiTouroku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShikakuShoumetuTorikeshiTouroku.Click
        Try
            Dim frmPRMD050001 = New frmPRMD050001
            frmPRMD050001.MdiParent = Me.MdiParent
            frmPRMD050001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The handlers from here down repeat the same create, attach and show sequence and write no
    ''' log entries. A new menu entry can copy any one of them and change only the form class.
    ''' </summary>
    Private Sub btnSikyuuTeisiTouroku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuTeisiTouroku.Click
        Try
            Dim frmPRMD020001 = New frmPRMD020001
            frmPRMD020001.MdiParent = Me.MdiParent
            frmPRMD020001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnSikyuuSaikaiTouroku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuSaikaiTouroku.Click
        Try
            Dim frmPRMD030001 = New frmPRMD030001
            frmPRMD030001.MdiParent = Me.MdiParent
            frmPRMD030001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnJissekiKakunin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnJissekiKakunin.Click
        Try
            Dim frmPRPR010001 = New frmPRPR010001
            frmPRPR010001.MdiParent = Me.MdiParent
            frmPRPR010001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, with frmPRSS010001 attached to the menu's MDI parent before Show so it opens
    ''' inside the shared container.
    ''' </summary>
    Private Sub btnSikyuuJissekiSanshoukai_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuJissekiSanshoukai.Click
        Try
            Dim frmPRSS010001 = New frmPRSS010001

            frmPRSS010001.MdiParent = Me.MdiParent
            frmPRSS010001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnSinsaSikyuuJyoukyouKensaku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSinsaSikyuuJyoukyouKensaku.Click
        Try
            Dim frmPRSS040001 = New frmPRSS040001
            frmPRSS040001.MdiParent = Me.MdiParent
            frmPRSS040001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub


    Private Sub btnSikyuuTaishoushaKensaku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSikyuuTaishoushaKensaku.Click
        Try
            Dim frmPRSS020001 = New frmPRSS020001
            frmPRSS020001.MdiParent = Me.MdiParent
            frmPRSS020001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnJyukyuuJouhouKensaku_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnJyukyuuJouhouKensaku.Click
        Try
            Dim frmPRSS060001 = New frmPRSS060001
            frmPRSS060001.MdiParent = Me.MdiParent
            frmPRSS060001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the other menu buttons; if the target form fails to open, only
    ''' this screen's name appears in the error caption, not the target's.
    ''' </summary>
    Private Sub btnSinseiSinsaJyokyoKakunin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSinseiSinsaJyokyoKakunin.Click
        Try
            Dim frmPRSS080001 = New frmPRSS080001
            frmPRSS080001.MdiParent = Me.MdiParent
            frmPRSS080001.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            '共通：マウスカーソルの制御（標準カーソル）
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subInit()

        ' Errors anywhere in initialisation are caught below and shown to the user, so the form
        ' still loads, keeping whichever labels were set before the failure.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]" + "subInit：開始", Nothing)

            ' The shared initialisation receives this form and runs before the assignments below,
            ' so the title, colours and labels set in this method are applied after it returns.
            clsCommon.sysInitialize(Me)

            ' The title is built in two steps: first the configured system name from clsDefine,
            ' then a fixed suffix appended to it, so a configured name "X" is shown as "X（都道府県用）".
            Me.lblSystemTitle.Text = clsDefine._strConfSystemName
            Me.lblSystemTitle.Text = Me.lblSystemTitle.Text + "（都道府県用）"

            ' All three tab controls get the same RGB colour (255, 255, 238); they should be
            ' changed together to keep the menu looking uniform.
            tbcMain.BackColor = Color.FromArgb(255, 255, 238)
            tbcKensaskuShori.BackColor = Color.FromArgb(255, 255, 238)
            tbcSinsaShori.BackColor = Color.FromArgb(255, 255, 238)

            ' The processing year and school name are read from clsDefine as ready-made strings
            ' and only get a caption prefix here, with no formatting or checks.
            lblShoriNenndo.Text = "処理対象年度：" + clsDefine._strShoriNendo
            lblSchoolName.Text = "学校名称：" + clsDefine._strSchoolName
        Catch ex As Exception
            ' Unlike the Load handler, this catch shows the error and carries on instead of
            ' rethrowing, so an initialisation failure does not stop the menu from appearing.
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Placed in Finally so the end trace entry is written even when initialisation fails,
            ' which gives every start entry in the log a matching end entry.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" + FRM_ID + "][" + FRM_NAME + "]" + "subInit：終了", Nothing)

        End Try


    End Sub

End Class
