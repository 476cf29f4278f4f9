''' <summary>
''' Declares the frmPRMD030002 class; this declaration adds no members.
''' </summary>
Public Class frmPRMD030002

End Class
