''' <summary>
''' Declares frmPRGD010002 as a public class with an empty body.
''' </summary>
Public Class frmPRGD010002

End Class
