' School build: certification result, income notification, income result, change notice and change
' application, each through its screen's own buttons on a school database laid as the school's earlier jobs leave it.
Imports System.Text

''' <summary>
''' The constructor gives each test a fresh school database. The helpers in the first region build
''' the rows and CSV files that earlier jobs or the prefecture would leave, and the tests then drive
''' the school screens' buttons. Files are checked by reading them back with the prefecture screens
''' or clsCsvCommon.
''' </summary>
Public Class SchoolResultTests
    Implements IDisposable

    ''' <summary>
    ''' The written file names start with these values followed by the year; for example 013, 04,
    ''' 0004 and 01 plus a four-digit year give the 15-character prefix that the A-10 name regex
    ''' expects.
    ''' </summary>
    Private Const TDFK As String = "013", SYU As String = "04", SCHOOL As String = "0004", COURSE As String = "01"
    Private ReadOnly _nendo As Integer = Date.Now.Year
    ''' <summary>
    ''' Set once in the constructor; every helper and Value use this path.
    ''' </summary>
    Private ReadOnly _db As String

    Public Sub New()
        TestEnv.Reset()
        _db = SelectSchool()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

#Region "the school and what its earlier jobs leave"

    Private Shared Sub Sql(dbFile As String, sql As String)
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & dbFile)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Convert.ToString turns both a missing row (Nothing) and a NULL column (DBNull) into "", so
    ''' an expected "" covers either case.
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

    ''' <summary>The school selection screen's work for the private school of the distributed masters: the masters
    ''' in memory and a fresh school database from the School.db template.</summary>
    Private Function SelectSchool() As String
        ' Unlike ReportTests, no master rows are written here; the set* calls load the masters
        ' into memory after the common info is set.
        clsCommon.subSetCommonInfo(_nendo.ToString(), SCHOOL, SYU, COURSE, "サンプル学園高等学校", TDFK, _nendo)
        clsCommon.setWarekiMaster()
        clsCommon.setCodeMaster()
        clsCommon.setTDFKMaster()
        clsCommon.setSettishaMaster()
        clsCommon.setSchoolMaster()
        clsCommon.setGendoMaster()
        clsCommon.setSyotokuGendoMaster()
        clsCommon.setReportMaster()
        Dim db = clsCommon.getSchoolFilePath()
        ' Overwriting gives every test an empty school database from the template.
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), db, True)
        Return db
    End Function

    ''' <summary>The state-management row of an application round the school has sent.</summary>
    Private Sub Round(serial As Integer, syoriKbn As String)
        ' Each round starts with STATUS '1' and MODIFY_TIMES 1; the confirm tests expect STATUS to
        ' read 3 afterwards.
        Sql(_db, "INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SERIAL_NUMBER,SYORI_KBN,MODIFY_TIMES,STATUS) VALUES ('" &
            TDFK & "','" & SYU & "','" & SCHOOL & "','" & COURSE & "','" & _nendo & "'," & serial & ",'" & syoriKbn & "',1,'1')")
    End Sub

    ''' <summary>What the eligibility application leaves for a student: the 01 and 04 application rows of
    ''' application round <paramref name="round"/>, the ledger base row and the income row.</summary>
    Private Sub Applicant(id As String, name As String, round As Integer, serial As Integer, Optional credit As String = "0")
        ' REGISTER_ID is the id's last four characters, so 1301010001 gets 0001; the student
        ' starts at CERTIFICATE_STATUS 1 with ZANKIKAN 36.
        Sql(_db, "INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,REGISTER_ID,NAME,NAME_KANA,BIRTHDAY,SCHOOL_SYU,SCHOOL_ID,COURSE,CREDIT_FLAG,APPLY_DAY,START_DT,FEES,REDUCE_AMOUNT,ZANKIKAN,CERTIFICATE_STATUS) VALUES ('" &
            id & "','" & Right(id, 4) & "','" & name & "','がくせい　かな','2008-05-01','" & SYU & "','" & SCHOOL & "','" & COURSE & "','" & credit & "','" & _nendo & "-04-01','" & _nendo & "-04-01',9900,0,36,'1')")
        Sql(_db, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,SCHOOL_SERIAL_NUMBER,APPLY_KUBUN,STATUS,START_YM) VALUES ('" & id & "'," & serial & "," & round & ",'01','1','" & _nendo & "-04-01')")
        ' The 04 row takes serial + 1, so the callers space serials by two (1, 3, 5…) to keep them
        ' apart within one student and across students.
        Sql(_db, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,SCHOOL_SERIAL_NUMBER,APPLY_KUBUN,STATUS,START_YM) VALUES ('" & id & "'," & serial + 1 & "," & round & ",'04','1','" & _nendo & "-04-01')")
        ' The income row hangs on the 04 application's serial, with KIKAN_KBN 1 and KASAN_KBN 2.
        Sql(_db, "INSERT INTO T_JKSDAITYO_SYUNYU (CERTIFICATION_ID,SERIAL_NUMBER,TARGET_YEAR,KIKAN_KBN,KASAN_KBN) VALUES ('" & id & "'," & serial + 1 & ",'" & _nendo & "','1','2')")
    End Sub

    ''' <summary>Writes a CSV the way the prefecture build writes it (Shift-JIS, tab separated) into CSVIn\folder,
    ''' named with the school's 15-digit prefix; returns its path.</summary>
    Private Function PutCsv(folder As String, suffix As String, lines As IEnumerable(Of String)) As String
        Dim name As String = Nothing
        ' The name comes back through the argument, and the suffix such as _A-5.csv is appended to
        ' it.
        clsCsvCommon.funcMakeCSVFileName(name)
        Dim file = Path.Combine(clsDefine._strConfCsvInFolder, folder, name & suffix)
        IO.File.WriteAllLines(file, lines, Encoding.GetEncoding(932))
        Return file
    End Function

    Private Function Header(round As Integer) As String
        ' The round goes in the fourth field, so Header(7) names a round for which no state row
        ' exists.
        Return String.Join(vbTab, "file", _nendo & "/06/01", _nendo, round, 1)
    End Function

    ''' <summary>A-5 record: 認定番号, name, result (2 認定 / 99 不認定 / 70 抹消), reason, start, fees, period.</summary>
    Private Function A5Row(id As String, name As String, result As String, Optional reason As String = "") As String
        ' This gives 27 tab-separated fields; the decision day is filled only for result 2, and
        ' the other results leave it empty.
        Return String.Join(vbTab, "1", SCHOOL, id, name, "がくせい　かな", result, reason, "県教第1号", If(result = "2", _nendo & "/05/20", ""),
                           "2008/05/01", "東京都渋谷区", COURSE, _nendo & "/04/01", "30000", "0", "9900", "9900", "36", "", "1", "0", "0", "", "", "", "2", "")
    End Function

    ''' <summary>Students certified through the school's own screens: the application round 1 answered by an A-5
    ''' that certifies them all, imported and confirmed on 資格認定通知確認.</summary>
    Private Sub Certified(ParamArray names As String())
        ' Round 1 is registered first. Ids run 1301010001, 1301010002… from the index, and serials
        ' 1, 3, 5… keep the 01/04 pairs apart.
        Round(1, "01")
        Dim rows As New List(Of String) From {Header(1)}
        For i = 0 To names.Length - 1
            Dim id = "13010100" & (i + 1).ToString("00")
            Applicant(id, names(i), 1, i * 2 + 1)
            rows.Add(A5Row(id, names(i), "2"))
        Next
        PutCsv("02_資格認定結果", "_A-5.csv", rows)
        ' The catcher is created with Yes, the answer the import and confirm steps are given.
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA020001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            ' Both document numbers are filled before 確定, because the certification test shows 確定
            ' refused while the numbers are missing.
            frm.txtCBunSyoNoOk.Text = "教第1号"
            frm.txtCBunSyoNoNg.Text = "教第2号"
            frm.btnDecide.PerformClick()
            frm.Close()
        End Using
    End Sub

    ''' <summary>An A-5-2 for two 単位制 applicants of round 1: the first certified with a group of 10 units, the second not.</summary>
    Private Sub PutA52()
        Round(1, "01")
        Applicant("1301010011", "田中一郎", 1, 1, credit:="1")
        Applicant("1301010012", "高橋花子", 1, 3, credit:="1")
        ' Uses the same record layout as A5Row but with the amounts and period fields of a credit
        ' student.
        Dim row = Function(id As String, name As String, result As String) String.Join(vbTab, "1", SCHOOL, id, name, "がくせい　かな", result, "", "県教第2号",
                      If(result = "2", _nendo & "/05/20", ""), "2000/05/01", "東京都渋谷区", COURSE, _nendo & "/04/01", "4812", "0", "4812", "20", "0", "48", "30", "74", "", "1", "0", "0", "", "", "", "2", "")
        ' The record of type 2 names student 1301010011's group 国語 with 10 units and follows that
        ' student's row; the second student is not certified (99).
        PutCsv("02_資格認定結果", "_A-5-2.csv", {Header(1), row("1301010011", "田中一郎", "2"),
               String.Join(vbTab, "2", "1301010011", "国語", "10", _nendo & "/04/01", "12", ""), row("1301010012", "高橋花子", "99")})
    End Sub

    ''' <summary>The income notification of the certified students, their incomes read from syunyu.csv; returns the A-15.</summary>
    Private Function Notified(ParamArray incomes As Integer()) As String
        ' Names 生徒1, 生徒2… are made from the index, so the ids Certified gives them match the ids
        ' written to syunyu.csv below.
        Certified(incomes.Select(Function(x, i) "生徒" & (i + 1)).ToArray())
        ' Each income goes into the seventh field (index 6), the same field the income test edits
        ' in the file that CSV作成 writes.
        File.WriteAllLines(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "syunyu.csv"),
                           incomes.Select(Function(x, i) String.Join(vbTab, "13010100" & (i + 1).ToString("00"), "生徒" & (i + 1), "2", _nendo & "/07/01", "", "1", x, "0", "2", "", "", "")),
                           Encoding.GetEncoding(932))
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA050001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            frm.btnDecide.PerformClick()
            frm.Close()
        End Using
        ' Confirming is expected to leave exactly one A-15 in 03_収入状況届出申請.
        Return Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "03_収入状況届出申請"), "*_A-15.csv").Single()
    End Function

    ''' <summary>The prefecture's answer to an A-15 (what its 収入状況審査 writes as A-16): each student's result
    ''' (2 認定 / 23 所得制限 …) and decision day set on the school's own records.</summary>
    Private Function PutA16(a15 As String, ParamArray results As String()) As String
        ' Only lines whose first field is 1 are student records. They take the results in order,
        ' so there must be at least as many results as student lines, or the index overruns.
        Dim lines = File.ReadAllLines(a15, Encoding.GetEncoding(932))
        Dim n = 0
        For i = 0 To lines.Length - 1
            Dim f = lines(i).Split(vbTab(0))
            If f(0) = "1" Then
                ' A result other than 2 gets a reason. For example, Notified(100000, 400000) with
                ' "2", "23" leaves 生徒1 certified and gives 生徒2 status 23 with 所得制限額以上のため.
                f(8) = results(n) : f(9) = If(results(n) = "2", "", "所得制限額以上のため") : f(10) = "県教第9号" : f(11) = _nendo & "/08/01"
                n += 1
                lines(i) = String.Join(vbTab, f)
            End If
        Next
        Return PutCsv("04_収入状況届出結果", "_A-16.csv", lines)
    End Function

    ''' <summary>On 受給者情報変更申請: 詳細 of a row, 資格消滅 (06) by 転学 with enrolment ending in May.</summary>
    Private Sub Extinguish(frm As frmSCMD010001, row As Integer)
        ' Column 0 of the row opens the detail dialog; the assertion requires the dialog to have
        ' closed itself after 決定.
        Assert.True(WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, row),
            Sub(d)
                Pick(d, d.dgvEdit1, 1, "資格消滅")
                Type(d.dgvEdit4, 0, _nendo & "/05/01")
                Type(d.dgvEdit4, 2, _nendo & "/04/01")
                Pick(d, d.dgvEdit4, 3, "転学")
                d.btnDecideEnd.PerformClick()
            End Sub))
    End Sub

    ''' <summary>The first of two certified students' 資格消滅 applied on 受給者情報変更申請; returns the A-10.</summary>
    Private Function Applied06() As String
        ' Only row 0 is extinguished; the second student gives the list a row that is left
        ' unchanged.
        Certified("山田一郎", "鈴木花子")
        Using New MsgCatcher(DialogResult.Yes)
            Dim app As New frmSCMD010001
            app.Show()
            app.btnDisp.PerformClick()
            Extinguish(app, 0)
            app.btnDecide.PerformClick()
            app.Close()
        End Using
        Return Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"), "*_A-10.csv").Single()
    End Function

    ''' <summary>The prefecture's 資格消滅 answer to an A-10 (what its 資格消滅登録 writes as A-12): status 81, notice day
    ''' and document number on each student's row.</summary>
    Private Function PutA12(a10 As String) As String
        ' The first three lines are copied unchanged, and every later line gets status 81 in field
        ' 12 and the notice day and number in fields 49 and 50.
        Dim lines = File.ReadAllLines(a10, Encoding.GetEncoding(932))
        For i = 3 To lines.Length - 1
            Dim f = lines(i).Split(vbTab(0))
            f(12) = "81" : f(39) = "2" : f(49) = _nendo & "/06/10" : f(50) = "県教第12号"
            lines(i) = String.Join(vbTab, f)
        Next
        Return PutCsv("05_変更", "_A-12.csv", lines)
    End Function

    ''' <summary>The first student's 資格消滅 applied (A-10), answered by the prefecture (A-12), imported and confirmed
    ''' on 受給者情報変更通知確認; returns that screen.</summary>
    Private Function Registered() As frmSCMD030001
        ' The screen is returned still open so the caller can press 表示 and print; a caller that
        ' doesn't need it closes it, or Dispose does.
        PutA12(Applied06())
        Dim frm As New frmSCMD030001
        frm.Show()
        frm.btnCsvIn.PerformClick()
        frm.txtCBunSyoNoOk.Text = "教第50号"
        frm.btnDecide.PerformClick()
        Return frm
    End Function

#End Region

#Region "working the screens"

    ''' <summary>Runs a handler that opens a dialog of type T modally and works that dialog with <paramref name="drive"/>;
    ''' returns whether the dialog had closed itself when <paramref name="drive"/> ended (it is closed in any case).</summary>
    Private Shared Function WithDialog(Of T As Form)(click As Action, drive As Action(Of T)) As Boolean
        ' busy stops re-entry: drive presses buttons and calls DoEvents, which can fire Tick again
        ' while drive is still running.
        Dim busy = False, closed = False
        ' The WinForms timer ticks on the UI thread. While click is inside a modal ShowDialog,
        ' that dialog's message loop keeps the ticks coming, so drive runs only while click has
        ' not yet returned.
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick,
                Sub()
                    If busy Then Return
                    ' Only a visible dialog is taken; a form of type T that is already hidden is
                    ' passed over.
                    Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                    If dlg Is Nothing Then Return
                    busy = True
                    Try
                        drive(dlg)
                        Application.DoEvents()
                        ' A modal dialog that ends hides itself, so being disposed or hidden
                        ' counts as closing on its own.
                        closed = dlg.IsDisposed OrElse Not dlg.Visible
                    Finally
                        ' Closing any dialog still open ends ShowDialog, so click returns even
                        ' when drive left the dialog open, and the result stays False.
                        If Not dlg.IsDisposed Then dlg.Close()
                        busy = False
                    End Try
                End Sub
            tm.Start()
            click()
        End Using
        Return closed
    End Function

    ''' <summary>Runs a handler that opens the report output dialog: presses its PDF button; returns the report files.</summary>
    Private Shared Function Printed(click As Action) As List(Of String)
        WithDialog(Of frmCMFP010001)(click, Sub(d) d.btnOutPDF.PerformClick())
        ' All file names in the output folder are returned, not only new ones, so callers pick
        ' their file by prefix.
        Return Directory.GetFiles(clsDefine._strConfReportOutFolder).Select(Function(f) Path.GetFileName(f)).ToList()
    End Function

    Private Shared Function PdfText(file As String) As String
        ' UTF-8 on both sides keeps the Japanese text whole; the file is joined to the report
        ' folder because Printed returns bare names.
        Using p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", "-enc UTF-8 """ & Path.Combine(clsDefine._strConfReportOutFolder, file) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary>Clicks a cell of a grid as the user does (the form's CellContentClick handler).</summary>
    Private Shared Sub ClickCell(frm As Form, grid As String, col As Integer, row As Integer)
        ' The private handler is called by name with the form as the sender; if the form has no
        ' such method, GetMethod returns Nothing and Invoke throws.
        frm.GetType().GetMethod(grid & "_CellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(frm, {frm, New DataGridViewCellEventArgs(col, row)})
    End Sub

    ''' <summary>Types text into a cell of a one-row grid as the user does: enter the cell, edit, leave it.</summary>
    Private Shared Sub Type(grid As DataGridView, col As Integer, text As String)
        ' Only row 0 is used. BeginEdit(True) opens an editor so the text goes in through it and
        ' the grid's edit events see it as typed.
        grid.CurrentCell = grid(col, 0)
        grid.BeginEdit(True)
        If grid.EditingControl IsNot Nothing Then
            grid.EditingControl.Text = text
        ElseIf Not grid(col, 0).ReadOnly Then
            grid(col, 0).Value = text
        End If
        grid.EndEdit()
    End Sub

    ''' <summary>Picks an item of a combo cell of a one-row grid as the user does: enter the cell, choose, leave it (the grid
    ''' reports the end of the dirty state to the form's CurrentCellDirtyStateChanged handler, as on Windows).</summary>
    Private Shared Sub Pick(frm As Form, grid As DataGridView, col As Integer, item As String)
        grid.CurrentCell = grid(col, 0)
        grid.BeginEdit(True)
        ' A combo editor takes the item by SelectedItem, which must be one of its items; other
        ' cells get the value directly.
        If TypeOf grid.EditingControl Is ComboBox Then CType(grid.EditingControl, ComboBox).SelectedItem = item Else grid(col, 0).Value = item
        grid.EndEdit()
        ' The current cell is set again after EndEdit, before the form's dirty-state handler is
        ' called with the grid as sender, if the form has one.
        grid.CurrentCell = grid(col, 0)
        Dim h = frm.GetType().GetMethod(grid.Name & "_CurrentCellDirtyStateChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        If h IsNot Nothing Then h.Invoke(frm, {grid, EventArgs.Empty})
        grid.EndEdit()
    End Sub

    ''' <summary>The prefecture build's screen reading a school file as the tester hands it over (copied into its CSVIn\05_変更,
    ''' CSV取込み); returns the students it lists.</summary>
    Private Shared Function PrefectureReads(frm As Form, file As String) As String
        ' The file is copied with overwrite into the folder the prefecture screen imports from;
        ' btnCsvIn and dgvList are found anywhere in the control tree, and Single throws if either
        ' is missing or duplicated.
        IO.File.Copy(file, Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", Path.GetFileName(file)), True)
        frm.Show()
        CType(frm.Controls.Find("btnCsvIn", True).Single(), Button).PerformClick()
        Dim grid = CType(frm.Controls.Find("dgvList", True).Single(), DataGridView)
        ' From each row only the first cell starting with 1301 is taken, so two listed students
        ' give "1301010003 1301010004" in grid order.
        Dim ids = Enumerable.Range(0, grid.Rows.Count).SelectMany(Function(r) grid.Rows(r).Cells.Cast(Of DataGridViewCell)().
                      Select(Function(c) Convert.ToString(c.Value)).Where(Function(v) v.StartsWith("1301")).Take(1)).ToList()
        frm.Close()
        Return String.Join(" ", ids)
    End Function

    Private Shared Function Msg(form As String, id As String, Optional p1 As String = "", Optional p2 As String = "") As String
        ' Only the message's first line is kept, with any trailing CR trimmed; "A\r\nB" gives "A",
        ' which can then be found inside a caught multi-line text.
        Return clsMsgCommon.GetMessage(form, id, p1, p2, "").Split(ControlChars.Lf)(0).TrimEnd(ControlChars.Cr)
    End Function

#End Region

    <Fact>
    Public Sub CertificationResultIsImportedConfirmedAndNoticesPrinted()
        Round(1, "01")
        Applicant("1301010001", "山田一郎", 1, 1)
        Applicant("1301010002", "鈴木花子", 1, 3)
        Applicant("1301010003", "佐藤次郎", 1, 5)
        ' The three results are 2 (certified), 99 with the reason 所得制限, and 70.
        Dim csv = PutCsv("02_資格認定結果", "_A-5.csv", {Header(1), A5Row("1301010001", "山田一郎", "2"), A5Row("1301010002", "鈴木花子", "99", "所得制限"), A5Row("1301010003", "佐藤次郎", "70")})
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA020001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            Assert.Equal(3, frm.dgvRegister.Rows.Count)
            ' After the import a copy of the file is expected in 99_取込済みCSV beside it.
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(csv), "99_取込済みCSV", Path.GetFileName(csv))))
            frm.btnDecide.PerformClick()                                   ' 文書番号 missing
            Assert.Contains(msgs.Texts, Function(t) t.Contains("認定文書番号（認可）を入力してください"))
            frm.txtCBunSyoNoOk.Text = "教第10号"
            frm.txtCBunSyoNoNg.Text = "教第11号"
            frm.btnDecide.PerformClick()
            ' After 確定 the round is at status 3, the 99 is recorded on the 04 application, and the
            ' student with result 70 has no ledger row and leaves the list, which then holds two
            ' rows.
            Assert.Equal("3", Value("SELECT STATUS FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=1"))
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010001'"))
            Assert.Equal("99", Value("SELECT SETVALUE FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010002' AND APPLY_KUBUN='04'"))
            Assert.Equal("0", Value("SELECT COUNT(*) FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010003'"))
            Assert.Equal(2, frm.dgvRegister.Rows.Count)
            ' ファイル出力 after the decision stores nothing; after 表示 it offers to store 文書番号 and 通知日
            frm.btnDisp.PerformClick()
            ' Printing after 表示 is what stores the two document numbers on the ledger rows checked
            ' next.
            Dim files = Printed(Sub() frm.btnPrint.PerformClick())
            Assert.Equal("教第10号", Value("SELECT CBUNSYO_NO_OK FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010001'"))
            Assert.Equal("教第11号", Value("SELECT CBUNSYO_NO_NG FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010002'"))
            Assert.Contains(files, Function(f) f.StartsWith("帳票_資格認定通知"))
        End Using
    End Sub

    <Fact>
    Public Sub CreditCertificationResultIsImportedWithItsGroups()
        PutA52()
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA040001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            Assert.Equal(2, frm.dgvRegister.Rows.Count)
            frm.txtCBunSyoNoOk.Text = "教第20号"
            frm.txtCBunSyoNoNg.Text = "教第21号"
            frm.btnDecide.PerformClick()
            Assert.Equal("3", Value("SELECT STATUS FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=1"))
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010011'"))
            Assert.Equal("国語", Value("SELECT GROUP_NAME FROM T_GROUP_INFO WHERE CERTIFICATION_ID='1301010011'"))
            Assert.NotEqual("0", Value("SELECT COUNT(*) FROM T_JKSDAITYO_UNITS WHERE CERTIFICATION_ID='1301010011'"))
            ' "" stands for a NULL column here, because Value turns NULL into "".
            Assert.Equal("", Value("SELECT CREDIT_REGISTER_UNITS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010012'"))
            Dim files = Printed(Sub() frm.btnPrint.PerformClick())
            Assert.Contains(files, Function(f) f.StartsWith("帳票_資格認定通知"))
        End Using
    End Sub

    <Fact>
    Public Sub IncomeNotificationIsListedEnteredSavedAndConfirmed()
        Certified("山田一郎", "鈴木花子")
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA050001
            frm.Show()
            frm.btnSearch.PerformClick()
            Assert.Equal(2, frm.dgvRegister.Rows.Count)
            ' 詳細 of the first student: guardian 1 taxed 100,000 + 50,000, guardian 2 not counted, from July
            Assert.True(WithDialog(Of frmSCRA050002)(Sub() ClickCell(frm, "dgvRegister", 1, 0),
                Sub(d)
                    Type(d.dgvEdit3, 0, _nendo & "/07/01")
                    d.dgvEdit3(1, 0).Value = "確認済"
                    Type(d.dgvEdit3, 2, "100000")
                    Type(d.dgvEdit3, 3, "50000")
                    d.dgvEdit3(4, 0).Value = "確認済"
                    Type(d.dgvEdit3, 5, "0")
                    Type(d.dgvEdit3, 6, "0")
                    d.btnDecideEnd.PerformClick()
                End Sub))                                                   ' 反映 closes the dialog
            Assert.Equal("1.5倍加算", frm.dgvRegister(26, 0).Value)
            Assert.Equal("4950", frm.dgvRegister(13, 0).Value)           ' 加算額 recalculated from July
            ' CSV作成, the school fills in the second student, CSV取込 reads it back as syunyu.csv
            frm.btnCsvOut.PerformClick()
            ' CSV作成 is expected to write one header line and one line per listed student.
            Dim made = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報"), "syunyu_*.csv").Single()
            Dim lines = File.ReadAllLines(made, Encoding.GetEncoding(932))
            Assert.Equal(2, lines.Length)
            Dim f2 = lines(1).Split(vbTab(0))
            ' The second student's record gets the same fields that Notified fills: date, 1,
            ' income 400000, 0, 2.
            f2(3) = _nendo & "/07/01" : f2(5) = "1" : f2(6) = "400000" : f2(7) = "0" : f2(8) = "2"
            ' syunyu.csv carries the header and only the second student, so the import changes row
            ' 1 alone.
            File.WriteAllLines(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "syunyu.csv"), {lines(0), String.Join(vbTab, f2)}, Encoding.GetEncoding(932))
            frm.btnCsvIn.PerformClick()
            Assert.Equal("所得制限", frm.dgvRegister(26, 1).Value)
            Assert.Equal("0", frm.dgvRegister(14, 1).Value)
            ' 一時保存, clear, 復元
            frm.btnStore.PerformClick()
            frm.btnClear.PerformClick()
            ' Clearing empties the list, so the restored value of 所得制限 can only come from the
            ' stored copy.
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            frm.btnRestore.PerformClick()
            Assert.Equal("所得制限", frm.dgvRegister(26, 1).Value)
            ' 確定 writes the notification and the A-15 file
            frm.btnDecide.PerformClick()
            ' 確定 opens round 2 with SYORI_KBN 04; the first student gets a KIKAN_KBN 02 income row
            ' with KASAN_KBN 3.
            Assert.Equal("04", Value("SELECT SYORI_KBN FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=2"))
            Assert.Equal("3", Value("SELECT KASAN_KBN FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID='1301010001' AND KIKAN_KBN='02'"))
            Assert.Equal("4950", Value("SELECT PLAN_ADD_AMOUNT FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010001'"))
            ' the A-15 file reads as the prefecture's 収入状況 import (type 7) reads it
            Dim a15 = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "03_収入状況届出申請"), "*_A-15.csv").Single()
            Dim recs As New ArrayList
            Assert.True(clsCsvCommon.InputCSV(7, a15, recs))
            ' Records with an empty 認定番号 are not students, which leaves the two students in file
            ' order with 3 and 1; the first record carries round 2.
            Dim students = recs.Cast(Of clsCsvCommon.csvInSyunyuJoukyou)().Where(Function(r) r.strNinteiNo <> "").ToList()
            Assert.Equal({"3", "1"}, students.Select(Function(r) r.strKasanKubun))
            Assert.Equal("2", recs.Cast(Of clsCsvCommon.csvInSyunyuJoukyou)().First().strSinSeiKai)
            ' 印刷: the list of income notifications
            Dim list = Printed(Sub() frm.btnPrint.PerformClick()).Single(Function(f) f.StartsWith("帳票_収入状況届出者一覧"))
            Assert.Contains("山田一郎", PdfText(list))
        End Using
    End Sub

    <Fact>
    Public Sub IncomeResultIsImportedConfirmedAndSixNoticesPrinted()
        ' The A-16 answers round 2: 生徒1 gets 2 and 生徒2 gets 23.
        PutA16(Notified(100000, 400000), "2", "23")
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA060001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            frm.txtCBunSyoNoOk.Text = "教第30号"
            frm.txtCBunSyoNoNg.Text = "教第31号"
            frm.btnDecide.PerformClick()
            Assert.Equal("3", Value("SELECT STATUS FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=2"))
            Assert.Equal("23", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010002'"))
            Assert.Equal("3", Value("SELECT STATUS FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010001' AND SCHOOL_SERIAL_NUMBER=2"))
            ' 表示, then ファイル出力 stores 文書番号 and 通知日 and prints the notices
            frm.btnDisp.PerformClick()
            frm.txtCBunSyoNoOk.Text = "教第40号"
            frm.txtCBunSyoNoNg.Text = "教第41号"
            ' The notice day is stored in SETVALUE9 as a date-time string, hence the 00:00:00 in
            ' the expected value.
            frm.dtpNoticeDay.Value = New Date(_nendo, 8, 10)
            Dim files = Printed(Sub() frm.btnPrint.PerformClick())
            Assert.Equal(_nendo & "-08-10 00:00:00", Value("SELECT SETVALUE9 FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010002' AND SCHOOL_SERIAL_NUMBER=2"))
            ' The NG document number goes on the 所得制限 notice of the student with result 23.
            Dim lost = PdfText(files.Single(Function(f) f.StartsWith("帳票_資格消滅通知（所得制限）")))
            Assert.Contains("生徒2", lost)
            Assert.Contains("教第41号", lost)
            Assert.Contains(files, Function(f) f.StartsWith("帳票_支給決定(予定)通知書"))
        End Using
    End Sub

    <Fact>
    Public Sub ExtinctionNoticeIsImportedConfirmedAndPrinted()
        Using New MsgCatcher(DialogResult.Yes)
            ' Registered runs inside this catcher, so its import and confirm get the Yes answers.
            Dim frm = Registered()
            Assert.Equal("81", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010001'"))
            Assert.Equal("3", Value("SELECT STATUS FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010001' AND APPLY_KUBUN='06'"))
            Assert.Equal("3", Value("SELECT STATUS FROM T_STATE_MANAGE WHERE SYORI_KBN='06'"))
            ' 表示, then ファイル出力 stores the notice day and number and prints 資格消滅通知（転学等）
            frm.btnDisp.PerformClick()
            frm.txtCBunSyoNoOk.Text = "教第51号"
            frm.dtpNoticeDay.Value = New Date(_nendo, 6, 15)
            Dim notice = PdfText(Printed(Sub() frm.btnFileOut.PerformClick()).Single(Function(f) f.StartsWith("帳票_資格消滅通知（転学等）")))
            Assert.Equal("教第51号", Value("SELECT SETVALUE10 FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010001' AND APPLY_KUBUN='06'"))
            Assert.Contains("山田一郎", notice)
            Assert.Contains("教第51号", notice)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeApplicationWritesEachKindsCsvForThePrefecture()
        ' The four list rows get four kinds: 資格消滅, 支給停止, 変更届 and 授業料変更.
        Certified("山田一郎", "鈴木花子", "佐藤次郎", "高橋四郎")
        Using New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCMD010001
            frm.Show()
            frm.btnDisp.PerformClick()
            Assert.Equal(4, frm.dgvList.Rows.Count)
            Extinguish(frm, 0)
            ' 支給停止 (02) from June
            WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, 1),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "支給停止")
                    Type(d.dgvEdit4, 1, _nendo & "/06/01")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' 変更届 (05): new name
            WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, 2),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "変更届")
                    Type(d.dgvEdit1, 3, "佐藤　二郎")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' 授業料変更 (07) from June
            WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, 3),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "授業料変更")
                    Type(d.dgvEdit3, 1, "20000")
                    Type(d.dgvEdit4, 1, _nendo & "/06/01")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' One 確定 writes a file for each kind; the 変更届 and the 授業料変更 both land in the A-14,
            ' which lists 1301010003 and 1301010004.
            frm.btnDecide.PerformClick()
            Assert.Equal("佐藤　二郎", Value("SELECT NAME FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010003'"))
            Assert.Equal("11", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010002'"))
            ' each kind's file, named as the prefecture's screens look for it, listed by the screen that reads it
            Dim outDir = Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更")
            Assert.Matches("^" & TDFK & SYU & SCHOOL & COURSE & _nendo & "\d{14}_A-10\.csv$", Path.GetFileName(Directory.GetFiles(outDir, "*_A-10.csv").Single()))
            Assert.Equal("1301010001", PrefectureReads(New frmPRMD010001, Directory.GetFiles(outDir, "*_A-10.csv").Single()))
            Assert.Equal("1301010002", PrefectureReads(New frmPRMD020001, Directory.GetFiles(outDir, "*_A-17.csv").Single()))
            Assert.Equal("1301010003 1301010004", PrefectureReads(New frmPRMD040001, Directory.GetFiles(outDir, "*_A-14.csv").Single()))
            ' next round: 支給再開 (03) of the stopped student from June
            Dim stopped = Enumerable.Range(0, frm.dgvList.Rows.Count).Single(Function(r) CStr(frm.dgvList(1, r).Value) = "1301010002")
            WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, stopped),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "支給再開")
                    Type(d.dgvEdit4, 1, _nendo & "/06/01")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' The second 確定 writes the A-19 and sets the status back to 2.
            frm.btnDecide.PerformClick()
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010002'"))
            Assert.Equal("1301010002", PrefectureReads(New frmPRMD030001, Directory.GetFiles(outDir, "*_A-19.csv").Single()))
        End Using
    End Sub

    <Fact>
    Public Sub ExtinctionIsCancelledFromTheStoredSnapshot()
        Using New MsgCatcher(DialogResult.Yes)
            Registered().Close()
            ' The snapshot holds the ledger with the extinction registered; it is copied back
            ' before the prefecture screen reads the A-13.
            File.Copy(_db, _db & ".pref")                                  ' the prefecture's ledger as it registered the extinction
            Dim frm As New frmSCMD010001
            frm.Show()
            frm.btnDisp.PerformClick()
            Dim row = Enumerable.Range(0, frm.dgvList.Rows.Count).Single(Function(r) CStr(frm.dgvList(1, r).Value) = "1301010001")
            WithDialog(Of frmSCMD010002)(Sub() ClickCell(frm, "dgvList", 0, row),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "資格消滅取消")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            frm.btnDecide.PerformClick()
            Assert.Equal("2", Value("SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='1301010001'"))
            ' The cancellation is expected to leave exactly one file named after the student's id
            ' in CSVIn\05_変更\99_取込済みCSV.
            Assert.Single(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvInFolder, "05_変更", "99_取込済みCSV"), "1301010001_*.csv"))
            File.Copy(_db & ".pref", _db, True)
            Assert.Equal("1301010001", PrefectureReads(New frmPRMD050001, Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"), "*_A-13.csv").Single()))
        End Using
    End Sub

    <Fact>
    Public Sub CreditChangeApplicationCarriesTheGroups()
        PutA52()
        Using New MsgCatcher(DialogResult.Yes)
            Dim cert As New frmSCRA040001
            cert.Show()
            cert.btnCsvIn.PerformClick()
            cert.txtCBunSyoNoOk.Text = "教第20号"
            cert.txtCBunSyoNoNg.Text = "教第21号"
            ' The credit certification is confirmed first, so the change screen has a group to
            ' carry into the A-17.
            cert.btnDecide.PerformClick()
            cert.Close()
            Dim frm As New frmSCMD020001
            frm.Show()
            frm.btnDisp.PerformClick()
            ' The row is found by any cell holding the id, because column 1 is not assumed here.
            Dim row = Enumerable.Range(0, frm.dgvList.Rows.Count).Single(Function(r) frm.dgvList.Rows(r).Cells.Cast(Of DataGridViewCell)().Any(Function(c) Convert.ToString(c.Value) = "1301010011"))
            Assert.True(WithDialog(Of frmSCMD020002)(Sub() ClickCell(frm, "dgvList", 0, row),
                Sub(d)
                    Pick(d, d.dgvEdit1, 1, "支給停止")
                    Type(d.dgvEdit4, 1, _nendo & "/06/01")
                    d.btnDecideEnd.PerformClick()
                End Sub))
            frm.btnDecide.PerformClick()
            Dim a17 = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "05_変更"), "*_A-17.csv").Single()
            Dim recs As New ArrayList
            ' Type 9 reads the A-17 records; the group 国語 from the A-5-2 must appear on this
            ' student's record.
            Assert.True(clsCsvCommon.InputCSV(9, a17, recs))
            Assert.Contains(recs.Cast(Of clsCsvCommon.csvInHenkouShinsei)(), Function(r) r.strGroupName = "国語" AndAlso r.strCertificationId = "1301010011")
            Assert.Equal("1301010011", PrefectureReads(New frmPRMD020001, a17))
        End Using
    End Sub

    ' ---- rules: the import checks and the error paths of the screens above

    <Fact>
    Public Sub CertificationResultOfAnUnknownRoundOrWithABrokenRowIsNotRegistered()
        Round(1, "01")
        Applicant("1301010001", "山田一郎", 1, 1)
        ' Substring(2) drops the first field and its tab, leaving 26 of the 27 fields on the
        ' file's second line.
        Dim broken = PutCsv("02_資格認定結果", "_A-5.csv", {Header(1), A5Row("1301010001", "山田一郎", "2").Substring(2)})
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA020001
            frm.Show()
            frm.btnCsvIn.PerformClick()                                     ' a row short of one field
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            ' The broken file stays in place instead of going to 99_取込済みCSV.
            Assert.True(File.Exists(broken))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA020001", "MSG_005")))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("clsCsvCommon", "MSG_007", Path.GetFileName(broken), "2")))
            File.Delete(broken)
            ' A well-formed file for round 7 imports, but 確定 is refused with MSG_010 because no
            ' state row exists for that round.
            PutCsv("02_資格認定結果", "_A-5.csv", {Header(7), A5Row("1301010001", "山田一郎", "2")})
            frm.btnCsvIn.PerformClick()                                     ' round 7 was never applied for
            frm.txtCBunSyoNoOk.Text = "教第1号"
            frm.txtCBunSyoNoNg.Text = "教第2号"
            frm.btnDecide.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA020001", "MSG_010")))
            ' The refusal leaves the 01 application at status 1.
            Assert.Equal("1", Value("SELECT STATUS FROM T_SHINSEIINFO WHERE CERTIFICATION_ID='1301010001' AND APPLY_KUBUN='01'"))
        End Using
    End Sub

    <Fact>
    Public Sub CertificationResultThatFailsToReadAfterAnImportCannotBeConfirmed()
        Round(1, "01")
        Applicant("1301010001", "山田一郎", 1, 1)
        PutCsv("02_資格認定結果", "_A-5.csv", {Header(1), A5Row("1301010001", "山田一郎", "2")})
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA020001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            Assert.Equal(1, frm.dgvRegister.Rows.Count)
            PutCsv("02_資格認定結果", "_A-5.csv", {Header(1), A5Row("1301010001", "山田一郎", "2").Substring(2)})
            ' The second import's failure must empty the list, so the following 確定 has nothing to
            ' confirm and the round stays at status 1.
            frm.btnCsvIn.PerformClick()                                     ' a row short of one field empties the list
            frm.txtCBunSyoNoOk.Text = "教第1号"
            frm.txtCBunSyoNoNg.Text = "教第2号"
            frm.btnDecide.PerformClick()
            Assert.Equal("1", Value("SELECT STATUS FROM T_STATE_MANAGE WHERE SERIAL_NUMBER=1"))
        End Using
    End Sub

    <Fact>
    Public Sub IncomeCsvWithABrokenRowIsNotRead()
        Certified("山田一郎")
        ' Only six fields are written, against the twelve that Notified writes, so the import
        ' lists nothing and reports MSG_026.
        File.WriteAllLines(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "syunyu.csv"),
                           {String.Join(vbTab, "1301010001", "山田一郎", "2", _nendo & "/07/01", "", "1")}, Encoding.GetEncoding(932))
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA050001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA050001", "MSG_026")))
        End Using
    End Sub

    <Fact>
    Public Sub IncomeResultOlderThanTheStudentsLatestApplicationIsRefused()
        Dim a16 = PutA16(Notified(100000), "2")
        ' A newer application of round 3 is added for the same student, so the round-2 result is
        ' older than it.
        Sql(_db, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,SCHOOL_SERIAL_NUMBER,APPLY_KUBUN,STATUS) VALUES ('1301010001',9,3,'02','1')")
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim frm As New frmSCRA060001
            frm.Show()
            frm.btnCsvIn.PerformClick()
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            Assert.True(File.Exists(a16))
            ' The import is refused with MSG_013, built from the id and round 3, and the file
            ' stays in place.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("clsCsvCommon", "MSG_013", "1301010001", "3")))
            ' a deleted newer application does not block
            Sql(_db, "UPDATE T_SHINSEIINFO SET DELETE_FLG=1 WHERE SERIAL_NUMBER=9")
            frm.btnCsvIn.PerformClick()
            Assert.NotEqual(0, frm.dgvRegister.Rows.Count)
        End Using
    End Sub
End Class
