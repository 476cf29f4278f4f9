' Declares class frmCMCM030001, whose body defines no members or behavior.
Imports KSS3
Imports System.Windows.Forms

Public Class frmCMCM030001
End Class
