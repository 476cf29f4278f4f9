''' <summary>
''' Form whose close button handler simply closes this form.
''' </summary>
Public Class frmSCRA060002

    Private Sub 閉じる_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 閉じる.Click
        Me.Close()

    End Sub
End Class
