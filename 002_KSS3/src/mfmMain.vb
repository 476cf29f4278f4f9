''' <summary>
''' mfmMain メイン画面（MDI親画面）
''' 起動時に設定ファイル・メッセージファイルを読み込み、ログイン画面を子画面として開く。
''' </summary>
''' <remarks></remarks>
Public Class mfmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 起動中のメイン画面を返す
    ''' </summary>
    Public Shared Function GetInstance() As mfmMain
        Return My.Forms.mfmMain
    End Function

    Public Sub New()
        Me.IsMdiContainer = True
        Me.Bounds = Screen.PrimaryScreen.WorkingArea
        Me.WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' メイン画面表示：設定読込後、ログイン画面を開く
    ''' </summary>
    Private Sub mfmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clsCommon.subGetConfig()
        clsMsgCommon.setMessageDataTable()
        Me.Text = clsDefine._strConfSystemName

        Dim frm As New frmCMLG010001
        frm.MdiParent = Me
        frm.Show()
    End Sub

End Class
