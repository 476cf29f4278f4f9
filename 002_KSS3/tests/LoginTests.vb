' J01-J06, J09: start-up and login (frmCMLG010001) through the login form's own button.
Public Class LoginTests
    Implements IDisposable

    Public Sub New()
        TestEnv.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Types the id and password into the login form, presses ログイン and returns the menu form it opened.</summary>
    Private Function Login(id As String, pw As String, msgs As MsgCatcher) As Form
        Dim frm As New frmCMLG010001
        frm.Show()
        frm.txtUserId.Text = id
        frm.txtPassword.Text = pw
        frm.btnLogin.PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is frmCMSR010001 OrElse TypeOf f Is frmCMSR020001)
    End Function

    Private Shared Function Msg(id As String) As String
        Return clsMsgCommon.GetMessage("frmCMLG010001", id, "", "", "")
    End Function

    <Fact>
    Public Sub SchoolUserReachesSchoolSelectionWithEraYears()
        Using msgs As New MsgCatcher
            Dim menu = Login("school", "school", msgs)
            Assert.IsType(Of frmCMSR010001)(menu)
            Dim nendo = DirectCast(menu, frmCMSR010001).cmbNendo
            Assert.Contains(clsWarekiCommon.str2YyWareki(Date.Now.Year, clsWarekiCommon.enYearType.e03GanYaerDo), nendo.Items.Cast(Of String)())
            Assert.StartsWith("令和", nendo.Items(0).ToString())
        End Using
        ' the start-up steps after login ran: the daily backup folder exists
        Assert.True(Directory.Exists(Path.Combine(TestEnv.DataDir, "DB", "SysBackUp", Date.Now.ToString("yyyyMMdd"))))
    End Sub

    <Fact>
    Public Sub PrefectureUserReachesPrefectureSelectionInPrefectureBuild()
        clsDefine._intConfSystemMode = 2
        Using msgs As New MsgCatcher
            Assert.IsType(Of frmCMSR020001)(Login("pref", "pref", msgs))
        End Using
    End Sub

    <Fact>
    Public Sub UserOfTheOtherBuildIsRefused()
        Using msgs As New MsgCatcher
            Assert.Null(Login("pref", "pref", msgs))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_001")))
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordAndEmptyFieldsAreRefused()
        Using msgs As New MsgCatcher
            Assert.Null(Login("school", "wrong", msgs))
            Assert.Null(Login("", "school", msgs))
            Assert.Null(Login("school", "", msgs))
            Assert.Equal(3, msgs.Texts.Count)
            Assert.Contains(Msg("MSG_002"), msgs.Texts(0))
            Assert.Contains(Msg("MSG_003"), msgs.Texts(1))
            Assert.Contains(Msg("MSG_004"), msgs.Texts(2))
        End Using
    End Sub
End Class
