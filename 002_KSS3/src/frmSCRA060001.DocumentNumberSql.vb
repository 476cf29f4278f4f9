' Builds the SQL UPDATE text that saves a document number on one T_JKSDAITYO_BASE row keyed by
' certification ID, and returns it as a string for the caller to run.
Imports System.Text

Partial Public Class frmSCRA060001
    Inherits System.Windows.Forms.Form

#Region "列挙"
    Private Enum enDispMode
        eDefault
        eCsvIn
        eDecide
        eDisp
    End Enum

#End Region

    Private Function CreateSQL_UpdateBunsyoBangou(ByVal dCertificationID As String _
                                                  , ByVal status As String) As String
        Try
            Dim sql As StringBuilder = New StringBuilder()

            sql.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            ' Status "2" or "11" writes CBUNSYO_NO_OK; any other value, such as "3", writes
            ' CBUNSYO_NO_NG from the NG textbox.
            If status = "2" OrElse status = "11" Then
                sql.AppendLine("SET CBUNSYO_NO_OK = '" & clsDBCommon.RpKg(txtCBunSyoNoOk.Text) & "' ")
            Else
                sql.AppendLine("SET CBUNSYO_NO_NG = '" & clsDBCommon.RpKg(txtCBunSyoNoNg.Text) & "' ")
            End If
            ' Doubling quotes keeps the ID inside its literal.
            sql.AppendLine("WHERE CERTIFICATION_ID = '" & Replace(dCertificationID, "'", "''") & "'")

            CreateSQL_UpdateBunsyoBangou = sql.ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
