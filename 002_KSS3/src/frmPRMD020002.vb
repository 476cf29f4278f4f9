''' <summary>
''' Declares the class frmPRMD020002, whose body contains no members.
''' </summary>
Public Class frmPRMD020002

End Class
