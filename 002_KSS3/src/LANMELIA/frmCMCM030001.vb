Imports KSS3
Imports System.Windows.Forms

Namespace Global.LANMELIA
''' <summary>
''' All content comes from the designer partial: one caption label.
''' </summary>
Public Class frmCMCM030001
End Class
End Namespace
