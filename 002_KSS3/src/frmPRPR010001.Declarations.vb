' Declares the form's state: a screen name, two report lists, and a database path and CSV output
' folder built from shared configuration values, plus construction and disposal.
Imports KSS3
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPRPR010001
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer


#Region "宣言部"
    Private Const FRM_NAME As String = "実績確認"                        '画面名


    Private g_arReportID As New ArrayList
    Private g_arReportsParam As New ArrayList
    ''' <summary>
    ''' Evaluated when the form is created, so the folder and the three codes must already be set;
    ''' the codes are joined without separators before ".db".
    ''' </summary>
    Private g_strSchoolFile As Object = IO.Path.Combine(_strConfDbFolder, String.Format("{0}{1}{2}.db", _strTDFKCode, _strSchoolShu, _strSchoolCode))
    Private g_OutputPath As String = IO.Path.Combine(_strConfCsvOutFolder, "32_実績決定_県_学校") '仮
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Disposes components only on explicit disposal, not finalization; components is
            ' Nothing when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
