''' <summary>
''' Declares class frmPRMD010002; this declaration adds no members or behavior.
''' </summary>
Public Class frmPRMD010002

End Class
