' Test helpers: a fresh copy of the program's data folder for each test class, and a catcher that answers the
' message boxes the program's own code shows (they are modal and would stop the run).
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TestEnv

    ''' <summary>The data folder the build made beside KSS3.exe (App.config points every folder into Data/).</summary>
    Private Shared ReadOnly TemplateDir As String =
        Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "src", "bin", "Debug", "Data"))

    Public Shared ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

    ''' <summary>Lays the data folder anew from the build's template and loads the settings as mfmMain does.</summary>
    Public Shared Sub Reset()
        If Directory.Exists(DataDir) Then Directory.Delete(DataDir, True)
        CopyTree(TemplateDir, DataDir)
        clsCommon.subGetConfig()
        clsMsgCommon.setMessageDataTable()
    End Sub

    Private Shared Sub CopyTree(src As String, dst As String)
        Directory.CreateDirectory(dst)
        For Each f In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(dst, Path.GetFileName(f)))
        Next
        For Each d In Directory.GetDirectories(src)
            CopyTree(d, Path.Combine(dst, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Runs SQL on a database of the data folder and returns the first column of the first row.</summary>
    Public Shared Function Scalar(dbFile As String, sql As String) As Object
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & Path.Combine(DataDir, "DB", dbFile))
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Class

''' <summary>Closes every message box the code under test shows, answering with the given button, and keeps their texts.</summary>
Public Class MsgCatcher
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly _timer As New Timer With {.Interval = 50}

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        AddHandler _timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.GetType().Name.Contains("MessageBox") Then
                        Dim fld = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                            FirstOrDefault(Function(x) x.FieldType Is GetType(String) AndAlso x.Name.Contains("text"))
                        Texts.Add(f.Text & ":" & If(fld Is Nothing, "", CStr(fld.GetValue(f))))
                        ' a Yes answer gives OK to a box that has no Yes button (an OK or OK/Cancel box)
                        Dim buttons = CType(f.GetType().GetField("msgbox_buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), MessageBoxButtons)
                        f.DialogResult = If(answer = DialogResult.Yes AndAlso buttons <= MessageBoxButtons.OKCancel, DialogResult.OK, answer)
                        f.Close()
                    End If
                Next
            End Sub
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
