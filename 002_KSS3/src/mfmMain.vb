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

    ' Mono は子画面を閉じると（FormClosed より先に）最初の子画面（ログイン画面）を前に出すため、子画面が前に出た順を
    ' 覚え、閉じた画面の一つ前に出ていた画面を前に戻す
    Private ReadOnly _lstActivated As New List(Of Form)

    Private Sub mfmMain_MdiChildActivate(sender As Object, e As EventArgs) Handles Me.MdiChildActivate
        If Me.ActiveMdiChild Is Nothing Then Return
        ' Remove returns False only the first time a child is activated, so FormClosed is hooked
        ' once per child; re-adding it at the end keeps the list ordered from oldest to most
        ' recent activation.
        If Not _lstActivated.Remove(Me.ActiveMdiChild) Then AddHandler Me.ActiveMdiChild.FormClosed, AddressOf MdiChild_FormClosed
        _lstActivated.Add(Me.ActiveMdiChild)
    End Sub

    Private Sub MdiChild_FormClosed(sender As Object, e As FormClosedEventArgs)
        Dim i As Integer = _lstActivated.IndexOf(DirectCast(sender, Form))
        _lstActivated.RemoveAt(i)
        ' The child activated just before the closed one comes back to the front; when the closed
        ' child was first in the list (i = 0), no other child is activated.
        If i > 0 Then _lstActivated(i - 1).Activate()
    End Sub

End Class
