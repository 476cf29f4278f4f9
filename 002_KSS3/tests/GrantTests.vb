' School build: grant application, its decision, change-grant application and its decision, performance
' report and its decision, each through its screen's own buttons on a school database laid as the eligibility jobs
' leave it; the prefecture's decision files are written the way the prefecture build writes them.
Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>
''' Each xUnit test gets a fresh instance, so the constructor rebuilds the same school database and
''' session before every test, and Dispose closes whatever forms the test left open and puts the
''' thread culture back.
''' </summary>
Public Class GrantTests
    Implements IDisposable

    ''' <summary>
    ''' These codes match the literal '013','04','0004','01' values in the rows inserted below, so
    ''' the screens under test find those rows as belonging to the current school.
    ''' </summary>
    Private Const TDFK As String = "013", SYU As String = "04", SCHOOL As String = "0004", COURSE As String = "01"
    Private Const NENDO As Integer = 2026
    Private ReadOnly _db As String
    ''' <summary>
    ''' The field initializer runs before the constructor body switches the culture, so this holds
    ''' the culture to restore in Dispose.
    ''' </summary>
    Private ReadOnly _culture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        TestEnv.Reset()
        ' the program reads the dates of its date pickers back with CDate, as on the Japanese Windows it was made for
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP")
        ' Threads created from here on also start in ja-JP, not only the test thread.
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        clsCommon.subSetCommonInfo("令和8年度", SCHOOL, SYU, COURSE, "サンプル学園高等学校", TDFK, NENDO)
        clsCommon.setWarekiMaster()
        clsCommon.setCodeMaster()
        clsCommon.setTDFKMaster()
        clsCommon.setSettishaMaster()
        clsCommon.setSchoolMaster()
        clsCommon.setReportMaster()
        _db = clsCommon.getSchoolFilePath()
        ' The template database overwrites the school file each time, so no test sees rows written
        ' by an earlier one.
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), _db, True)
        ' The state row of serial 1, SYORI_KBN 01, status 3 is why every States() assertion starts
        ' with "1:01:3"; later steps append rows 2 and 3.
        Sql("INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SERIAL_NUMBER,DELETE_FLG,SYORI_KBN,MODIFY_TIMES,STATUS) VALUES ('013','04','0004','01','2026',1,0,'01',0,'3')")
        Student("0130400040001", "山田　一郎", 12, 4950)    ' 12 months x (9,900 + 1.5倍 4,950) = 178,200
        Student("0130400040002", "鈴木　花子", 6, 0)        ' 6 months x 9,900 = 59,400, then 消滅
        Student("0130400040003", "佐藤　三郎", 0, 0)        ' 不認可: not in the grant
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is copied first because closing a form removes it from OpenForms while the loop
        ' is still walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Thread.CurrentThread.CurrentCulture = _culture
        CultureInfo.DefaultThreadCurrentCulture = Nothing
    End Sub

#Region "setup"

    ''' <summary>
    ''' Each statement opens its own connection and commits at once, so the forms, which read the
    ''' file through their own connections, see the rows straight away.
    ''' </summary>
    Private Sub Sql(sql As String)
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & _db)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The scalar comes back as text, so assertions compare strings such as "2" for a count or
    ''' "237600" for an amount.
    ''' </summary>
    Private Function Value(sql As String) As String
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & _db)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                Return Convert.ToString(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The month is the outer loop and the suffix the inner one, so Cols("#_AMOUNT_",
    ''' {"FEES","REDUCE"}) gives FEES_AMOUNT_1,REDUCE_AMOUNT_1,FEES_AMOUNT_2,… up to 12. Without
    ''' suffixes the prefix passes through unchanged, giving JUKYU_STATE_1 … JUKYU_STATE_12.
    ''' </summary>
    Private Shared Function Cols(prefix As String, Optional suffixes As String() = Nothing) As String
        Return String.Join(",", Enumerable.Range(1, 12).SelectMany(Function(m) If(suffixes, {""}).Select(Function(s) prefix.Replace("#", s) & m)))
    End Function

    ''' <summary>A student as the certified eligibility application leaves it: ledger rows of the year with 受給状態 2 for
    ''' the first <paramref name="months"/> months (81 after them; 99 all year when 0), 9,900 a month plus
    ''' <paramref name="add"/> (加算 1.5倍) and the 01 application of school serial 1.</summary>
    Private Sub Student(id As String, name As String, months As Integer, add As Integer)
        ' These are the shared leading values for the three ledger tables, whose column lists all
        ' begin CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG.
        Dim key = "'" & id & "','2026',0,"
        ' CERTIFICATE_STATUS is 99 for months 0, 2 for a full 12 months and 81 otherwise; with
        ' months 6 the second student gets 81.
        Sql("INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,NAME,COURSE,FEES,REDUCE_AMOUNT,PLAN_PAY_AMOUNT,SCHOOL_SYU,SCHOOL_ID,DELETE_FLG,CREDIT_FLAG,CERTIFICATE_STATUS,START_DT,ZANKIKAN) VALUES ('" &
            id & "','" & name & "','01',30000,0," & (9900 + add) & ",'04','0004',0,0,'" & If(months = 0, "99", If(months = 12, "2", "81")) & "','2026-04-01 00:00:00',36)")
        ' Month m gets '2' while m ≤ months and '81' after that. With months 6, columns 1–6 hold
        ' '2' and 7–12 hold '81'; with months 0, all twelve hold '99'.
        Sql("INSERT INTO T_JKSDAITYO_STATE (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & Cols("JUKYU_STATE_") & ") VALUES (" & key &
            String.Join(",", Enumerable.Range(1, 12).Select(Function(m) If(months = 0, "'99'", If(m <= months, "'2'", "'81'")))) & ")")
        Sql("INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,DELETE_FLG,APPLY_KUBUN,START_YM,STATUS,SCHOOL_SERIAL_NUMBER) VALUES ('" & id & "',1,0,'01','2026-04-01 00:00:00','3',1)")
        ' A student with 0 months gets no KASAN or DETAIL rows, which is why only two students and
        ' eight grid lines appear after 集計.
        If months = 0 Then Return
        Sql("INSERT INTO T_JKSDAITYO_KASAN (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & Cols("KASAN_KBN_") & ") VALUES (" & key &
            String.Join(",", Enumerable.Repeat(If(add > 0, "'3'", "'2'"), 12)) & ")")
        ' Each month yields five values in the same FEES, REDUCE, PAY, ADD, TOTAL order that Cols
        ' lists, or five NULLs after the last paid month. ALL_TOTAL is months × (9,900 + add).
        Sql("INSERT INTO T_JKSDAITYO_DETAIL (CERTIFICATION_ID,TARGET_YEAR,DELETE_FLG," & Cols("#_AMOUNT_", {"FEES", "REDUCE", "PAY", "ADD", "TOTAL"}) & ",ALL_TOTAL) VALUES (" & key &
            String.Join(",", Enumerable.Range(1, 12).Select(Function(m) If(m <= months, "30000,0,9900," & add & "," & (9900 + add), "NULL,NULL,NULL,NULL,NULL"))) & "," & months * (9900 + add) & ")")
    End Sub

    ''' <summary>
    ''' The form is shown modeless and the queue is pumped once so its Load handlers have run before
    ''' the test touches its controls.
    ''' </summary>
    Private Shared Function Open(Of T As {Form, New})() As T
        Dim f As New T
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Presses a button, answering OK to every message box it shows; returns their texts.</summary>
    Private Shared Function Press(btn As Button) As List(Of String)
        Using msgs As New MsgCatcher
            btn.PerformClick()
            ' Pumping the queue lets work posted by the click finish before the captured texts are
            ' read.
            Application.DoEvents()
            Return msgs.Texts
        End Using
    End Function

    ''' <summary>
    ''' Only the first line of the message, with trailing blanks removed, is kept, so tests can
    ''' check it with Contains against the captured texts.
    ''' </summary>
    Private Shared Function Msg(form As String, id As String) As String
        Return clsMsgCommon.GetMessage(form, id, "", "", "").Split(ControlChars.Lf)(0).TrimEnd()
    End Function

    ''' <summary>Runs <paramref name="click"/>, which opens a dialog of type T modally, and works that dialog with
    ''' <paramref name="drive"/>.</summary>
    Private Shared Sub WithDialog(Of T As Form)(click As Action, drive As Action(Of T))
        ' The click blocks inside the dialog's modal loop, and the WinForms timer still ticks on
        ' the UI thread inside that loop. The tick finds the dialog, runs drive, then closes it,
        ' which ends ShowDialog and lets click() return. busy stops a re-entrant tick while drive
        ' pumps messages through Press.
        Dim busy = False
        Using tm As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler tm.Tick,
                Sub()
                    Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                    If busy OrElse dlg Is Nothing Then Return
                    busy = True
                    drive(dlg)
                    ' Closing here ends the modal loop when drive left the dialog open; without it
                    ' click() would never return.
                    If Not dlg.IsDisposed Then dlg.Close()
                    busy = False
                End Sub
            tm.Start()
            ' The Using disposes the timer once click() returns, so no later tick can grab a
            ' dialog belonging to another step.
            click()
        End Using
    End Sub

    ''' <summary>Clicks a grid's button cell the way the mouse does (the grid raises CellContentClick).</summary>
    Private Shared Sub ClickCell(dgv As DataGridView, row As Integer)
        ' A cell has no PerformClick, so the protected OnCellContentClick is invoked through
        ' reflection on column 0 of the given row.
        GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(dgv, {New DataGridViewCellEventArgs(0, row)})
    End Sub

    ''' <summary>Presses ファイル出力 and then PDF出力 in the report dialog; returns the report files written.</summary>
    Private Shared Function Printed(btn As Button) As String()
        ' The report dialog opens modally from btn and its PDF button is pressed inside it.
        WithDialog(Of frmCMFP010001)(Sub() Press(btn), Sub(d) Press(d.btnOutPDF))
        ' Every file in the report folder is returned, not only new ones, so callers pick theirs
        ' by name with Single.
        Return Directory.GetFiles(clsDefine._strConfReportOutFolder)
    End Function

    Private Shared Function PdfText(file As String) As String
        ' pdftotext must be on the PATH. -layout keeps each printed line's columns together, and
        ' "-" sends the text to standard output, which is read to the end before the process is
        ' disposed.
        Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>The CSV lines the school build wrote into CSVOut\folder with the given suffix.</summary>
    Private Shared Function OutCsv(folder As String, suffix As String) As String()()
        ' Single requires exactly one match. "*_B-11.csv" does not match "_B-11D.csv", so the
        ' application file and the withdrawal file are told apart.
        Dim file = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, folder), "*" & suffix).Single()
        ' Code page 932 is Shift-JIS. Each line is split on tabs, so index 3 is the first line
        ' after header, founder and school.
        Return IO.File.ReadAllLines(file, Encoding.GetEncoding(932)).Select(Function(l) l.Split(ControlChars.Tab)).ToArray()
    End Function

    ''' <summary>Writes a decision CSV into CSVIn\folder as the prefecture build writes it (Shift-JIS, tab separated,
    ''' named with the school's 15-digit prefix): header, founder, school, then <paramref name="rows"/>.</summary>
    Private Shared Function PutCsv(folder As String, suffix As String, serial As Integer, modify As Integer, ParamArray rows As String()) As String
        ' The name repeats the header's leading field plus the suffix, so two calls with the same
        ' folder and suffix write the same file.
        Dim file = Path.Combine(clsDefine._strConfCsvInFolder, folder, "01304000401202620261220100000" & suffix)
        ' The serial and modify fields of the header are what the import checks against the
        ' school's state rows, as DecisionImportsCheckTheApplicationSerialAndRevision shows.
        Dim lines = {String.Join(vbTab, "01304000401202620261220100000", "2026/12/20", NENDO, serial, modify),
                     String.Join(vbTab, "0", "013", "4", "0001", "学校法人サンプル学園", "理事長", "理事　花子", "150-0001", "東京都渋谷区", "四丁目4番", ""),
                     String.Join(vbTab, "0", "013", "04", "0004", "01", "サンプル学園高等学校", "4", "0001", "校長", "校長　四郎", "東京都渋谷区", "四丁目4番", "", "30000", "10000", "1")}
        IO.File.WriteAllLines(file, lines.Concat(rows), Encoding.GetEncoding(932))
        Return file
    End Function

    ''' <summary>B-13 / B-20: the grant row (application round, amounts), the past-year row and the notice row.</summary>
    Private Shared Function PutDecision(folder As String, suffix As String, serial As Integer, modify As Integer, times As Integer, apply As Integer, decide As Integer) As String
        ' The grant row carries the application round, both document numbers, two dates, and then
        ' the applied and decided amounts. The past-year row's 8,000 becomes the decided past-year
        ' amount.
        Return PutCsv(folder, suffix, serial, modify,
                      String.Join(vbTab, "1", times, "kyo-100", "ken-200", "2026/12/14", "2026/12/20", "2", apply, decide),
                      String.Join(vbTab, "1", "10000", "8000", "過年度一部減額"),
                      String.Join(vbTab, "1", "2026/12/20", "ken-200"))
    End Function

    ''' <summary>The grant decision as a user does it: 集計, document number, past-year amount 10,000 and 確定.</summary>
    Private Function Apply() As frmSCGD010001
        ' 集計 must come before the document number and past-year amount are typed, and a missing
        ' document number makes 確定 refuse. The form stays open so callers can inspect it or Close
        ' it.
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnSum)
        f.txtCBunSyoNo.Text = "kyo-100"
        f.txtKanendoSum.Text = "10000"
        Press(f.btnDecide)
        Return f
    End Function

    ''' <summary>The decision import as a user does it: the prefecture decided 230,000 (+ past-year 8,000) on application round 1
    ''' (school serial 2, revision 1).</summary>
    Private Sub Decided()
        ' Serial 2 is the state row that Apply's 確定 adds, and revision 1 matches its modify count;
        ' the import moves it from status 1 to 3.
        PutDecision("07_交付決定_県_学校", "_B-13.csv", 2, 1, 1, 237600, 230000)
        Dim f = Open(Of frmSCGD030001)()
        Press(f.btnCsvIn)
        Press(f.btnDecide)
        f.Close()
    End Sub

    Private Function States() As String
        ' Each row reads serial:SYORI_KBN:STATUS, space separated in serial order, e.g. "1:01:3
        ' 2:08:1" after Apply.
        Return Value("SELECT group_concat(SERIAL_NUMBER || ':' || SYORI_KBN || ':' || STATUS, ' ') FROM (SELECT * FROM T_STATE_MANAGE ORDER BY SERIAL_NUMBER)")
    End Function

#End Region

    <Fact>
    Public Sub SumTotalsMonthsTimesMonthlyAmountsPerStudentAndOverall()
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnSum)
        ' The third student, not in the grant, adds no lines, so row 4 is the first line of the
        ' second student.
        Assert.Equal(8, f.dgvRegister.Rows.Count)                     ' 4 lines for each certified student
        Assert.Equal("0130400040002", f.dgvRegister.Rows(4).Cells("CERTIFICATION_ID").Value)
        Assert.Equal("\178,200", f.dgvRegister.Rows(0).Cells("APPLY_SUM").FormattedValue)
        Assert.Equal("\118,800", f.dgvRegister.Rows(0).Cells("NENKAN").FormattedValue)     ' 基準額 12 x 9,900
        Assert.Equal("\59,400", f.dgvRegister.Rows(4).Cells("APPLY_SUM").FormattedValue)   ' 6 x 9,900
        Assert.Equal("2人", f.txtStudentNum.Text)
        ' 178,200 + 59,400 = 237,600.
        Assert.Equal("\237,600", f.txtApplyAmount.Text)
    End Sub

    <Fact>
    Public Sub DetailDialogCarriesTheRemarkIntoTheApplication()
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnSum)
        Dim closed = False
        ' Clicking the button cell on row 4 opens the detail dialog for the second student.
        WithDialog(Of frmSCGD010002)(Sub() ClickCell(f.dgvRegister, 4),
                                     Sub(d)
                                         d.dgvEdit5.Rows(0).Cells(0).Value = "途中消滅"
                                         d.btnDecideEnd.PerformClick()                 ' 反映 closes the dialog
                                         ' Visibility is read inside the tick, before WithDialog's
                                         ' own Close could hide the dialog.
                                         closed = Not d.Visible
                                     End Sub)
        Assert.True(closed)
        Assert.Equal("途中消滅", f.dgvRegister.Rows(4).Cells("BIKOU").Value)
        f.txtCBunSyoNo.Text = "kyo-100"
        Press(f.btnDecide)
        ' The remark typed in the dialog reaches the stored personal row only through 確定.
        Assert.Equal("途中消滅", Value("SELECT BIKOU FROM T_KOJINKOUFUINFO WHERE CERTIFICATION_ID='0130400040002'"))
    End Sub

    <Fact>
    Public Sub StoreAndRestoreBringBackTheDraft()
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnSum)
        f.txtCBunSyoNo.Text = "kyo-100"
        ' 保存 writes the draft into the work table, one row for each of the two students, before 戻す
        ' reads it back.
        Assert.Contains(Msg("frmSCGD010001", "MSG_003"), String.Join("|", Press(f.btnStore)))
        Assert.Equal("2", Value("SELECT count(*) FROM W_KOJINKOUFUINFO"))
        Press(f.btnClear)
        Assert.Equal(0, f.dgvRegister.Rows.Count)
        Press(f.btnRestore)
        Assert.Equal(8, f.dgvRegister.Rows.Count)
        Assert.Equal("kyo-100", f.txtCBunSyoNo.Text)
        Assert.Equal("\237,600", f.txtApplyAmount.Text)
    End Sub

    <Fact>
    Public Sub DecideStoresTheApplicationWithThePastYearAmountAndWritesB11()
        Dim f = Apply()
        ' 確定 appends state row 2 with SYORI_KBN 08, status 1, and leaves row 1 unchanged.
        Assert.Equal("1:01:3 2:08:1", States())
        Assert.Equal("\247,600", f.txtApplySum.Text)                ' 237,600 + past-year 10,000
        Assert.Equal("237600", Value("SELECT APPLY_KINGAKU FROM T_KOUFUINFO WHERE APPLY_TIMES=1"))
        Assert.Equal("10000", Value("SELECT APPLY_KINGAKU FROM T_KANENDO_SIKYU_INFO WHERE APPLY_TIMES=1"))
        ' The rows come in student order. The first is 178,200 total, 118,800 base (12 × 9,900)
        ' and 59,400 addition (12 × 4,950). The second has 59,400 both ways and no addition, which
        ' IFNULL turns into an empty field.
        Assert.Equal("178200:118800:59400,59400:59400:", Value("SELECT group_concat(DECIDE_SUM || ':' || DECIDE_BASE_SUM || ':' || IFNULL(DECIDE_ADDA_SUM, ''))" &
                                                               " FROM (SELECT * FROM T_KOJINKOUFUINFO WHERE APPLY_TIMES=2 ORDER BY CERTIFICATION_ID)"))   ' 1.5倍 12 x 4,950
        Assert.Equal("2", Value("SELECT count(*) FROM T_KAKUTEIRECORD WHERE APPLY_KUBUN='08'"))
        Dim csv = OutCsv("06_交付申請_学校_県", "_B-11.csv")
        ' Six lines are header, founder, school, the grant line and two more after it.
        Assert.Equal(6, csv.Length)
        Assert.Equal({"1", "1", "kyo-100"}, csv(3).Take(3))          ' round 1, document number
        Assert.Equal({"2", "237600", "10000"}, csv(3).Skip(4).Take(3))
        ' Field 59 of the line after the grant line carries 178,200, the first student's total.
        Assert.Equal("178200", csv(4)(59))
    End Sub

    <Fact>
    Public Sub DecideWithoutDocumentNumberIsRefused()
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnSum)
        Assert.Contains(Msg("frmSCGD010001", "MSG_018"), String.Join("|", Press(f.btnDecide)))
        ' The refusal leaves the state rows unchanged and writes no B-11 file.
        Assert.Equal("1:01:3", States())
        Assert.Empty(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "06_交付申請_学校_県")))
    End Sub

    <Fact>
    Public Sub WithdrawRemovesTheApplicationAndWritesB11D()
        Dim f = Apply()
        Assert.Contains(Msg("frmSCGD010001", "MSG_027"), String.Join("|", Press(f.btnCancel)))
        Assert.Equal("1:01:3", States())
        ' Withdrawal deletes the grant row, the personal rows and the 08 applications, and drops
        ' state row 2.
        Assert.Equal("0", Value("SELECT (SELECT count(*) FROM T_KOUFUINFO) + (SELECT count(*) FROM T_KOJINKOUFUINFO) + (SELECT count(*) FROM T_SHINSEIINFO WHERE APPLY_KUBUN='08')"))
        Assert.Equal(3, OutCsv("06_交付申請_学校_県", "_B-11D.csv").Length)      ' header, founder, school
    End Sub

    <Fact>
    Public Sub DisplayShowsTheStoredApplicationAndPrintsItsBreakdown()
        ' The first form decides and is closed, so the second one has to load the stored
        ' application through 表示.
        Apply().Close()
        Dim f = Open(Of frmSCGD010001)()
        Press(f.btnDisp)
        Assert.Equal(8, f.dgvRegister.Rows.Count)
        Assert.Equal("kyo-100", f.txtCBunSyoNo.Text)
        Assert.Equal("\247,600", f.txtApplySum.Text)
        Dim pdf = Printed(f.btnFileOut).Single(Function(p) p.Contains("交付申請書（別添１）"))
        Dim text = PdfText(pdf)
        Assert.Contains("山田", text)
        ' Because . does not cross line breaks, the three amounts must come out in this order on a
        ' single text line, which -layout keeps.
        Assert.Matches("237,600円.*10,000円.*247,600円", text)
    End Sub

    <Fact>
    Public Sub DecisionImportStoresTheDecidedAmounts()
        Apply().Close()
        Decided()
        Assert.Equal("1:01:3 2:08:3", States())
        Assert.Equal("230000", Value("SELECT DECIDE_KINGAKU FROM T_KOUFUINFO WHERE APPLY_TIMES=1"))
        Assert.Equal("8000", Value("SELECT DECIDE_KINGAKU FROM T_KANENDO_SIKYU_INFO WHERE APPLY_TIMES=1"))
        ' An imported file is moved into 99_取込済みCSV, leaving exactly one file there.
        Assert.Single(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvInFolder, "07_交付決定_県_学校", "99_取込済みCSV")))
    End Sub

    <Fact>
    Public Sub DecisionImportsCheckTheApplicationSerialAndRevision()
        Apply().Close()
        Dim f = Open(Of frmSCGD030001)()
        ' No state row has serial 9, so the import refuses with MSG_012 and leaves the file in
        ' place.
        Dim file = PutDecision("07_交付決定_県_学校", "_B-13.csv", 9, 1, 1, 237600, 230000)     ' no application 9
        Assert.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_012", "9", "", ""), Press(f.btnCsvIn).Last())
        Assert.True(IO.File.Exists(file))
        ' The same file name is written again. Revision 2 does not match the modify count 1, which
        ' gives MSG_015.
        PutDecision("07_交付決定_県_学校", "_B-13.csv", 2, 2, 1, 237600, 230000)               ' revision 2 of an application at 1
        Assert.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_015", "2", "2", ""), Press(f.btnCsvIn).Last())
        Assert.False(IO.File.Exists(file))                                                    ' set aside
        Assert.False(f.btnDecide.Visible)
        ' Neither refused import changes state row 2, and 確定 stays hidden.
        Assert.Equal("1:01:3 2:08:1", States())
    End Sub

    <Fact>
    Public Sub GrantAndChangeGrantRefuseEachOther()
        Apply().Close()
        Dim chg = Open(Of frmSCGD020001)()
        ' The change grant is refused while state row 2 is still status 1, and its grid stays
        ' empty.
        Assert.Contains(Msg("frmSCGD020001", "MSG_019"), Press(chg.btnSum).Last())           ' grant not decided yet
        Assert.Equal(0, chg.dgvRegister.Rows.Count)
        Decided()
        Press(chg.btnSum)
        chg.txtCBunSyoNo.Text = "kyo-200"
        Press(chg.btnDecide)
        ' The change-grant 確定 appends row 3 with SYORI_KBN 09.
        Assert.Equal("1:01:3 2:08:3 3:09:1", States())
        Dim f = Open(Of frmSCGD010001)()
        ' With the change grant open, the grant screen's 集計 is refused in turn.
        Assert.Contains(Msg("frmSCGD010001", "MSG_017"), Press(f.btnSum).Last())             ' change-grant open
        Assert.Equal(0, f.dgvRegister.Rows.Count)
    End Sub

    <Fact>
    Public Sub ChangeGrantSumsTheLedgerAgainstTheDecidedGrant_AndStoresTheDraft()
        Apply().Close()
        Decided()
        ' student 2 comes back for July to September after the decision
        Sql("UPDATE T_JKSDAITYO_STATE SET JUKYU_STATE_7='2', JUKYU_STATE_8='2', JUKYU_STATE_9='2' WHERE CERTIFICATION_ID='0130400040002'")
        ' 89,100 = 9 × 9,900, the six original months plus July to September.
        Sql("UPDATE T_JKSDAITYO_DETAIL SET " & String.Join(",", {7, 8, 9}.Select(Function(m) String.Format("FEES_AMOUNT_{0}=30000,REDUCE_AMOUNT_{0}=0,PAY_AMOUNT_{0}=9900,ADD_AMOUNT_{0}=0,TOTAL_AMOUNT_{0}=9900", m))) &
            ",ALL_TOTAL=89100 WHERE CERTIFICATION_ID='0130400040002'")
        Dim f = Open(Of frmSCGD020001)()
        Press(f.btnSum)
        Assert.Equal("\267,300", f.txtChgApplyAmount.Text)          ' 178,200 + 9 x 9,900
        Assert.Equal("\8,000", f.txtKanendoSum.Text)                ' decided past-year amount
        ' 267,300 + 8,000 = 275,300.
        Assert.Equal("\275,300", f.txtChgApplySum.Text)
        Assert.Equal("\238,000", f.txtPreDecideAmount.Text)         ' decided 230,000 + 8,000
        ' 275,300 − 238,000 = 37,300.
        Assert.Equal("\37,300", f.txtBalance.Text)
        Press(f.btnStore)
        Press(f.btnClear)
        Press(f.btnRestore)
        Assert.Equal(8, f.dgvRegister.Rows.Count)
        Assert.Equal("\267,300", f.txtChgApplyAmount.Text)
    End Sub

    <Fact>
    Public Sub ChangeGrantDecideWritesB17_PrintsAndWithdraws()
        Apply().Close()
        Decided()
        Dim f = Open(Of frmSCGD020001)()
        Press(f.btnSum)
        Assert.Contains(Msg("frmSCGD020001", "MSG_020"), Press(f.btnDecide).Last())           ' no document number
        f.txtCBunSyoNo.Text = "kyo-200"
        Press(f.btnDecide)
        Assert.Equal("1:01:3 2:08:3 3:09:1", States())
        Dim csv = OutCsv("14_変更交付_学校_県", "_B-17.csv")
        ' The application round is now 2, after the grant's round 1.
        Assert.Equal({"1", "2", "kyo-200"}, csv(3).Take(3))
        Assert.Contains("237,600円", PdfText(Printed(f.btnFileOut).Single(Function(p) p.Contains("変更交付申請書（別添１）"))))
        Press(f.btnCancel)
        ' Withdrawal removes state row 3 and its 09 applications, and writes a B-20-free
        ' three-line B-17D.
        Assert.Equal("1:01:3 2:08:3", States())
        Assert.Equal("0", Value("SELECT count(*) FROM T_SHINSEIINFO WHERE APPLY_KUBUN='09'"))
        Assert.Equal(3, OutCsv("14_変更交付_学校_県", "_B-17D.csv").Length)
    End Sub

    <Fact>
    Public Sub ChangeDecisionImportStoresTheNewDecidedAmount()
        Apply().Close()
        Decided()
        Dim chg = Open(Of frmSCGD020001)()
        Press(chg.btnSum)
        chg.txtCBunSyoNo.Text = "kyo-200"
        Press(chg.btnDecide)
        ' Serial 3 is the change-grant state row, round 2, with 237,000 decided.
        PutDecision("15_変更交付決定_県_学校", "_B-20.csv", 3, 1, 2, 237600, 237000)
        Dim f = Open(Of frmSCGD040001)()
        Press(f.btnCsvIn)
        Assert.Contains(Msg("frmSCGD040001", "MSG_009"), String.Join("|", Press(f.btnDecide)))
        Assert.Equal("1:01:3 2:08:3 3:09:3", States())
        Assert.Equal("237000", Value("SELECT DECIDE_KINGAKU FROM T_KOUFUINFO WHERE APPLY_TIMES=2"))
    End Sub

    <Fact>
    Public Sub PerformanceSumShowsTheShortfallAgainstTheDecidedGrant_AndStoresTheDraft()
        Apply().Close()
        Decided()
        Dim f = Open(Of frmSCPR010001)()
        Press(f.btnSum)
        Assert.Equal(8, f.dgvList.Rows.Count)
        ' 237,600 is the 178,200 + 59,400 paid under the ledger.
        Assert.Equal("\237,600", f.txtApplyAmount.Text)             ' paid this year
        Assert.Equal("\8,000", f.txtKanendoSum.Text)                ' decided past-year amount
        Assert.Equal("\245,600", f.txtApplySum.Text)
        Assert.Equal("\238,000", f.txtDecideSum.Text)               ' decided grant 230,000 + 8,000
        ' 245,600 − 238,000 = 7,600.
        Assert.Equal("\7,600", f.txtShortSum.Text)                  ' shortfall
        Press(f.btnStore)
        ' 保存 puts the paid amount into the work table W_JISSEIKIINFO.
        Assert.Equal("237600", Value("SELECT JISSEIKI_AMOUNT FROM W_JISSEIKIINFO"))
        Press(f.btnClear)
        Press(f.btnRestore)
        Assert.Equal("\7,600", f.txtShortSum.Text)
    End Sub

    <Fact>
    Public Sub PerformanceDecideWritesX21_PrintsAndWithdraws()
        Apply().Close()
        Decided()
        Dim f = Open(Of frmSCPR010001)()
        Press(f.btnSum)
        Press(f.btnDecide)
        ' The performance report appends row 3 with SYORI_KBN 10.
        Assert.Equal("1:01:3 2:08:3 3:10:1", States())
        Assert.Equal("237600", Value("SELECT JISSEIKI_AMOUNT FROM T_JISSEIKIINFO"))
        Assert.Equal(7, OutCsv("31_実績報告_学校_県", "_X-21.csv").Length)
        Assert.Contains("237,600円", PdfText(Printed(f.btnFileOut).Single(Function(p) p.Contains("実績報告書（別添１）"))))
        ' Withdrawal drops row 3, empties T_JISSEIKIINFO and writes a three-line X-21D.
        Press(f.btnCancel)
        Assert.Equal("1:01:3 2:08:3", States())
        Assert.Equal("0", Value("SELECT count(*) FROM T_JISSEIKIINFO"))
        Assert.Equal(3, OutCsv("31_実績報告_学校_県", "_X-21D.csv").Length)
    End Sub

    <Fact>
    Public Sub PerformanceDecisionImportNeedsADocumentNumberAndConfirms()
        Apply().Close()
        Decided()
        Dim rep = Open(Of frmSCPR010001)()
        Press(rep.btnSum)
        Press(rep.btnDecide)
        ' Each student line has 12 filled fields followed by 54 empty ones, 66 fields in all.
        Dim students = {"0130400040001", "0130400040002"}.Select(
            Function(id) String.Join(vbTab, {"1", id, "4", "2026/12/14", "10", "2026/04/01", "3", "2026/12/25", "ken-300", "kyo-1", "ken-300", ""}.
                Concat(Enumerable.Repeat("", 54))))
        ' Serial 3 is the performance-report state row. The lines are the result row with 237,600,
        ' the past-year row with 8,000, and then the two students.
        PutCsv("32_実績決定_県_学校", "_Y-21.csv", 3, 1,
               {String.Join(vbTab, "1", "ken-300", "2026/12/25", "3", "2", "237600"), String.Join(vbTab, "1", "0", "8000", "8000", "過年度確定")}.Concat(students).ToArray())
        Dim f = Open(Of frmSCPR020001)()
        Press(f.btnCsvIn)
        ' The imported 237,600 plus 8,000 set against the decided 238,000 gives the same 7,600
        ' shortfall.
        Assert.Equal("\7,600", f.txtShortSum.Text)
        ' 確定 is refused until the document number is typed.
        Assert.Contains(Msg("frmSCPR020001", "MSG_014"), Press(f.btnDecide).Last())
        f.txtBunsyoNo.Text = "ken-300"
        Press(f.btnDecide)
        Assert.Equal("1:01:3 2:08:3 3:10:3", States())
        Assert.Equal("ken-300", Value("SELECT BUNSYO_NO FROM T_JISSEIKIINFO"))
    End Sub
End Class
