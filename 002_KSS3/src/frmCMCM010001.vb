''' <summary>
''' Main menu. Every screen it opens becomes a sibling in the menu's own MDI container, and no
''' reference to it is kept. Closing the menu therefore leaves those screens open, and the menu
''' cannot find or reuse them.
''' </summary>
Public Class frmCMCM010001


#Region "共通定数定義"
    'フォームID
    Const FRM_ID As String = "frmCMCM010001"
    ''' <summary>
    ''' FRM_ID and FRM_NAME prefix every trace line from this form, so changing them changes how
    ''' this form's log lines read.
    ''' </summary>
    Const FRM_NAME As String = "メインメニュー画面"
#End Region

#Region "Form Load"
    ''' <summary>
    ''' Runs once, when the menu is first loaded and before it is shown; all screen setup is
    ''' delegated to subInit, so a change to what the menu shows at start belongs there rather than
    ''' here.
    ''' </summary>
    Private Sub frmCMCM010001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the start trace write throws, subInit is skipped and control goes straight to the
        ' Finally, which still writes the end line, so the menu opens with its designer texts and
        ' without the common initialization.
        Try
            ' Start and end trace lines bracket each handler; the end line sits in Finally, so it
            ' is written even when subInit fails.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMCM010001_Load：開始", Nothing)
            ' subInit catches its own exceptions, so a failure there does not reach this Catch.
            ' The form still shows, with whatever labels were set before the failure.
            subInit()
        Catch ex As Exception
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]frmCMCM010001_Load：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the screen-opening handlers below, this one has no Try block, does not reset the
    ''' cursor and shows no error box, so an exception here leaves the handler unhandled.
    ''' </summary>
    Private Sub btnBackSearch_Click(sender As Object, e As EventArgs) Handles btnBackSearch.Click
        ' If this trace write throws, Close is never reached and the menu stays open.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnBackSearch_Click：開始", Nothing)

        ' Going back works only by closing this form; no search screen is opened here. Close does
        ' not leave the handler, so the end trace line below still runs.
        Me.Close()

        ' The end line is built only from the two constants and a literal, so it reads nothing
        ' from the form after Close has run.
        clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnBackSearch_Click：終了", Nothing)
    End Sub

    ''' <summary>
    ''' Eighteen handlers open screens this way: write a start trace, create the screen, give it
    ''' this menu's MdiParent, show it, and on any exception log the full detail and show the
    ''' message; then reset the cursor and write an end trace.
    ''' </summary>
    Private Sub btnJyukyuuSikakuSinsei_Click(sender As Object, e As EventArgs) Handles btnJyukyuuSikakuSinsei.Click
        Try
            ' With the constants above, this line reads
            ' "[frmCMCM010001][メインメニュー画面]btnJyukyuuSikakuSinsei_Click：開始". The handler name in the
            ' text is a literal, so renaming the handler leaves the log text unchanged unless the
            ' string is edited too.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinsei_Click：開始", Nothing)

            ' A new instance is made on every click, so pressing the button twice opens two copies
            ' of the screen.
            Dim frmObj As New frmSCRA010001

            ' The new screen joins the same MDI container as this menu, as a sibling rather than a
            ' child of the menu. If this menu has no MdiParent, the value is Nothing and the
            ' screen opens as a separate top-level window.
            frmObj.MdiParent = Me.MdiParent
            ' Show is modeless, so the handler returns at once and the menu stays usable.
            frmObj.Show()
        Catch ex As Exception
            ' ex.ToString adds the exception type, inner exceptions and stack trace to the
            ' message, so the log keeps the detail while the user sees only ex.Message. It is
            ' written at the trace level, like the start and end lines.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinsei_Click：" & ex.ToString(), Nothing)
            ' MessageBox.Show is modal, so the Finally below runs only after the user dismisses
            ' the box; the cursor reset and the end trace therefore come after that.
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs whether or not the screen opened, so the cursor returns to the default either
            ' way.
            Cursor.Current = Cursors.Default
            ' The end line is written last, after the cursor reset, so in the log it always
            ' follows any error line from the Catch.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinsei_Click：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmSCRA030001 with the same steps as the handler above; only the screen class and the
    ''' handler name inside the trace texts differ.
    ''' </summary>
    Private Sub btnJyukyuuSikakuSinseiTannisei_Click(sender As Object, e As EventArgs) Handles btnJyukyuuSikakuSinseiTannisei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinseiTannisei_Click：開始", Nothing)

            ' The unit-credit (単位制) variant opens as its own screen, not as a mode of the screen
            ' above.
            Dim frmObj As New frmSCRA030001

            ' Me.MdiParent, when set, is already an MDI container because this menu is its child,
            ' so the new screen can take it as its parent.
            frmObj.MdiParent = Me.MdiParent
            ' A failure anywhere from construction through Show lands in the Catch below, and the
            ' user sees one error box per click.
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinseiTannisei_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Show raises the new screen's Load before it returns, so this reset comes after any
            ' cursor change made there.
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuuSikakuSinseiTannisei_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and every one below follow the same four steps as btnJyukyuuSikakuSinsei_Click;
    ''' a change to that pattern belongs in all of them.
    ''' </summary>
    Private Sub btnShuunyuuJyoukyouMouside_Click(sender As Object, e As EventArgs) Handles btnShuunyuuJyoukyouMouside.Click
        ' Construction, parenting and Show all sit inside this Try, so a failure in the new
        ' screen's constructor is reported rather than left unhandled.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouMouside_Click：開始", Nothing)

            Dim frmObj As New frmSCRA050001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouMouside_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouMouside_Click：終了", Nothing)
        End Try
    End Sub

    Private Sub btnKouhuSinsei_Click(sender As Object, e As EventArgs) Handles btnKouhuSinsei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuSinsei_Click：開始", Nothing)

            Dim frmObj As New frmSCGD010001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            ' An exception here logs "[frmCMCM010001][メインメニュー画面]btnKouhuSinsei_Click：" followed by
            ' ex.ToString(); the error line has no 開始 or 終了 marker, which sets it apart from the
            ' trace lines around it.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuSinsei_Click：" & ex.ToString(), Nothing)
            ' The box title is FRM_NAME, the menu's own name, not the name of the screen that
            ' failed; which screen failed shows only in the log's handler name.
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuSinsei_Click：終了", Nothing)
        End Try
    End Sub
    Private Sub btnHenkouKouhuSinsei_Click(sender As Object, e As EventArgs) Handles btnHenkouKouhuSinsei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHenkouKouhuSinsei_Click：開始", Nothing)

            ' frmSCGD020001 is one of four SCGD screens this menu opens, with frmSCGD010001,
            ' frmSCGD030001 and frmSCGD040001.
            Dim frmObj As New frmSCGD020001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHenkouKouhuSinsei_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHenkouKouhuSinsei_Click：終了", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmSCMD010001; frmSCMD020001 is opened by the Tannisei-suffixed handler further down.
    ''' </summary>
    Private Sub btnJyukyuushaJouhouHenkouSinsei_Click(sender As Object, e As EventArgs) Handles btnJyukyuushaJouhouHenkouSinsei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouHenkouSinsei_Click：開始", Nothing)

            Dim frmObj As New frmSCMD010001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouHenkouSinsei_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouHenkouSinsei_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmSCPR010001, the first of the two SCPR screens; frmSCPR020001 is opened by
    ''' btnSikyuuJissekiKakuteiTuutiKakunin_Click.
    ''' </summary>
    Private Sub btnJissekiHoukoku_Click(sender As Object, e As EventArgs) Handles btnJissekiHoukoku.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJissekiHoukoku_Click：開始", Nothing)

            Dim frmObj As New frmSCPR010001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJissekiHoukoku_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJissekiHoukoku_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCRA020001, the next number after the screen opened by
    ''' btnJyukyuuSikakuSinsei_Click.
    ''' </summary>
    Private Sub btnSikakuNinteiTuutiKakunin_Click(sender As Object, e As EventArgs) Handles btnSikakuNinteiTuutiKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCRA020001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCRA040001; with frmSCRA030001 it forms the Tannisei-suffixed pair, matching
    ''' frmSCRA010001 and frmSCRA020001 without the suffix.
    ''' </summary>
    Private Sub btnSikakuNinteiTuutiKakuninTannisei_Click(sender As Object, e As EventArgs) Handles btnSikakuNinteiTuutiKakuninTannisei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakuninTannisei_Click：開始", Nothing)

            Dim frmObj As New frmSCRA040001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakuninTannisei_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikakuNinteiTuutiKakuninTannisei_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCRA060001, the number after frmSCRA050001 from btnShuunyuuJyoukyouMouside_Click;
    ''' these are the last of the six SCRA screens.
    ''' </summary>
    Private Sub btnShuunyuuJyoukyouSinnsaKekkaKakunin_Click(sender As Object, e As EventArgs) Handles btnShuunyuuJyoukyouSinnsaKekkaKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouSinnsaKekkaKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCRA060001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouSinnsaKekkaKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShuunyuuJyoukyouSinnsaKekkaKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' The cursor reset and end trace are the last statements; anything added after Show but inside
    ''' the Try is skipped whenever Show throws.
    ''' </summary>
    Private Sub btnKouhuKetteiTuutiKakunin_Click(sender As Object, e As EventArgs) Handles btnKouhuKetteiTuutiKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuKetteiTuutiKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCGD030001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuKetteiTuutiKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnKouhuKetteiTuutiKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Exceptions raised inside the opened screen after this handler returns, such as in its own
    ''' button clicks, are not caught here, because Show does not wait for the screen to close.
    ''' </summary>
    Private Sub btnHennkouKouhuKetteiTuutiKakunin_Click(sender As Object, e As EventArgs) Handles btnHennkouKouhuKetteiTuutiKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHennkouKouhuKetteiTuutiKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCGD040001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHennkouKouhuKetteiTuutiKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnHennkouKouhuKetteiTuutiKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' frmSCMD020001 sits between the SCMD010001 and SCMD030001 screens by number, though its
    ''' handler appears much later in the file.
    ''' </summary>
    Private Sub btnJyukyuushaJyouhouHenkouSinseiTannisei_Click(sender As Object, e As EventArgs) Handles btnJyukyuushaJyouhouHenkouSinseiTannisei.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouSinseiTannisei_Click：開始", Nothing)

            Dim frmObj As New frmSCMD020001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouSinseiTannisei_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouSinseiTannisei_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCPR020001, the second of the two SCPR screens; the first is opened by
    ''' btnJissekiHoukoku_Click.
    ''' </summary>
    Private Sub btnSikyuuJissekiKakuteiTuutiKakunin_Click(sender As Object, e As EventArgs) Handles btnSikyuuJissekiKakuteiTuutiKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikyuuJissekiKakuteiTuutiKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCPR020001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikyuuJissekiKakuteiTuutiKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSikyuuJissekiKakuteiTuutiKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCMD030001, the third of the three SCMD screens, after frmSCMD010001 and
    ''' frmSCMD020001.
    ''' </summary>
    Private Sub btnJyukyuushaJyouhouHenkouTuutiKakunin_Click(sender As Object, e As EventArgs) Handles btnJyukyuushaJyouhouHenkouTuutiKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouTuutiKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCMD030001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouTuutiKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJyouhouHenkouTuutiKakunin_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens frmSCSS020001; the handler for frmSCSS010001 follows this one, so the SCSS handlers
    ''' are not in numeric order.
    ''' </summary>
    Private Sub btnShikyuuJissekiShoukai_Click(sender As Object, e As EventArgs) Handles btnShikyuuJissekiShoukai.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShikyuuJissekiShoukai_Click：開始", Nothing)

            Dim frmObj As New frmSCSS020001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShikyuuJissekiShoukai_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnShikyuuJissekiShoukai_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' The Handles clause ties this method to the btnJyukyuushaJouhouKensaku field; if that button
    ''' is renamed or removed, this clause must change with it or the project will not compile.
    ''' </summary>
    Private Sub btnJyukyuushaJouhouKensaku_Click(sender As Object, e As EventArgs) Handles btnJyukyuushaJouhouKensaku.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouKensaku_Click：開始", Nothing)

            Dim frmObj As New frmSCSS010001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouKensaku_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnJyukyuushaJouhouKensaku_Click：終了", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' This is the last of the eighteen screen handlers; a new screen button with the same shape
    ''' gets the same logging, error box and cursor reset.
    ''' </summary>
    Private Sub btnSinseiSinsaJyokyoKakunin_Click(sender As Object, e As EventArgs) Handles btnSinseiSinsaJyokyoKakunin.Click
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSinseiSinsaJyokyoKakunin_Click：開始", Nothing)

            Dim frmObj As New frmSCSS030001

            frmObj.MdiParent = Me.MdiParent
            frmObj.Show()
        Catch ex As Exception
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSinseiSinsaJyokyoKakunin_Click：" & ex.ToString(), Nothing)
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]btnSinseiSinsaJyokyoKakunin_Click：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Common initialization runs first, then the designer placeholder labels are overwritten with
    ''' values held in clsDefine, which must already be set when this menu loads.
    ''' </summary>
    Private Sub subInit()
        ' sysInitialize(Me) runs before any label is set, so if it throws, none of the title, year
        ' or school texts are applied, and the Catch reports the error.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：開始", Nothing)

            '共通初期化
            clsCommon.sysInitialize(Me)

            '画面初期化
            lblSystemTitle.Text = clsDefine._strConfSystemName
            ' & treats Nothing as an empty string, so an unset system name shows only the suffix
            ' instead of failing.
            lblSystemTitle.Text = lblSystemTitle.Text & "（学校用）"

            ''処理対象年度
            tbcMain.BackColor = Color.FromArgb(255, 255, 238)
            ' The tab control and both pages share one colour value; change all three together or
            ' the pages will not match.
            tbcKennsakuShori.BackColor = Color.FromArgb(255, 255, 238)
            ' FromArgb with three arguments takes red, green and blue and makes the colour fully
            ' opaque, so 255, 255, 238 is a pale yellow with blue just below full.
            tbcShinseiShori.BackColor = Color.FromArgb(255, 255, 238)
            ' These prefixes differ from the designer placeholders ("処理年度：", "学校名："), and these
            ' are the texts users see. An unset year or name shows the prefix alone.
            lblShoriNenndo.Text = "処理対象年度：" & clsDefine._strShoriNendo
            ' Each label is set here and nowhere else in this form, so a later change to the year
            ' or school name in clsDefine shows only after the menu is reopened.
            lblShcoolName.Text = "学校名称：" & clsDefine._strSchoolName


        Catch ex As Exception
            ' The error line is written before the message box, so the log holds the detail even
            ' while the box is still open.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：" & ex.ToString(), Nothing)
            ' The box is modal and appears during Load, so it shows before the menu itself is
            ' displayed.
            MessageBox.Show(ex.Message, FRM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' This end line comes before Load's own end line, so a normal start logs Load 開始,
            ' subInit 開始, subInit 終了 and Load 終了, in that order.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[" & FRM_ID & "][" & FRM_NAME & "]subInit：終了", Nothing)
        End Try
    End Sub
#End Region

End Class
