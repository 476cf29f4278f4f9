''' <summary>
''' Login check: the entered ID and password are matched against M_USER in MASTER.db for user kinds
''' '2' or '3', and a single match replaces this form with frmCMSR020001 in the same MDI container.
''' </summary>
Public Class frmCMLG020001

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim dt As New DataTable
            Using clsDa As New clsDBCommon
                clsDa.Open(clsDefine._strConfDbFolder & "\MASTER.db")
                ' Both text boxes are passed as named parameters, so their text is never spliced
                ' into the SQL.
                clsDa.FillParam("SELECT * FROM M_USER WHERE USER_ID = @USER_ID AND USER_PASSWORD = @USER_PASSWORD AND USER_KBN IN ('2', '3')", dt,
                                New Dictionary(Of String, Object) From {{"@USER_ID", TextBox1.Text}, {"@USER_PASSWORD", TextBox2.Text}})
            End Using
            ' Zero matches and duplicate matches are both rejected.
            If dt.Rows.Count <> 1 Then
                clsMsgCommon.funcShowMsgWarning(clsMsgCommon.GetMessage("frmCMLG010001", "MSG_002", "", "", ""),
                                               MessageBoxIcon.Exclamation, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            Dim f As New frmCMSR020001
            f.MdiParent = Me.MdiParent
            f.Show()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Runs on every path, including the early Exit Sub.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub frmCMLG020001_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
