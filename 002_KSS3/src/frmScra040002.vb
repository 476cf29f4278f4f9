''' <summary>
''' Closes the form when the 閉じる control is clicked.
''' </summary>
Public Class frmSCRA040002

    Private Sub 閉じる_Click(sender As System.Object, e As System.EventArgs) Handles 閉じる.Click
        Me.Close()
    End Sub
End Class
