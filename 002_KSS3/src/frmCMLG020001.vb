Public Class frmCMLG020001

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim f As New frmCMSR020001
            f.MdiParent = Me.MdiParent
            f.Show()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub frmCMLG020001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
