' Prefecture build: 資格消滅, 支給停止, 支給再開, 資格消滅取消 and 支給情報変更 registrations through their own
' screens, fed with the change CSVs the school's 受給者情報変更申請 (frmSCMD010001/010002) writes. The school and the
' prefecture keep their own copies of the school database; each side's copy is put in place while that side works.
Imports System.Reflection
Imports System.Text

''' <summary>
''' Drives the prefecture's registration screens from end to end, and each test makes its input by
''' running the school's change application against a separate school copy of the same seeded
''' database. The constructor seeds one database and keeps a snapshot of it as the school copy.
''' AtSchool swaps the copies around the school's work, and Handover carries CSVs from the output
''' folder to the input folder in both directions. SchoolApplies and OnDialog drive modal dialogs by
''' posting actions from a polling timer, and they record any failure in the shared DialogError for
''' the caller to assert. Results come back as strings through Value, States and Pay, and printed
''' reports through Printed and PdfText.
''' </summary>
Public Class RegistrationTests
    Implements IDisposable

    ''' <summary>
    ''' Seed writes these same codes and the year as SQL literals, so changing a constant here also
    ''' needs the INSERTs in Seed changed to match.
    ''' </summary>
    Private Const TDFK As String = "013", SYU As String = "02", SCHOOL As String = "0002", COURSE As String = "01", NENDO As Integer = 2024
    ''' <summary>
    ''' The tests rely on row n of the school's student list holding Ids(n): for example, Loss(0, …)
    ''' is checked against Ids(0), and the seeded suspended student Ids(2) is picked as row 2.
    ''' </summary>
    Private Shared ReadOnly Ids As String() = {"1302000224001", "1302000224002", "1302000224003", "1302000224004"}
    Private ReadOnly _db As String
    Private ReadOnly _schoolCopy As String
    ''' <summary>
    ''' Shared because OnDialog's posted action writes it on the UI loop after the caller has moved
    ''' on; each OnDialog call clears it, and callers assert it is still Nothing once the modal call
    ''' returns.
    ''' </summary>
    Private Shared DialogError As Exception

    ''' <summary>
    ''' Order matters here: the common info and masters must be loaded before getSchoolFilePath can
    ''' name the database file. The template is then copied over it, seeded, and only afterwards
    ''' snapshotted, so both sides start from the same seeded ledger.
    ''' </summary>
    Public Sub New()
        TestEnv.Reset()
        ' Mode 2 is the side the registrations run as; AtSchool switches to 1 only while the
        ' school's work runs and then sets 2 again.
        clsDefine._intConfSystemMode = 2
        clsDefine._strUserID = "pref"                   ' as the login leaves it
        clsCommon.subSetCommonInfo("令和6年度", SCHOOL, SYU, COURSE, "サンプル都立高等学校", TDFK, NENDO)
        clsCommon.setWarekiMaster() : clsCommon.setCodeMaster() : clsCommon.setTDFKMaster() : clsCommon.setSettishaMaster()
        clsCommon.setSchoolMaster() : clsCommon.setGendoMaster() : clsCommon.setSyotokuGendoMaster() : clsCommon.setReportMaster()
        _db = clsCommon.getSchoolFilePath()
        ' The overwrite flag replaces any file left by an earlier test, so every test starts from
        ' the template database.
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), _db, True)
        Seed()
        _schoolCopy = _db & ".school"
        File.Copy(_db, _schoolCopy, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is a snapshot, because closing a form removes it from Application.OpenForms
        ' while the loop is running.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

#Region "setup"

    ''' <summary>
    ''' Opens a fresh connection for each statement against whichever copy is currently at _db. The
    ''' text is run as given, with no parameters.
    ''' </summary>
    Private Sub Sql(text As String)
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & _db)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = text
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Function Value(text As String) As String
        ' Only the file name is passed, and the backup check passes "BackUp\<name>", so Scalar
        ' resolves it against its own database folder. Convert.ToString turns a null or DBNull
        ' result into "", which the asserts compare against.
        Return Convert.ToString(TestEnv.Scalar(Path.GetFileName(_db), text))
    End Function

    ''' <summary>Four students as certification leaves them for the year: 9,900 a month from April; the third
    ''' one suspended from July by an earlier 支給停止 (application 2, round 2).</summary>
    Private Sub Seed()
        ' Serial numbers 1 and 2 are taken here, so the first registration a test makes is
        ' expected in T_STATE_MANAGE at SERIAL_NUMBER=3.
        Sql("INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SERIAL_NUMBER,DELETE_FLG,SYORI_KBN,MODIFY_TIMES,STATUS) VALUES ('013','02','0002','01','2024',1,0,'01',1,'3'), ('013','02','0002','01','2024',2,0,'02',1,'2')")
        For n = 1 To 4
            ' Only the third student (Ids(2)) is seeded as suspended.
            Dim id = Ids(n - 1), stopped = (n = 3)
            Dim months = Enumerable.Range(1, 12)
            Sql("INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,REGISTER_ID,CREDIT_FLAG,NAME,NAME_KANA,BIRTHDAY,ADDRESS,COURSE,APPLY_DAY,CERTIFICATE_DAY,CERTIFICATE_STATUS,FEES,REDUCE_AMOUNT,PLAN_BASE_AMOUNT,PLAN_ADD_AMOUNT,PLAN_PAY_AMOUNT,START_DT,ZANKIKAN,DATE1,SCHOOL_SYU,SCHOOL_ID,DELETE_FLG,CERTIFICATION_ID_FLG) VALUES ('" &
                id & "','R" & n & "','0','生徒　" & n & "','せいと　" & n & "','2008-05-01 00:00:00','東京都新宿区','01','2024-04-05 00:00:00','2024-04-20 00:00:00','" & If(stopped, "11", "2") &
                "',9900,0,9900,0,9900,'2024-04-01 00:00:00',36,'2024-04-01 00:00:00','02','0002',0,'0')")
            ' The twelve month columns are fiscal positions: position 1 is April, so the stopped
            ' student's "11" from position 4 onward means July to March, as the summary says.
            Sql("INSERT INTO T_JKSDAITYO_STATE (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & String.Join(",", months.Select(Function(m) "JUKYU_STATE_" & m)) & ") VALUES ('" & id & "','2024',0" &
                String.Concat(months.Select(Function(m) ",'" & If(stopped AndAlso m >= 4, "11", "2") & "'")) & ")")
            ' Sets the TEISHI flag to 1 for the same positions that the state row marks "11".
            Sql("INSERT INTO T_JKSDAITYO_TEISHI (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & String.Join(",", months.Select(Function(m) "TEISHI_FLG_" & m)) & ") VALUES ('" & id & "','2024',0" &
                String.Concat(months.Select(Function(m) "," & If(stopped AndAlso m >= 4, 1, 0))) & ")")
            Sql("INSERT INTO T_JKSDAITYO_KASAN (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & String.Join(",", months.Select(Function(m) "KASAN_KBN_" & m)) & ") VALUES ('" & id & "','2024',0" &
                String.Concat(months.Select(Function(m) ",'2'")) & ")")
            ' There are five amounts per month. For the stopped student, positions 4–12 pay 0, so
            ' PAY_TOTAL is 3 × 9,900 = 29,700, while the others get 12 × 9,900 = 118,800.
            Sql("INSERT INTO T_JKSDAITYO_DETAIL (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," &
                String.Join(",", months.Select(Function(m) "FEES_AMOUNT_" & m & ",REDUCE_AMOUNT_" & m & ",PAY_AMOUNT_" & m & ",ADD_AMOUNT_" & m & ",TOTAL_AMOUNT_" & m)) &
                ",FEES_TOTAL,REDUCE_TOTAL,PAY_TOTAL,ADD_TOTAL,ALL_TOTAL) VALUES ('" & id & "','2024',0" &
                String.Concat(months.Select(Function(m) If(stopped AndAlso m >= 4, ",9900,0,0,0,0", ",9900,0,9900,0,9900"))) & ",118800,0," & If(stopped, "29700,0,29700", "118800,0,118800") & ")")
            Sql("INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,DELETE_FLG,APPLY_DAY,APPLY_KUBUN,START_YM,STATUS,SCHOOL_SERIAL_NUMBER) VALUES ('" & id & "',1,0,'2024-04-05 00:00:00','01','2024-04-01 00:00:00','3',1)")
            ' The stopped student's second application is serial 2. Later tests therefore exclude
            ' Ids(2) when they look for the serial-2 rows a registration creates.
            If stopped Then Sql("INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,DELETE_FLG,APPLY_DAY,APPLY_KUBUN,START_YM,STATUS,SCHOOL_SERIAL_NUMBER) VALUES ('" & id & "',2,0,'2024-06-20 00:00:00','02','2024-07-01 00:00:00','2',2)")
        Next
    End Sub

    ''' <summary>Hands the prefecture's answers to the school, runs <paramref name="work"/> on the school's copy of the
    ''' database, then hands the change CSVs it wrote to the prefecture; returns their names.</summary>
    Private Function AtSchool(work As Action) As List(Of String)
        ' The first Handover delivers whatever the prefecture last wrote, such as an A-12 answer,
        ' into the school's input folder before the school works.
        Handover()
        Dim prefCopy = _db & ".pref"
        ' Keeps the prefecture's current state aside while the school's copy sits at _db.
        File.Copy(_db, prefCopy, True)
        ' The school's copy may differ from the prefecture's by now, because it only changes while
        ' AtSchool runs.
        File.Copy(_schoolCopy, _db, True)
        clsDefine._intConfSystemMode = 1
        Try
            work()
        Finally
            clsDefine._intConfSystemMode = 2
            File.Copy(_db, _schoolCopy, True)
            File.Copy(prefCopy, _db, True)
        End Try
        ' This second Handover moves the CSVs the school wrote during work, and only their names
        ' are returned to the test.
        Return Handover()
    End Function

    ''' <summary>Moves the change CSVs one side wrote (CSVOut\05_変更) to where the other side reads them (CSVIn\05_変更).</summary>
    Private Shared Function Handover() As List(Of String)
        Dim names As New List(Of String)
        ' Both sides share one output folder and one input folder. Moving every file leaves the
        ' output folder empty, so the next Handover returns only files written after this one.
        For Each f In Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"))
            File.Move(f, Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", Path.GetFileName(f)))
            names.Add(Path.GetFileName(f))
        Next
        Return names
    End Function

    ''' <summary>The school's 受給者情報変更申請: lists the students, enters one change per (row, 変更届, cells) in the
    ''' detail screen and confirms.</summary>
    Private Shared Sub SchoolApplies(ParamArray changes As Tuple(Of Integer, String, Action(Of frmSCMD010002))())
        ' The school's list form is shown modelessly; each detail dialog it opens is modal, so it
        ' is handled through OnDialog.
        Using New MsgCatcher
            Dim frm As New frmSCMD010001
            frm.Show()
            frm.btnDisp.PerformClick()
            For Each c In changes
                ' OnDialog must be armed before the click below, because that click shows
                ' frmSCMD010002 modally and does not return until the dialog is closed.
                OnDialog(Of frmSCMD010002)(Sub(d)
                                               ' The change kind goes into cell (1, 0) of the first
                                               ' edit grid before the kind-specific cells are
                                               ' filled in by Item3.
                                               d.dgvEdit1(1, 0).Value = c.Item2
                                               c.Item3.Invoke(d)
                                               d.btnDecideEnd.PerformClick()
                                           End Sub)
                ' The grid's cell handler is private, so it is invoked through reflection with
                ' column 0 and the change's row, as clicking that row's button would do.
                frm.GetType().GetMethod("dgvList_CellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).
                    Invoke(frm, {frm.dgvList, New DataGridViewCellEventArgs(0, c.Item1)})
                ' Rethrows nothing itself; a failure inside the dialog shows up here as a non-null
                ' DialogError, so the test stops at the change that failed.
                Assert.Null(DialogError)
            Next
            ' Confirming the list is what writes the change CSVs that AtSchool then hands over.
            frm.btnDecide.PerformClick()
            frm.Close()
        End Using
    End Sub

    Private Shared Function Change(row As Integer, kind As String, cells As Action(Of frmSCMD010002)) As Tuple(Of Integer, String, Action(Of frmSCMD010002))
        Return Tuple.Create(row, kind, cells)
    End Function

    ''' <summary>資格消滅 (06) of a student enrolled since April 2024 leaving at the end of <paramref name="lastMonth"/>.</summary>
    Private Shared Function Loss(row As Integer, lastMonth As Integer) As Tuple(Of Integer, String, Action(Of frmSCMD010002))
        ' Column 2 holds the enrollment date, 3 the reason and 0 the last month. lastMonth is a
        ' 2024 calendar month, so Loss(0, 9) ends in September and the states turn "81" from
        ' fiscal position 7 (October).
        Return Change(row, "資格消滅", Sub(d)
                                          d.dgvEdit4(2, 0).Value = New Date(2024, 4, 1)
                                          d.dgvEdit4(3, 0).Value = "転学"
                                          d.dgvEdit4(0, 0).Value = New Date(2024, lastMonth, 1)
                                      End Sub)
    End Function

    ''' <summary>A change with a start month (支給停止, 支給再開).</summary>
    Private Shared Function FromMonth(row As Integer, kind As String, month As Integer) As Tuple(Of Integer, String, Action(Of frmSCMD010002))
        ' month is a 2024 calendar month written to column 1 of the fourth grid. For example, 10
        ' is October, which is fiscal position 7 in States and Pay.
        Return Change(row, kind, Sub(d) d.dgvEdit4(1, 0).Value = New Date(2024, month, 1))
    End Function

    ''' <summary>Runs act on the dialog of type T once the program shows it modally (posted, so message boxes it shows
    ''' are still answered).</summary>
    Private Shared Sub OnDialog(Of T As Form)(act As Action(Of T))
        DialogError = Nothing
        ' The timer ticks on the UI thread while the modal dialog's message loop is running, so it
        ' can find the dialog without any other thread.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick,
            Sub()
                ' Only a visible instance counts, so a form of type T that exists but has not been
                ' shown yet is not acted on.
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                If f Is Nothing Then Return
                ' Disposing the timer stops further ticks, so act runs at most once per OnDialog
                ' call.
                tmr.Dispose()
                ' Posting lets this tick return first. act then runs inside the dialog's own
                ' message loop, where message boxes it raises are handled.
                f.BeginInvoke(New Action(Sub()
                                             Try
                                                 act(f)
                                             Catch ex As Exception
                                                 ' An exception thrown here would surface in the
                                                 ' message loop rather than in the test, so it is
                                                 ' kept in DialogError for the caller to assert.
                                                 DialogError = ex
                                             Finally
                                                 ' If act has not closed the dialog, it is closed
                                                 ' here so that the modal call in the test returns
                                                 ' instead of hanging.
                                                 If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                             End Try
                                         End Sub))
            End Sub
        tmr.Start()
    End Sub

    ''' <summary>The prefecture's registration: CSV取込み, 文書番号, 確定. Returns the form (for 表示/ファイル出力).</summary>
    Private Shared Function Registers(Of T As {Form, New})(Optional bunsyo As String = "東教第45号") As T
        ' The New constraint lets the same helper open any registration screen, and the school's
        ' import screen frmSCMD030001 as well.
        Dim frm As New T
        frm.Show()
        ' Lets the form's load and first paint run before any button is clicked.
        Application.DoEvents()
        Click(frm, "btnCsvIn")
        ' Only direct child controls are searched. When the form has no such box, no number is
        ' entered, as for the school's import screen.
        Dim txt = frm.Controls.OfType(Of TextBox)().FirstOrDefault(Function(c) c.Name = "txtCBunSyoNoOk")
        ' An empty bunsyo is passed through as is, which the document-number test uses to get the
        ' required-field message.
        If txt IsNot Nothing Then txt.Text = bunsyo
        Click(frm, "btnDecide")
        Return frm
    End Function

    Private Shared Sub Click(frm As Form, button As String)
        ' Single throws unless exactly one direct child button has that name. DoEvents then
        ' processes anything the click posted.
        frm.Controls.OfType(Of Button)().Single(Function(b) b.Name = button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>ファイル出力: the report dialog outputs every listed report as PDF; returns the files written.</summary>
    Private Shared Function Printed(frm As Form) As List(Of String)
        ' Armed before the click, because ファイル出力 opens frmCMFP020001 modally.
        OnDialog(Of frmCMFP020001)(Sub(d) d.btnOutPDF.PerformClick())
        Click(frm, "btnFileOut")
        Assert.Null(DialogError)
        ' Lists every file in the report folder, so output from earlier in the same test would be
        ' included; the asserts filter by name prefix.
        Return Directory.GetFiles(clsDefine._strConfReportOutFolder).Select(Function(f) Path.GetFileName(f)).ToList()
    End Function

    Private Shared Function PdfText(file As String) As String
        ' Runs the external pdftotext tool with "-" so the text comes on standard output. The path
        ' is quoted in case it has spaces, and the tool must be on PATH.
        Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", """" & Path.Combine(clsDefine._strConfReportOutFolder, file) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    Private Function States(id As String) As String
        ' Joins the twelve monthly states with commas and turns nulls into empty slots. For
        ' example, a loss after September reads "2,2,2,2,2,2,81,81,81,81,81,81".
        Return Value("SELECT " & String.Join("||','||", Enumerable.Range(1, 12).Select(Function(m) "ifnull(JUKYU_STATE_" & m & ",'')")) &
                     " FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID='" & id & "' AND TARGET_YEAR='2024'")
    End Function

    Private Function Pay(id As String) As String
        ' Appends "=" and PAY_TOTAL to the twelve monthly amounts, so blanks and the total are
        ' checked in one string. For example, six paid months read "9900,…,,,,,,=59400", since 6 ×
        ' 9,900 = 59,400.
        Return Value("SELECT " & String.Join("||','||", Enumerable.Range(1, 12).Select(Function(m) "ifnull(PAY_AMOUNT_" & m & ",'')")) &
                     "||'='||PAY_TOTAL FROM T_JKSDAITYO_DETAIL WHERE CERTIFICATION_ID='" & id & "' AND TARGET_YEAR='2024'")
    End Function

    Private Function Msg(form As String, id As String, Optional p1 As String = "", Optional p2 As String = "") As String
        ' Builds the expected text from the same message table, with the same parameters the
        ' screen fills in. Asserts use Contains because the text shown may carry more around it.
        Return clsMsgCommon.GetMessage(form, id, p1, p2, "")
    End Function

#End Region

    ''' <summary>
    ''' Two losses sent in one confirm arrive as a single A-10 with two rows. Registering them backs
    ''' up the prefecture database first, marks both students "81" from the month after their last,
    ''' and writes the A-12 answer.
    ''' </summary>
    <Fact>
    Public Sub LossIsRegisteredAfterABackupAndAnswered()
        Dim sent = AtSchool(Sub() SchoolApplies(Loss(0, 9), Loss(1, 10)))
        Assert.Single(sent, Function(f) f.EndsWith("_A-10.csv"))
        Using New MsgCatcher
            Dim frm = Registers(Of frmPRMD010001)()
            Assert.Equal(2, frm.dgvList.Rows.Count)
            ' the school database as it was before the loss, kept in DB\BackUp
            Dim backup = Directory.GetFiles(Path.Combine(TestEnv.DataDir, "DB", "BackUp"), Path.GetFileNameWithoutExtension(_db) & "_*.db").Single()
            ' The backup still shows status "2", so it was taken before the loss was written.
            Assert.Equal("2", Convert.ToString(TestEnv.Scalar(Path.Combine("BackUp", Path.GetFileName(backup)), "SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'")))
            ' lost from the month after the last month at school; the others untouched
            Assert.Equal("81|81|2", Value("SELECT group_concat(CERTIFICATE_STATUS,'|') FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID IN ('" & Ids(0) & "','" & Ids(1) & "','" & Ids(3) & "') ORDER BY CERTIFICATION_ID"))
            ' Loss(0, 9): September is fiscal position 6, so positions 7–12 become "81". Loss(1,
            ' 10) in the next assert moves the start to position 8.
            Assert.Equal("2,2,2,2,2,2,81,81,81,81,81,81", States(Ids(0)))
            Assert.Equal("2,2,2,2,2,2,2,81,81,81,81,81", States(Ids(1)))
            Assert.Equal("9900,9900,9900,9900,9900,9900,,,,,,=59400", Pay(Ids(0)))
            ' The loss becomes the student's serial-2 application, and the document number entered
            ' at confirm is stored in SETVALUE10.
            Assert.Equal("06|2|東教第45号", Value("SELECT APPLY_KUBUN||'|'||STATUS||'|'||SETVALUE10 FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='" & Ids(0) & "' AND SERIAL_NUMBER=2"))
            Assert.Equal("06|2", Value("SELECT SYORI_KBN||'|'||trim(STATUS) FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=3"))
            ' the result for the school (A-12) and the imported A-10 put aside
            Dim a12 = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"), "*_A-12.csv").Single()
            Dim recs As New ArrayList
            ' The argument 9 is passed as the tests find it.
            Assert.True(clsCsvCommon.InputCSV(9, a12, recs))
            ' The student rows follow the first three records, matching how other tests edit
            ' lines(3) as the first record.
            Assert.Equal({"81", "81"}, recs.Cast(Of clsCsvCommon.csvInHenkouShinsei)().Skip(3).Select(Function(r) r.strCertificateStatus))
            ' After import, the A-10 is moved under 99_取込済みCSV rather than left in the input
            ' folder.
            Assert.True(File.Exists(Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", "99_取込済みCSV", sent(0))))
            Dim files = Printed(frm)
            Assert.Equal(2, files.Where(Function(f) f.StartsWith("帳票_（別添）資格消滅者一覧_")).Count())
            Assert.Contains("東教第45号", PdfText(files.Single(Function(f) f.StartsWith("帳票_資格消滅通知（転学等）_"))))
        End Using
    End Sub

    ''' <summary>
    ''' Ids(0) is suspended from October and Ids(3) from November. The states turn "11" from fiscal
    ''' positions 7 and 8, the October TEISHI flag is set, and only the six paid months remain,
    ''' 59,400.
    ''' </summary>
    <Fact>
    Public Sub SuspensionIsRegisteredAndPrinted()
        Dim sent = AtSchool(Sub() SchoolApplies(FromMonth(0, "支給停止", 10), FromMonth(3, "支給停止", 11)))
        Assert.Single(sent, Function(f) f.EndsWith("_A-17.csv"))
        Using New MsgCatcher
            Dim frm = Registers(Of frmPRMD020001)()
            Assert.Equal("11|11", Value("SELECT group_concat(CERTIFICATE_STATUS,'|') FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID IN ('" & Ids(0) & "','" & Ids(3) & "')"))
            Assert.Equal("2,2,2,2,2,2,11,11,11,11,11,11", States(Ids(0)))
            Assert.Equal("2,2,2,2,2,2,2,11,11,11,11,11", States(Ids(3)))
            Assert.Equal("1", Value("SELECT TEISHI_FLG_7 FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID='" & Ids(0) & "' AND TARGET_YEAR='2024'"))
            Assert.Equal("9900,9900,9900,9900,9900,9900,,,,,,=59400", Pay(Ids(0)))
            Assert.Equal("02|2", Value("SELECT SYORI_KBN||'|'||trim(STATUS) FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=3"))
            Dim files = Printed(frm)
            Assert.Contains(files, Function(f) f.StartsWith("帳票_支給停止者一覧_"))
            Assert.Contains(Ids(3), PdfText(files.Single(Function(f) f.StartsWith("帳票_支給停止通知_"))))
        End Using
    End Sub

    <Fact>
    Public Sub ResumptionIsRegisteredAndPrinted()
        Dim sent = AtSchool(Sub() SchoolApplies(FromMonth(2, "支給再開", 12)))
        Assert.Single(sent, Function(f) f.EndsWith("_A-19.csv"))
        Using New MsgCatcher
            Dim frm = Registers(Of frmPRMD030001)()
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(2) & "'"))
            Assert.Equal("2,2,2,11,11,11,11,11,2,2,2,2", States(Ids(2)))
            ' Seven paid months, 3 + 4, give 7 × 9,900 = 69,300. The suspended months stay 0
            ' rather than blank, because Seed wrote 0 there.
            Assert.Equal("9900,9900,9900,0,0,0,0,0,9900,9900,9900,9900=69300", Pay(Ids(2)))
            ' TEISHI_FLG_9 is null or empty after resumption, where Seed had written 1.
            Assert.Equal("", Value("SELECT ifnull(TEISHI_FLG_9,'') FROM T_JKSDAITYO_TEISHI WHERE CERTIFICATION_ID='" & Ids(2) & "' AND TARGET_YEAR='2024'"))
            ' the suspension month as the school wrote it in the A-19: a date like the row's others, no time
            Assert.Equal(clsCommon.cnvDateTime("2024/07/01"), Value("SELECT SETVALUE3 FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='" & Ids(2) & "' AND APPLY_KUBUN='03'"))
            Dim files = Printed(frm)
            Assert.Contains(files, Function(f) f.StartsWith("帳票_支給再開者一覧_"))
            Dim notice = PdfText(files.Single(Function(f) f.StartsWith("帳票_支給再開通知_")))
            Assert.Contains("令和6年7月", notice)            ' 支給停止年月, from the school's earlier 支給停止
            Assert.Contains("令和6年12月", notice)           ' 再開年月
            Assert.DoesNotContain("私立学校担当課", notice)     ' a prefecture-run school's notice gives the public office only
        End Using
    End Sub

    ''' <summary>
    ''' Cancels a registered loss with a round trip. The prefecture registers the loss and answers
    ''' with an A-12; the school imports that answer and applies 資格消滅取消; the prefecture then
    ''' restores the ledger as it was before the loss.
    ''' </summary>
    <Fact>
    Public Sub CancellationRestoresTheLedgerOfBeforeTheLoss()
        AtSchool(Sub() SchoolApplies(Loss(0, 9)))
        Using New MsgCatcher
            ' Only the A-12 this writes matters; the form is closed straight away.
            Registers(Of frmPRMD010001)().Close()
        End Using
        ' the school takes in the A-12, then applies for the cancellation with its 消滅前情報
        Dim sent = AtSchool(Sub()
                                Using New MsgCatcher
                                    ' Runs inside AtSchool, so the first Handover has already put
                                    ' the A-12 in the school's input folder for this import.
                                    Dim j40 = Registers(Of frmSCMD030001)()
                                    j40.Close()
                                End Using
                                SchoolApplies(Change(0, "資格消滅取消", Sub(d) d.dgvEdit4(4, 0).Value = "転学取りやめ"))
                            End Sub)
        Assert.Single(sent, Function(f) f.EndsWith("_A-13.csv"))
        ' Back on the prefecture's copy, the student is still "81" from the first registration
        ' until the A-13 is registered.
        Assert.Equal("81", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'"))
        Using New MsgCatcher
            Dim frm = Registers(Of frmPRMD050001)()
            Assert.Equal(1, frm.dgvList.Rows.Count)
        End Using
        Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'"))
        Assert.Equal("2,2,2,2,2,2,2,2,2,2,2,2", States(Ids(0)))
        Assert.Equal("9900,9900,9900,9900,9900,9900,9900,9900,9900,9900,9900,9900=118800", Pay(Ids(0)))
        ' No ledger rows for a later year remain for the restored student.
        Assert.Equal("0", Value("SELECT count(*) FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID='" & Ids(0) & "' AND TARGET_YEAR>'2024'"))
        ' The newest application for the student is the cancellation, with kind 11 and status 2.
        Assert.Equal("11|2", Value("SELECT APPLY_KUBUN||'|'||STATUS FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='" & Ids(0) & "' ORDER BY SERIAL_NUMBER DESC LIMIT 1"))
        Assert.Equal("11", Value("SELECT SYORI_KBN FROM T_STATE_MANAGE ORDER BY SERIAL_NUMBER DESC LIMIT 1"))
    End Sub

    ''' <summary>
    ''' A name and address change and a fee change, confirmed together, travel in one A-14. The fee
    ''' change recalculates pay from October, and the amounts from before the change are kept aside.
    ''' </summary>
    <Fact>
    Public Sub NameAndFeeChangesAreRegistered()
        Dim sent = AtSchool(Sub() SchoolApplies(
            Change(0, "変更届", Sub(d)
                                  d.dgvEdit1(3, 0).Value = "生徒　一郎"
                                  d.dgvEdit1(4, 0).Value = "せいと　いちろう"
                                  d.dgvEdit2(0, 0).Value = "東京都渋谷区"
                              End Sub),
            Change(3, "授業料変更", Sub(d)
                                    d.dgvEdit3(1, 0).Value = 9000
                                    d.dgvEdit3(2, 0).Value = 1000
                                    d.dgvEdit4(1, 0).Value = New Date(2024, 10, 1)
                                End Sub)))
        Assert.Single(sent, Function(f) f.EndsWith("_A-14.csv"))
        Using New MsgCatcher
            Dim frm = Registers(Of frmPRMD040001)()
            Assert.Equal(2, frm.dgvList.Rows.Count)
        End Using
        Assert.Equal("生徒　一郎|東京都渋谷区", Value("SELECT NAME||'|'||ADDRESS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'"))
        ' The planned pay is fee minus reduction: 9,000 − 1,000 = 8,000.
        Assert.Equal("9000|1000|8000", Value("SELECT FEES||'|'||REDUCE_AMOUNT||'|'||PLAN_PAY_AMOUNT FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(3) & "'"))
        ' Positions 1–6 (April–September) keep 9,900 and positions 7–12 pay 8,000, so 59,400 +
        ' 48,000 = 107,400.
        Assert.Equal("9900,9900,9900,9900,9900,9900,8000,8000,8000,8000,8000,8000=107400", Pay(Ids(3)))
        ' Holds the seeded amounts from before the change: 9,900 for April and 118,800 for the
        ' year.
        Assert.Equal("9900|118800", Value("SELECT PAY_AMOUNT_1||'|'||PAY_TOTAL FROM T_SHINSEIINFO_BEF_KINGAKU WHERE CERTIFICATION_ID='" & Ids(3) & "'"))
        Assert.Equal("05|2", Value("SELECT SYORI_KBN||'|'||trim(STATUS) FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=3"))
        ' Ids(2) is excluded because its seeded serial-2 application also has status '2'.
        Assert.Equal("05|07", Value("SELECT group_concat(APPLY_KUBUN,'|') FROM T_SHINSEIINFO WHERE SERIAL_NUMBER=2 AND STATUS='2' AND CERTIFICATION_ID<>'" & Ids(2) & "'"))
    End Sub

    <Fact>
    Public Sub FeeAndReductionTypedWithTheMonthSuffixAreComparedAsAmounts()
        ' the grid takes "10000月" as 10000; a reduction of 9,000 below a fee of 10,000 is a valid change
        Dim sent = AtSchool(Sub() SchoolApplies(
            Change(3, "授業料変更", Sub(d)
                                    ' the columns the kind opens, as picking it in the combo does
                                    d.GetType().GetMethod("setDgvReadOnlyColumnWithEvent", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d, Nothing)
                                    ' Typing through the editing control runs the grid's own
                                    ' parsing of "月"-suffixed text, which setting Value directly,
                                    ' as the other tests do, would bypass.
                                    For Each typed In {Tuple.Create(1, "10000月"), Tuple.Create(2, "9000月")}
                                        d.dgvEdit3.CurrentCell = d.dgvEdit3(typed.Item1, 0)
                                        d.dgvEdit3.BeginEdit(True)
                                        d.dgvEdit3.EditingControl.Text = typed.Item2
                                        d.dgvEdit3.EndEdit()
                                    Next
                                    d.dgvEdit4(1, 0).Value = New Date(2024, 10, 1)
                                End Sub)))
        ' The A-14 is written only if the dialog accepted the 10,000/9,000 pair, so its presence
        ' is the whole check.
        Assert.Single(sent, Function(f) f.EndsWith("_A-14.csv"))
    End Sub

    ''' <summary>
    ''' One MsgCatcher collects messages across four refused imports. After each one, the test
    ''' checks the database or file state that must be left untouched.
    ''' </summary>
    <Fact>
    Public Sub ImportRefusesMissingFileUnknownStudentOlderApplicationAndQuotedRow()
        Using msgs As New MsgCatcher
            ' no A-10 at all
            Registers(Of frmPRMD010001)().Close()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD010001", "MSG_002")))
            ' an A-17 of a student the prefecture does not know
            Dim a17 = AtSchool(Sub() SchoolApplies(FromMonth(0, "支給停止", 10)))(0)
            Dim path17 = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", a17)
            ' Replacing the ID with one that was never seeded makes the import meet an unknown
            ' student. The file is read and written in code page 932 so that the rest of the text
            ' is unchanged.
            File.WriteAllText(path17, File.ReadAllText(path17, Encoding.GetEncoding(932)).Replace(Ids(0), "1302000299999"), Encoding.GetEncoding(932))
            Registers(Of frmPRMD020001)().Close()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD020001", "MSG_014", "1302000299999")))
            ' A refused file stays in the input folder, so it is deleted by hand before the next
            ' import, which would otherwise read it too.
            Assert.True(File.Exists(path17))
            File.Delete(path17)
            ' an A-19 older than the application the prefecture already holds for that student
            Dim a19 = AtSchool(Sub() SchoolApplies(FromMonth(2, "支給再開", 12)))(0)
            Dim path19 = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", a19)
            Dim lines = File.ReadAllLines(path19, Encoding.GetEncoding(932))
            Dim f = lines(3).Split(ControlChars.Tab)
            ' Field 35 of the first record is set to "1", and the import then reports MSG_013 for
            ' Ids(2) with that value.
            f(35) = "1"
            lines(3) = String.Join(ControlChars.Tab, f)
            File.WriteAllLines(path19, lines, Encoding.GetEncoding(932))
            Registers(Of frmPRMD030001)().Close()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("clsCsvCommon", "MSG_013", Ids(2), "1")))
            ' The seeded suspended student keeps status "11", so nothing was registered.
            Assert.Equal("11", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(2) & "'"))
            File.Delete(path19)
            ' an A-10 whose record begins with a double quote
            Dim a10 = AtSchool(Sub() SchoolApplies(Loss(1, 9)))(0)
            Dim path10 = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", a10)
            lines = File.ReadAllLines(path10, Encoding.GetEncoding(932))
            ' A double quote is put in front of the whole first record.
            lines(3) = """" & lines(3)
            File.WriteAllLines(path10, lines, Encoding.GetEncoding(932))
            Dim frm = Registers(Of frmPRMD010001)()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD010001", "MSG_015")))
            ' After the refused import the confirm button is hidden, so this file cannot be
            ' registered.
            Assert.False(frm.btnDecide.Visible)
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(1) & "'"))
        End Using
    End Sub

    ''' <summary>
    ''' Confirm is refused twice, first for an empty document number and then for one that is too
    ''' long. Neither refusal writes the loss or makes a backup.
    ''' </summary>
    <Fact>
    Public Sub ConfirmNeedsADocumentNumberOfAtMost40Bytes()
        AtSchool(Sub() SchoolApplies(Loss(0, 9)))
        Using msgs As New MsgCatcher
            Dim frm = Registers(Of frmPRMD010001)("")
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD010001", "MSG_007", "文書番号")))
            ' Twenty-one "号" are 42 bytes in code page 932, the two-byte encoding these CSVs use,
            ' which is just over 40; twenty would be exactly 40.
            frm.txtCBunSyoNoOk.Text = New String("号"c, 21)
            Click(frm, "btnDecide")
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD010001", "MSG_008", "文書番号", "40")))
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'"))
            ' Holds when the backup folder is absent or has no file for this database.
            Assert.False(Directory.Exists(Path.Combine(TestEnv.DataDir, "DB", "BackUp")) AndAlso
                         Directory.GetFiles(Path.Combine(TestEnv.DataDir, "DB", "BackUp"), Path.GetFileNameWithoutExtension(_db) & "_*").Any())
        End Using
    End Sub

    ''' <summary>
    ''' Each registration checks the kind and the current status of every row before writing
    ''' anything.
    ''' </summary>
    <Fact>
    Public Sub RegistrationsTakeOnlyTheirOwnKindAndState()
        ' 支給情報変更登録 takes 05/07 only: an A-14 carrying a 支給停止 is refused
        Dim a14 = AtSchool(Sub() SchoolApplies(Change(0, "変更届", Sub(d) d.dgvEdit2(0, 0).Value = "東京都渋谷区")))(0)
        Dim path14 = Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", a14)
        Dim lines = File.ReadAllLines(path14, Encoding.GetEncoding(932))
        Dim f = lines(3).Split(ControlChars.Tab)
        ' Field 37 of the first record is rewritten to "02", which the assert comments above
        ' describe as the 支給停止 kind.
        f(37) = "02"
        lines(3) = String.Join(ControlChars.Tab, f)
        File.WriteAllLines(path14, lines, Encoding.GetEncoding(932))
        Using msgs As New MsgCatcher
            Registers(Of frmPRMD040001)().Close()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD040001", "MSG_018", Ids(0))))
            ' The name is still as seeded, so the address change in the same file was not applied
            ' either.
            Assert.Equal("生徒　1", Value("SELECT NAME FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & Ids(0) & "'"))
        End Using
        ' 資格消滅取消 only restores a student whose eligibility is lost (81)
        AtSchool(Sub() SchoolApplies(Loss(0, 9)))
        Using New MsgCatcher
            Registers(Of frmPRMD010001)().Close()
        End Using
        AtSchool(Sub()
                     Using New MsgCatcher
                         Registers(Of frmSCMD030001)().Close()
                     End Using
                     ' The reason is left empty; this case checks only the status rule.
                     SchoolApplies(Change(0, "資格消滅取消", Sub(d) d.dgvEdit4(4, 0).Value = ""))
                 End Sub)
        ' This runs after AtSchool has restored the prefecture copy, so setting status "2" there
        ' makes the cancellation meet a student who is no longer "81".
        Sql("UPDATE T_JKSDAITYO_BASE SET CERTIFICATE_STATUS='2' WHERE CERTIFICATION_ID='" & Ids(0) & "'")
        Using msgs As New MsgCatcher
            Registers(Of frmPRMD050001)().Close()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRMD050001", "MSG_018", Ids(0))))
            ' March (position 12) stays "81", so the refused cancellation restored nothing.
            Assert.Equal("81", Value("SELECT JUKYU_STATE_12 FROM T_JKSDAITYO_STATE WHERE CERTIFICATION_ID='" & Ids(0) & "' AND TARGET_YEAR='2024'"))
        End Using
    End Sub
End Class
