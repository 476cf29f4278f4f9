''' <summary>
''' Dialog form whose only handled action closes it.
''' </summary>
Public Class frmSCRA020002

    Private Sub 閉じる_Click(sender As System.Object, e As System.EventArgs) Handles 閉じる.Click
        'フォームを閉じる
        Me.Close()
    End Sub
End Class
