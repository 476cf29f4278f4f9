' Start-up and login (frmCMLG010001) through the login form's own button; mfmMain brings back the
' screen that was active before a closed one.
Public Class LoginTests
    Implements IDisposable

    Public Sub New()
        TestEnv.Reset()
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test, so every form a test left open is closed here and
    ''' cannot be found by the next test's Application.OpenForms lookups. ToList copies the
    ''' collection first, because closing a form removes it from OpenForms while the loop is
    ''' running.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Types the id and password into the login form (a new one unless given), presses ログイン and returns the menu form it opened.</summary>
    Private Function Login(id As String, pw As String, msgs As MsgCatcher, Optional frm As frmCMLG010001 = Nothing) As Form
        ' A new login form is created and shown only when none is passed. The mfmMain test passes
        ' the login form that mfmMain already holds among its MDI children, so the menus open
        ' inside that window.
        If frm Is Nothing Then frm = New frmCMLG010001 : frm.Show()
        frm.txtUserId.Text = id
        frm.txtPassword.Text = pw
        frm.btnLogin.PerformClick()
        ' DoEvents lets the window messages posted during the click be processed before OpenForms
        ' is searched for the screen the login opened.
        Application.DoEvents()
        ' Nothing here means the login was refused, because neither selection screen is open. In
        ' the tests below, the school user reaches frmCMSR010001 and the prefecture user in mode 2
        ' reaches frmCMSR020001.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is frmCMSR010001 OrElse TypeOf f Is frmCMSR020001)
    End Function

    ''' <summary>
    ''' Gets the login form's message text with empty parameters, so tests can check that a text the
    ''' catcher recorded contains it.
    ''' </summary>
    Private Shared Function Msg(id As String) As String
        Return clsMsgCommon.GetMessage("frmCMLG010001", id, "", "", "")
    End Function

    <Fact>
    Public Sub SchoolUserReachesSchoolSelectionWithEraYears()
        Using msgs As New MsgCatcher
            Dim menu = Login("school", "school", msgs)
            Assert.IsType(Of frmCMSR010001)(menu)
            Dim nendo = DirectCast(menu, frmCMSR010001).cmbNendo
            ' Today's year, as clsWarekiCommon.str2YyWareki writes it, must be one of the year
            ' choices, and the first choice must begin with 令和.
            Assert.Contains(clsWarekiCommon.str2YyWareki(Date.Now.Year, clsWarekiCommon.enYearType.e03GanYaerDo), nendo.Items.Cast(Of String)())
            Assert.StartsWith("令和", nendo.Items(0).ToString())
        End Using
        ' the start-up steps after login ran: the daily backup holds the master and the school template
        Dim backup = Path.Combine(TestEnv.DataDir, "DB", "SysBackUp", Date.Now.ToString("yyyyMMdd"))
        ' The backup folder is named with today's date in yyyyMMdd form, for example 20250401.
        ' Both database copies must be in it once the login has finished.
        Assert.True(File.Exists(Path.Combine(backup, "MASTER.db")) AndAlso File.Exists(Path.Combine(backup, "School.db")))
    End Sub

    <Fact>
    Public Sub PrefectureUserReachesPrefectureSelectionInPrefectureBuild()
        ' Setting the mode before Login makes the same pref user succeed here.
        ' UserOfTheOtherBuildIsRefused leaves the mode as the reset gave it and expects MSG_001
        ' instead.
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
            ' Each refused attempt must add exactly one text, in call order, so Texts(0), Texts(1)
            ' and Texts(2) pair with MSG_002, MSG_003 and MSG_004.
            Assert.Equal(3, msgs.Texts.Count)
            Assert.Contains(Msg("MSG_002"), msgs.Texts(0))
            Assert.Contains(Msg("MSG_003"), msgs.Texts(1))
            Assert.Contains(Msg("MSG_004"), msgs.Texts(2))
        End Using
    End Sub

    <Fact>
    Public Sub PrefectureLoginFormChecksTheUserIdAndPassword()
        Dim frm As New frmCMLG020001
        frm.Show()
        Using msgs As New MsgCatcher
            frm.TextBox1.Text = "pref"
            frm.TextBox2.Text = "wrong"
            frm.Button1.PerformClick()
            Application.DoEvents()
            Assert.Empty(Application.OpenForms.OfType(Of frmCMSR020001)())
            ' Single() also fails the test if the wrong password produced more than one message.
            Assert.Contains(Msg("MSG_002"), msgs.Texts.Single())
            frm.TextBox2.Text = "pref"
            frm.Button1.PerformClick()
            Assert.Single(Application.OpenForms.OfType(Of frmCMSR020001)())
        End Using
    End Sub

    <Fact>
    Public Sub MissingWorkingFolderStopsTheLoginAndIsNamed()
        Dim missing = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", "99_取込済みCSV")
        ' Directory.Delete without the recursive flag throws if the folder is missing or holds
        ' files. The test therefore needs this folder to exist and be empty at this point.
        Directory.Delete(missing)
        Using msgs As New MsgCatcher
            Assert.Null(Login("school", "school", msgs))
            ' The refusal has to name the full path of the missing folder, not only report that
            ' one is missing.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(missing))
        End Using
    End Sub

    <Fact>
    Public Sub PatchesGoOnceToTheMasterAndEachSchoolDatabaseAndAreArchived()
        Dim db = Path.Combine(TestEnv.DataDir, "DB")
        Dim patch = Path.Combine(TestEnv.DataDir, "Setup", "Patch")
        File.Copy(Path.Combine(db, "School.db"), Path.Combine(db, "013010001.db"))
        ' The copy of School.db is registered in M_DATABASE_INFO as a second school database, so
        ' the school patch must reach it as well.
        TestEnv.Scalar("MASTER.db", "INSERT INTO M_DATABASE_INFO VALUES ('013','01','0001','01','013010001.db')")
        File.WriteAllText(Path.Combine(patch, "01_MASTER.sql"), "INSERT INTO M_USER (USER_ID, USER_PASSWORD, USER_KBN) VALUES ('patch', 'patch', '1');" & vbCrLf)
        ' the second ALTER adds a column the table has: it is skipped (run, it would fail the login)
        File.WriteAllText(Path.Combine(patch, "02_SCHOOL.sql"), "ALTER TABLE T_STATE_MANAGE ADD COLUMN PATCH_FLG TEXT;" & vbCrLf &
                          "ALTER TABLE T_STATE_MANAGE ADD COLUMN SCHOOL_ID TEXT;" & vbCrLf)
        Using msgs As New MsgCatcher
            Assert.IsType(Of frmCMSR010001)(Login("school", "school", msgs))
        End Using
        Assert.Equal(1L, TestEnv.Scalar("MASTER.db", "SELECT COUNT(*) FROM M_USER WHERE USER_ID='patch'"))
        ' The school patch's first ALTER must have added PATCH_FLG to the registered copy. The
        ' login still returned the selection screen even though the second ALTER names a column
        ' the table already has.
        Assert.Equal(1L, TestEnv.Scalar("013010001.db", "SELECT COUNT(*) FROM pragma_table_info('T_STATE_MANAGE') WHERE name='PATCH_FLG'"))
        Assert.Empty(Directory.GetFiles(patch))
        ' Both patch files must be moved out of Patch into 99_適用済み.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(patch, "99_適用済み")).Length)
    End Sub

    <Fact>
    Public Sub SchoolListWithAMalformedLineImportsNothingAndStaysAGoodOneIsImportedAndArchived()
        Dim csv = Path.Combine(TestEnv.DataDir, "Setup", "school.csv")
        Dim good = "013" & vbTab & "02" & vbTab & "0100" & vbTab & "01" & vbTab & "新設高等学校" & vbCrLf
        ' The second line differs from the good one, with "2" where the good line has "02". The
        ' file is written in code page 932, which is Shift-JIS, because that is how the import
        ' reads it.
        File.WriteAllText(csv, good & "013" & vbTab & "2" & vbTab & "0101" & vbTab & "01" & vbTab & "不正高等学校" & vbCrLf, Text.Encoding.GetEncoding(932))
        Using msgs As New MsgCatcher
            Login("school", "school", msgs)
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("cls1stDataCommon", "MSG_001", "学校マスタ", "", "")))
            Assert.Equal(0L, TestEnv.Scalar("MASTER.db", "SELECT COUNT(*) FROM M_SCHOOL_SETTEI WHERE SCHOOL_ID='0100'"))
            ' A single bad line blocks the whole file: the good school is not inserted and
            ' school.csv stays in Setup.
            Assert.True(File.Exists(csv))

            ' Rewriting the file with only the good line and logging in again lets the import run,
            ' store the school and move the file to 99_取込済みCSV.
            File.WriteAllText(csv, good, Text.Encoding.GetEncoding(932))
            Login("school", "school", msgs)
        End Using
        Assert.Equal("新設高等学校", TestEnv.Scalar("MASTER.db", "SELECT SCHOOL_NAME FROM M_SCHOOL_SETTEI WHERE SCHOOL_ID='0100'"))
        Assert.False(File.Exists(csv))
        Assert.True(File.Exists(Path.Combine(TestEnv.DataDir, "Setup", "99_取込済みCSV", "school.csv")))
    End Sub

    <Fact>
    Public Sub ClosingAScreenBringsBackTheScreenActiveBeforeIt()
        Dim main As New mfmMain
        Using msgs As New MsgCatcher
            main.Show()
            ' mfmMain opens the login form as its own MDI child, so the test logs in through that
            ' form.
            Dim sel = Login("school", "school", msgs, main.MdiChildren.OfType(Of frmCMLG010001)().Single())
            DirectCast(sel, frmCMSR010001).btnSelect.PerformClick()
            Dim menu = main.MdiChildren.OfType(Of frmCMCM010001)().Single()
            menu.btnJissekiHoukoku.PerformClick()
            main.MdiChildren.OfType(Of frmSCPR010001)().Single().Close()
            ' Closing the report screen must make the menu the active child again, not any other
            ' open child.
            Assert.Same(menu, main.ActiveMdiChild)
            menu.btnBackSearch.PerformClick()
            ' The menu's back button must bring back the very selection form the login returned.
            Assert.Same(sel, main.ActiveMdiChild)
        End Using
    End Sub
End Class
