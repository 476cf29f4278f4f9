''' <summary>
''' Declares this form class; its body here is empty.
''' </summary>
Public Class frmPRGD020003

End Class
