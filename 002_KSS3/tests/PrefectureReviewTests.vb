' The prefecture build's reviews (支給資格審査, 収入状況審査, 交付申請確認, 変更交付申請確認, 実績確認) driven
' through their own forms on a test school database, with the CSV files a school sends put in Data/CSVIn.
Imports System.Text

Public Class PrefectureReviewTests
    Implements IDisposable

    ''' <summary>
    ''' Prefix joins these codes with the year to form the start of every CSV name and header. For
    ''' 2025 that gives "013" &amp; "04" &amp; "0004" &amp; "01" &amp; "2025", which is
    ''' "013040004012025".
    ''' </summary>
    Private Const TDFK As String = "013", SYU As String = "04", SCHOOL As String = "0004", COURSE As String = "01"
    ''' <summary>
    ''' The current calendar year is read once per test instance. Because of it, every date and
    ''' file-name prefix in the test data follows the day the tests run.
    ''' </summary>
    Private ReadOnly _nendo As Integer = Date.Now.Year
    Private ReadOnly _db As String

    Public Sub New()
        TestEnv.Reset()
        ' DialogTrouble is Shared, so it outlives a test instance. It is cleared here so that a
        ' failure inside one test's dialog cannot fail Assert.Empty in the next test.
        DialogTrouble.Clear()
        clsDefine._intConfSystemMode = 2
        clsCommon.setWarekiMaster()
        clsCommon.setCodeMaster()
        ' SelectSchool runs after the mode and the code and era masters are set, and its result
        ' becomes _db, the school database every Count query reads.
        _db = SelectSchool()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Chooses the sample private school as the prefecture's school selection does and gives it a fresh database.</summary>
    Private Function SelectSchool() As String
        ' The school's year, codes and name are set first, the masters are loaded next, and only
        ' then is getSchoolFilePath asked for the database path. File.Copy with overwrite true
        ' then gives the school a fresh copy of School.db.
        clsCommon.subSetCommonInfo(_nendo.ToString(), SCHOOL, SYU, COURSE, "サンプル学園高等学校", TDFK, _nendo)
        clsCommon.setTDFKMaster()
        clsCommon.setSettishaMaster()
        clsCommon.setSchoolMaster()
        clsCommon.setSetteiMaster()
        clsCommon.setGendoMaster()
        clsCommon.setSyotokuGendoMaster()
        clsCommon.setReportMaster()
        Dim db = clsCommon.getSchoolFilePath()
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), db, True)
        Return db
    End Function

    Private Shared Function Sql(dbFile As String, text As String) As Integer
        ' Opens its own connection to the given file for each call and returns the row count
        ' ExecuteNonQuery reports. The A-1 test uses it to change MASTER.db directly.
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & dbFile)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = text
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

    ''' <summary>Writes a school's CSV (Shift-JIS, tab separated) into a CSVIn folder under the name the import looks for.</summary>
    Private Function PutCsv(folder As String, kind As String, lines As IEnumerable(Of String), Optional stamp As String = "20250401090000") As String
        Dim dir = Path.Combine(clsDefine._strConfCsvInFolder, folder)
        ' The 99_取込済みCSV subfolder is created along with the intake folder. The A-1 test expects
        ' the import to move the file there.
        Directory.CreateDirectory(Path.Combine(dir, "99_取込済みCSV"))
        ' With the default stamp, an A-1 for 2025 is named 01304000401202520250401090000_A-1.csv.
        ' Tests that add a second file to the same folder pass a later stamp, so the two names
        ' differ.
        Dim file = Path.Combine(dir, Prefix() & stamp & "_" & kind & ".csv")
        ' The test lines use "|" for readability. It is turned into a tab per line before writing,
        ' in code page 932 (Shift-JIS).
        IO.File.WriteAllLines(file, lines.Select(Function(l) l.Replace("|", vbTab)), Encoding.GetEncoding(932))
        Return file
    End Function

    Private Function Prefix() As String
        Return TDFK & SYU & SCHOOL & COURSE & _nendo
    End Function

    ''' <summary>The header, founder and school records every school CSV starts with.</summary>
    Private Function Header(serial As Integer, modify As Integer) As String()
        ' The first record starts with Prefix and the default stamp, followed by a date in April
        ' of the year, the year, serial and modify. Grant and withdrawal tests vary serial and
        ' modify to drive the import's order checks.
        Return {Prefix() & "20250401090000|" & _nendo & "/04/10|" & _nendo & "|" & serial & "|" & modify,
                "0|013|4|0004|学校法人サンプル学園|理事長|理事　花子|150-0001|東京都渋谷区|四丁目4番|",
                "0|013|04|0004|01|サンプル学園高等学校|4|0004|校長|校長　四郎|東京都渋谷区|四丁目4番||30000|10000|1"}
    End Function

    ''' <summary>A student record of an A-1 application (24 fields).</summary>
    Private Function A1Student(id As String, name As String, income As Integer) As String
        ' The fourth field is the last four characters of the id, so "0130400040000000001" gives
        ' "0001". The income given is placed in the field after the "1" that follows the two empty
        ' fields.
        Return "1|0004|" & id & "|" & id.Substring(id.Length - 4) & "|" & name & "|さんぷる|2009/05/01|東京都渋谷区|01|" & _nendo & "/04/01|30000|0|9900|9900|36||1|" &
               income & "|0|2|0|0|2|"
    End Function

    ''' <summary>What went wrong in a dialog driven by OnDialog: an exception, or a dialog its own button did not close.</summary>
    Private Shared ReadOnly DialogTrouble As New List(Of String)

    ''' <summary>Runs act on the dialog of type T as soon as the program shows it (ShowDialog blocks the caller).</summary>

    Private Shared Sub OnDialog(Of T As Form)(act As Action(Of T))
        ' This Timer has Interval and Tick, so it is the Windows Forms timer. Its ticks run on the
        ' UI thread through the message loop that the blocking ShowDialog keeps pumping. That is
        ' how act can reach the modal dialog while the test's own call waits.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                ' The tick waits until the dialog is visible, then stops the timer before act
                ' runs. Otherwise a message box inside act could pump messages and let the handler
                ' start again.
                If f IsNot Nothing AndAlso f.Visible Then
                    tmr.Stop()
                    Try
                        act(f)
                    Catch ex As Exception
                        ' An exception thrown in a Tick handler would not reach the test method.
                        ' So it is recorded here, and the tests fail on it later through
                        ' Assert.Empty(DialogTrouble).
                        DialogTrouble.Add(ex.Message)
                    Finally
                        ' A dialog still visible after act is recorded and closed. This lets the
                        ' blocked ShowDialog return, so the test ends instead of hanging.
                        If f.Visible Then
                            DialogTrouble.Add(f.Name & " left open")
                            f.Close()
                        End If
                        tmr.Dispose()
                    End Try
                End If
            End Sub
        tmr.Start()
    End Sub

    ''' <summary>Clicks a grid cell: raises the form's own CellContentClick handler.</summary>
    Private Shared Sub ClickCell(frm As Form, grid As DataGridView, col As Integer, row As Integer)
        ' Calls the private handler named after the grid, for example
        ' dgvRegister_CellContentClick, with a synthetic event for column col and row row. If no
        ' such method exists, GetMethod returns Nothing and Invoke throws a
        ' NullReferenceException.
        frm.GetType().GetMethod(grid.Name & "_CellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(frm, {grid, New DataGridViewCellEventArgs(col, row)})
    End Sub

    ''' <summary>Types text into a cell of a one-row grid as the user does; the cell stays in edit mode.</summary>
    Private Shared Sub Typ(grid As DataGridView, col As Integer, text As String)
        grid.Focus()
        grid.CurrentCell = grid(col, 0)
        ' BeginEdit(True) opens the editing control with its text selected. Setting
        ' EditingControl.Text changes only what is typed; the cell value is committed only by
        ' EndEdit or by leaving the cell. The income tests rely on this to reach the path of a
        ' value that is still being edited.
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
    End Sub

    Private Function OpenForm(Of T As {Form, New})() As T
        Dim frm As New T
        frm.Show()
        ' DoEvents lets the form's load and first paint finish before the test presses its
        ' buttons.
        Application.DoEvents()
        Return frm
    End Function

    <Fact>
    Public Sub A1FromTheSchoolsEligibilityScreenImportsAndRefreshesTheSchoolMaster()
        ' the school build: two students read in and confirmed on 受給資格申請 (frmSCRA010001) write the A-1
        clsDefine._intConfSystemMode = 1
        File.WriteAllLines(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "student.csv"),
                           {"1|山田　太郎|ヤマダ　タロウ|2009/05/01|東京都渋谷区|" & _nendo & "/04/01|30000|0|36||1|100000|0|2|0|0|",
                            "2|鈴木　花子|スズキ　ハナコ|2009/06/01|東京都渋谷区|" & _nendo & "/04/01|30000|0|36|1|||||||"}.
                               Select(Function(l) l.Replace("|", vbTab)), Encoding.GetEncoding(932))
        Using msgs As New MsgCatcher
            Dim school = OpenForm(Of frmSCRA010001)()
            school.btnCsvIn.PerformClick()
            school.btnDecide.PerformClick()
            school.Close()
        End Using
        ' The school build has written exactly one A-1 for this school into the CSV output folder
        ' 01_資格認定申請.
        Dim a1 = OutFiles("01_資格認定申請", Prefix() & "*_A-1.csv").Single()
        ' the prefecture: its own copy of the school database, an older school record, the A-1 in its intake folder
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), _db, True)
        Sql(Path.Combine(TestEnv.DataDir, "DB", "MASTER.db"), "UPDATE M_SCHOOL SET SCHOOL_NAME='旧名' WHERE SCHOOL_ID='0004'")
        Dim inFolder = Path.Combine(clsDefine._strConfCsvInFolder, "01_資格認定申請")
        File.Move(a1, Path.Combine(inFolder, Path.GetFileName(a1)))
        clsDefine._intConfSystemMode = 2
        Dim frm = OpenForm(Of frmPRRA010001)()
        Using msgs As New MsgCatcher
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRRA010001", "MSG_004")))
        End Using
        Dim g = frm.dgvRegister
        ' On frmPRRA010001, column 4 holds the name, column 6 the decision and column 7 the
        ' reason.
        Assert.Equal({"山田　太郎", "可"}, {g(4, 0).Value, g(6, 0).Value})
        Assert.Equal({"鈴木　花子", "不可", clsDefine._strFuninteiRiyuShinseiNashi}, {g(4, 1).Value, g(6, 1).Value, g(7, 1).Value})
        Assert.True(frm.btnDecide.Visible)
        Assert.Equal("サンプル学園高等学校", TestEnv.Scalar("MASTER.db", "SELECT SCHOOL_NAME FROM M_SCHOOL WHERE SCHOOL_ID='0004'"))
        Assert.Single(Directory.GetFiles(Path.Combine(inFolder, "99_取込済みCSV")))
    End Sub

    ''' <summary>An A-1 of two applicants imported into the eligibility screen.</summary>
    Private Function ImportA1() As frmPRRA010001
        ' Header serial 1 and modify 0, then two applicants with the same income of 100000.
        PutCsv("01_資格認定申請", "A-1", Header(1, 0).Concat(
               {A1Student("0130400040000000001", "山田　太郎", 100000), A1Student("0130400040000000002", "鈴木　花子", 100000)}))
        Dim frm = OpenForm(Of frmPRRA010001)()
        frm.btnCsvIn.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub DecisionNeedsReasonAndIncomeRecalculatesCategory()
        Using msgs As New MsgCatcher
            Dim frm = ImportA1()
            ' OnDialog must be armed before the click, because ClickCell blocks until the detail
            ' dialog it opens is closed.
            OnDialog(Of frmPRRA010002)(
                Sub(d)
                    d.dgvEdit4(0, 0).Value = "不可"
                    d.dgvEdit4(1, 0).Value = ""
                    d.btnDecideBack.PerformClick()          ' 反映して次へ: refused, the reason is required
                    d.dgvEdit4(1, 0).Value = "転出のため"
                    d.btnDecideBack.PerformClick()          ' applicant 2: an income over the limit makes it 所得制限 / 不可
                    d.dgvEdit5(1, 0).Value = 400000
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' Column 1 of row 0 opens the detail for the first applicant, which the dialog then
            ' pages through to the second one.
            ClickCell(frm, frm.dgvRegister, 1, 0)
            Assert.Empty(DialogTrouble)
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("frmPRRA010002", "MSG_007", "", "", "")))
            Dim g = frm.dgvRegister
            Assert.Equal({"不可", "転出のため"}, {g(6, 0).Value, g(7, 0).Value})
            ' Column 25 holds the category and column 19 the income. The second applicant's 400000
            ' must be carried back and give 所得制限.
            Assert.Equal({"不可", clsDefine._strFuninteiRiyuSyotokuSeigen, "所得制限"}, {g(6, 1).Value, g(7, 1).Value, g(25, 1).Value})
            Assert.Equal(400000, CInt(g(19, 1).Value))
        End Using
    End Sub

    <Fact>
    Public Sub TypedIncomeIsAppliedWithoutAWarning()
        Using msgs As New MsgCatcher
            Dim frm = ImportA1()
            OnDialog(Of frmPRRA010002)(
                Sub(d)
                    Typ(d.dgvEdit5, 1, "400000")
                    d.dgvEdit5.EndEdit()                    ' leaving the cell
                    d.btnDecideEnd.PerformClick()
                End Sub)
            Dim shown = msgs.Texts.Count
            ClickCell(frm, frm.dgvRegister, 1, 0)
            Assert.Empty(DialogTrouble)
            Assert.Equal(shown, msgs.Texts.Count)          ' no integer warning, no error
            Assert.Equal({"不可", "所得制限"}, {frm.dgvRegister(6, 0).Value, frm.dgvRegister(25, 0).Value})
            Assert.Equal(400000, CInt(frm.dgvRegister(19, 0).Value))
        End Using
    End Sub

    Private Shared Function Msg(form As String, id As String, Optional p1 As String = "") As String
        Return clsMsgCommon.GetMessage(form, id, p1, "", "")
    End Function

    Private Function Count(sql As String) As Long
        ' TestEnv.Scalar takes a database file name, so only the name of _db is passed. CLng turns
        ' the scalar into a Long for the count assertions.
        Return CLng(TestEnv.Scalar(Path.GetFileName(_db), sql))
    End Function

    Private Shared Function OutFiles(folder As String, pattern As String) As String()
        Return Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, folder), pattern)
    End Function

    ''' <summary>Presses PDF出力 in the report dialog that the screen's ファイル出力 button opens (answering OK there, after
    ''' stopping the caller's catcher); returns the PDFs written.</summary>
    Private Shared Function PrintAll(print As Button, Optional outer As MsgCatcher = Nothing) As String()
        OnDialog(Of frmCMFP020001)(
            Sub(d)
                ' The caller's catcher is disposed inside the dialog, so the new catcher handles
                ' what PDF出力 shows. btnClose must then close the dialog, or OnDialog records it as
                ' left open.
                If outer IsNot Nothing Then outer.Dispose()
                Using New MsgCatcher
                    d.btnOutPDF.PerformClick()
                End Using
                d.btnClose.PerformClick()
            End Sub)
        print.PerformClick()
        Assert.Empty(DialogTrouble)
        ' Returns the names of every PDF in the report folder, including ones written earlier in
        ' the same test. The callers therefore check with Contains and StartsWith.
        Return Directory.GetFiles(clsDefine._strConfReportOutFolder, "*.pdf").Select(Function(f) Path.GetFileName(f)).ToArray()
    End Function

    ''' <summary>Imports the two-applicant A-1 and confirms it with the document numbers given.</summary>
    Private Function ConfirmA1(ok As String, ng As String) As frmPRRA010001
        Dim frm = ImportA1()
        frm.txtCBunSyoNoOk.Text = ok
        frm.txtCBunSyoNoNg.Text = ng
        frm.btnDecide.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub ConfirmWritesLedgerAndA5TheSchoolBuildReads()
        Using msgs As New MsgCatcher
            Dim frm = ConfirmA1("教第100号", "")
            ' With an empty number for refusals, confirming must stop with MSG_010 naming
            ' 認定文書番号（不認可）, and no ledger row may be written.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRRA010001", "MSG_010", "認定文書番号（不認可）")))
            Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_JKSDAITYO_BASE"))
            frm.txtCBunSyoNoNg.Text = "教第101号"
            ' The second try, with both numbers filled, must succeed.
            frm.btnDecide.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRRA010001", "MSG_012")))
        End Using
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='01' AND SERIAL_NUMBER=1"))
        Assert.Equal(2L, Count("SELECT COUNT(*) FROM T_JKSDAITYO_BASE WHERE CERTIFICATE_STATUS='2' AND CBUNSYO_NO_OK='教第100号'"))
        Assert.Equal(4L, Count("SELECT COUNT(*) FROM T_SHINSEIINFO WHERE STATUS='2' AND APPLY_KUBUN IN ('01','04')"))
        Dim a5 = OutFiles("02_資格認定結果", Prefix() & "*_A-5.csv").Single()
        Dim rows As New ArrayList
        Assert.True(clsCsvCommon.InputCSV(3, a5, rows))
        ' The school build's reader, with type 3, must accept the A-5 written for the two
        ' applicants and return three records.
        Assert.Equal(3, rows.Count)
    End Sub

    <Fact>
    Public Sub PrintStoresNoticeNumbersAndWritesNoticesAnd051And460()
        Dim frm As frmPRRA010001
        Using msgs As New MsgCatcher
            frm = ConfirmA1("教第100号", "教第101号")
            frm.btnDisp.PerformClick()
        End Using
        ' This catcher is created with DialogResult.Yes and handed to PrintAll, which disposes it
        ' inside the report dialog.
        Using msgs As New MsgCatcher(DialogResult.Yes)
            Dim pdfs = PrintAll(frm.btnPrint, msgs)
            Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_資格認定通知_"))
            Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_（別添1）資格認定結果一覧_"))
            Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_支給決定(予定)者一覧_"))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRRA010001", "MSG_018")))
        End Using
    End Sub
    ''' <summary>Reads a CSV the prefecture wrote with the school build's own reader for it.</summary>
    Private Shared Function SchoolReads(csvType As Integer, file As String) As Integer
        Dim rows As New ArrayList
        Assert.True(clsCsvCommon.InputCSV(csvType, file, rows))
        Return rows.Count
    End Function

    ''' <summary>A-1-2 student record (27 fields) and its group record.</summary>
    Private Function A12Student(id As String, name As String, units As Integer, income As Integer, kbn As String) As String()
        ' Substring(15) keeps the last four characters of a 19-character id, as A1Student does.
        ' units appears in both the student record and its group record.
        Return {"1|0004|" & id & "|" & id.Substring(15) & "|" & name & "|かな|2009/05/01|東京都渋谷区|01|" & _nendo & "/04/01|10000|0|4812|" & units &
                "|0|48|30|74||1|" & income & "|0|2|0|0|" & kbn & "|",
                "2|" & id & "|グループA|" & units & "|" & _nendo & "/04/01|12|"}
    End Function

    <Fact>
    Public Sub CreditEligibilityIsImportedConfirmedAsA52AndPrintedAs052()
        ' 田中 comes with income 100000 and 中村 with income 400000, and the screen must show them as
        ' 可 and 不可.
        PutCsv("01_資格認定申請", "A-1-2", Header(1, 0).Concat(A12Student("0130400040000000011", "田中　一郎", 20, 100000, "2")).
                                                    Concat(A12Student("0130400040000000012", "中村　二郎", 10, 400000, "1")))
        Dim frm = OpenForm(Of frmPRRA020001)()
        Using msgs As New MsgCatcher
            frm.btnCsvIn.PerformClick()
            ' On frmPRRA020001 the decision is in column 5, one column left of its place on
            ' frmPRRA010001.
            Assert.Equal({"可", "不可"}, frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(5).Value.ToString()))
            frm.txtCBunSyoNoOk.Text = "教第300号"
            frm.txtCBunSyoNoNg.Text = "教第301号"
            frm.btnDecide.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRRA020001", "MSG_012")))
        End Using
        ' Both applicants, accepted and refused, must reach the ledger with CREDIT_FLAG '1' and a
        ' group row each.
        Assert.Equal(2L, Count("SELECT COUNT(*) FROM T_JKSDAITYO_BASE WHERE CREDIT_FLAG='1'"))
        Assert.Equal(2L, Count("SELECT COUNT(*) FROM T_GROUP_INFO"))
        ' header, then a student and a group record per applicant
        Assert.Equal(5, SchoolReads(5, OutFiles("02_資格認定結果", Prefix() & "*_A-5-2.csv").Single()))
        Assert.Contains(PrintAll(frm.btnPrint), Function(f) f.StartsWith("帳票_（別添2）資格認定結果一覧(単位制)_"))
    End Sub

    <Fact>
    Public Sub IncomeTypedInTheDetailIsAppliedWithoutAWarning()
        PutCsv("01_資格認定申請", "A-1-2", Header(1, 0).Concat(A12Student("0130400040000000011", "田中　一郎", 20, 100000, "2")))
        Dim frm = OpenForm(Of frmPRRA020001)()
        Using msgs As New MsgCatcher
            frm.btnCsvIn.PerformClick()
            OnDialog(Of frmPRRA020002)(
                Sub(d)
                    Typ(d.dgvEdit5, 1, "400000")
                    d.dgvEdit5.EndEdit()                    ' leaving the cell
                    d.btnDecideEnd.PerformClick()
                End Sub)
            Dim shown = msgs.Texts.Count
            ' On this screen the detail opens from column 0, not from column 1 as on
            ' frmPRRA010001.
            ClickCell(frm, frm.dgvRegister, 0, 0)
            Assert.Empty(DialogTrouble)
            Assert.Equal(shown, msgs.Texts.Count)          ' no integer warning, no error
            ' Columns 5, 27 and 21 hold the decision, the category and the income on the credit
            ' screen.
            Assert.Equal({"不可", "所得制限"}, {frm.dgvRegister(5, 0).Value, frm.dgvRegister(27, 0).Value})
            Assert.Equal(400000, CInt(frm.dgvRegister(21, 0).Value))
        End Using
    End Sub

    <Fact>
    Public Sub PagingPastARecordMarkedNotApplyingKeepsTheNextRecordsDecision()
        ' 田中 comes marked as not applying (申請しない人); 中村 is refused by hand in the detail
        PutCsv("01_資格認定申請", "A-1-2", Header(1, 0).Concat(A12Student("0130400040000000011", "田中　一郎", 20, 100000, "2").Select(Function(l) l.Replace("|74||", "|74|1|"))).
                                                    Concat(A12Student("0130400040000000012", "中村　二郎", 10, 100000, "2")))
        Dim frm = OpenForm(Of frmPRRA020001)()
        Using msgs As New MsgCatcher
            frm.btnCsvIn.PerformClick()
            OnDialog(Of frmPRRA020002)(
                Sub(d)
                    d.dgvEdit4(0, 0).Value = "不可"
                    d.dgvEdit4(1, 0).Value = "書類確認中"
                    ' The dialog opened on 中村, who is refused with a reason and then paged back to
                    ' 田中 and forward again. 中村's 不可 must survive the round trip.
                    d.btnDecideFront.PerformClick()         ' 反映して戻る: 田中
                    d.btnDecideBack.PerformClick()          ' 反映して次へ: 中村 again
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' Row 1, 中村, is the record the dialog opens on.
            ClickCell(frm, frm.dgvRegister, 0, 1)
            Assert.Empty(DialogTrouble)
            Assert.Equal("不可", frm.dgvRegister(5, 1).Value)
        End Using
    End Sub

    ''' <summary>An A-15 income notification for the two confirmed applicants (37 fields a record).</summary>
    Private Function A15(serial As Integer, studentSerial As Integer, income1 As Integer) As String()
        ' applicant 1 comes with the income limit category (1), applicant 2 without an addition (2)
        Return Header(serial, 0).Concat(
            {"1|0004|0130400040000000001|" & studentSerial & "|0|0001|山田　太郎|かな|2||教第100号||2009/05/01|東京都渋谷区|01|" & _nendo & "/04/01|" & _nendo &
             "/07/01|||||30000|0|9900|9900|36||||1|" & income1 & "|0|2|0|0|1|",
             "1|0004|0130400040000000002|" & studentSerial & "|0|0002|鈴木　花子|かな|2||教第100号||2009/05/01|東京都渋谷区|01|" & _nendo & "/04/01|" & _nendo &
             "/07/01|||||30000|0|9900|9900|36||||1|100000|0|2|0|0|2|"}).ToArray()
    End Function

    ''' <summary>Confirms the A-1, imports an A-15 raising applicant 1's income over the limit and confirms it.</summary>
    Private Function ImportIncome(Optional period As Integer = 3) As frmPRPD010001
        ' The A-1 form is closed so only the income screen stays open for the tests that follow.
        ConfirmA1("教第100号", "教第101号").Close()
        PutCsv("03_収入状況届出申請", "A-15", A15(2, period, 400000))
        Dim frm = OpenForm(Of frmPRPD010001)()
        frm.btnCsvIn.PerformClick()
        Return frm
    End Function

    Private Function ConfirmIncome(Optional frm As frmPRPD010001 = Nothing) As frmPRPD010001
        If frm Is Nothing Then frm = ImportIncome()
        frm.txtCBunSyoNoOk.Text = "教第200号"
        frm.txtCBunSyoNoNg.Text = "教第201号"
        frm.btnDecide.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub IncomeOverTheLimitEndsSupportAndIsAnsweredWithA16()
        Using msgs As New MsgCatcher
            ConfirmIncome()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRPD010001", "MSG_012")))
        End Using
        ' CERTIFICATE_STATUS must be "23" for the applicant whose income was raised.
        Assert.Equal("23", TestEnv.Scalar(Path.GetFileName(_db), "SELECT CERTIFICATE_STATUS FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='0130400040000000001'"))
        Assert.Equal("1", TestEnv.Scalar(Path.GetFileName(_db), "SELECT KASAN_KBN FROM T_JKSDAITYO_SYUNYU WHERE CERTIFICATION_ID='0130400040000000001' AND SERIAL_NUMBER=3"))
        Assert.Equal(5, SchoolReads(7, OutFiles("04_収入状況届出結果", Prefix() & "*_A-16.csv").Single()))
    End Sub

    <Fact>
    Public Sub IncomeTypedInTheDetailIsRecalculatedAndAnsweredWithA16()
        Using msgs As New MsgCatcher
            Dim frm = ImportIncome()
            OnDialog(Of frmPRPD010002)(
                Sub(d)
                    Typ(d.dgvEdit4, 2, "100000")
                    ' No EndEdit is called here, unlike the other typed-income tests. The button
                    ' gets focus while the cell is still in edit mode, and the typed value must
                    ' still be applied.
                    d.btnDecideEnd.Focus()                  ' 反映 clicked while the cell is still being edited
                    d.btnDecideEnd.PerformClick()
                End Sub)
            Dim shown = msgs.Texts.Count
            ClickCell(frm, frm.dgvRegister, 1, 0)
            Assert.Empty(DialogTrouble)
            Assert.Equal(shown, msgs.Texts.Count)          ' no error
            ConfirmIncome(frm)
        End Using
        ' applicant 1: the typed income under the limit, so no longer 所得制限 (1) but 加算なし (2)
        Dim a16 = File.ReadAllLines(OutFiles("04_収入状況届出結果", Prefix() & "*_A-16.csv").Single(), Encoding.GetEncoding(932))
        ' The A-16 line for applicant 1 is split on tabs. Field 30 holds the income and field 35
        ' the category.
        Dim f = a16.Single(Function(l) l.Contains("0130400040000000001")).Split(vbTab(0))
        Assert.Equal({"100000", "2"}, {f(30), f(35)})
    End Sub

    <Fact>
    Public Sub NotApplyingBeforeThePrefecturalTaxStartLocksOnlyThePrefecturalAmounts()
        Using msgs As New MsgCatcher
            Dim frm = ImportIncome()
            ' The start is set to April of next year, so the notification's month falls before it.
            ' It is set after the import, before the detail opens.
            clsDefine._dtSyunyuDofukenminzeiStartYm = New Date(_nendo + 1, 4, 1)  ' the start month lies before it
            Dim locked As Boolean() = Nothing
            OnDialog(Of frmPRPD010002)(
                Sub(d)
                    d.chkShinseiShinaiHito.Checked = True   ' 申請しない人
                    ' The ReadOnly state of columns 2, 3, 5 and 6 is read right after ticking the
                    ' box. btnClose then leaves the dialog without applying anything.
                    locked = {2, 3, 5, 6}.Select(Function(c) d.dgvEdit4(c, 0).ReadOnly).ToArray()
                    d.btnClose.PerformClick()
                End Sub)
            ClickCell(frm, frm.dgvRegister, 1, 0)
            Assert.Empty(DialogTrouble)
            ' guardian 1 and 2: municipal amount open, prefectural amount locked
            Assert.Equal({False, True, False, True}, locked)
        End Using
    End Sub

    <Fact>
    Public Sub IncomeReviewPrintsTheResultListAndTheLimitNotices()
        Dim frm As frmPRPD010001
        Using msgs As New MsgCatcher
            frm = ConfirmIncome()
        End Using
        Dim pdfs = PrintAll(frm.btnFileOut)
        Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_（別添）収入状況審査結果一覧_"))
        Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_資格消滅通知（所得制限）_"))
        Assert.Contains(pdfs, Function(f) f.StartsWith("帳票_（別添）資格消滅者一覧_"))
    End Sub

    ''' <summary>The monthly base and addition amounts (April to March) and their sums that grant and report records carry.</summary>
    Private Shared Function Months(base As Integer, add As Integer) As String
        ' Months(9900, 0) gives twelve groups of "9900|0|0|0", then 118800|0|0|0|118800. The base
        ' sum 9900 × 12 = 118800 is the amount each grant record carries.
        Return String.Join("|", Enumerable.Repeat(base & "|" & add & "|0|0", 12)) & "|" & base * 12 & "|" & add * 12 & "|0|0|" & (base + add) * 12
    End Function

    ''' <summary>A B-11 or B-17 grant application (applications numbered times) for the two applicants.</summary>
    Private Function Grant(serial As Integer, modify As Integer, times As Integer) As String()
        ' The grant amount 237600 is the two applicants' 118800 added together. times also sets
        ' the document name 申請第n号.
        Return Header(serial, modify).Concat({"1|" & times & "|申請第" & times & "号|" & _nendo & "/06/01|2|237600|0|"}).Concat(
            {"0130400040000000001", "0130400040000000002"}.Select(
                Function(id) "1|" & id & "|" & (2 + times) & "|" & _nendo & "/04/01|申請第" & times & "号||118800|" & Months(9900, 0) & "|")).ToArray()
    End Function

    ''' <summary>Confirms the A-1, then imports a B-11 (school serial 2) into 交付申請確認 and decides it.</summary>
    Private Function DecideGrant() As frmPRGD010001
        ConfirmA1("教第100号", "教第101号").Close()
        ' The B-11 uses serial 2 because the A-1 used serial 1. An older serial is refused, as
        ' GrantImportRefusesAnOlderApplicationAndARevisionAlreadyTaken shows.
        PutCsv("06_交付申請_学校_県", "B-11", Grant(2, 0, 1))
        Dim frm = OpenForm(Of frmPRGD010001)()
        frm.btnCsvIn.PerformClick()
        frm.txtDBunsyoNo.Text = "交第1号"
        frm.btnDecide.PerformClick()
        Return frm
    End Function

    <Fact>
    Public Sub GrantApplicationIsDecidedAsB13AndPrintedAs390()
        Dim frm As frmPRGD010001
        Using msgs As New MsgCatcher
            frm = DecideGrant()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRGD010001", "MSG_009")))
        End Using
        ' The decided amount must equal the 237600 the B-11 applied for.
        Assert.Equal(237600L, Count("SELECT DECIDE_KINGAKU FROM T_KOUFUINFO WHERE DECIDE_BUNSYO_NO='交第1号'"))
        Assert.Equal(2L, Count("SELECT COUNT(*) FROM T_KOJINKOUFUINFO"))
        Assert.Equal(6, SchoolReads(12, OutFiles("07_交付決定_県_学校", Prefix() & "*_B-13.csv").Single()))
        Assert.Contains(PrintAll(frm.btnFileOut), Function(f) f.StartsWith("帳票_（別紙）交付決定額一覧"))
    End Sub

    <Fact>
    Public Sub GrantWithdrawalDeletesTheDecidedApplication()
        Using msgs As New MsgCatcher
            Dim frm = DecideGrant()
            ' The withdrawal is only a header with the decided serial 2. Its later stamp keeps the
            ' name apart from the B-11 it withdraws.
            PutCsv("06_交付申請_学校_県", "B-11D", Header(2, 0), "20250501090000")
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmPRGD010001", "MSG_022")))
        End Using
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_KOUFUINFO"))
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_KOJINKOUFUINFO"))
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='08'"))
    End Sub

    <Fact>
    Public Sub ChangeGrantIsDecidedAsB20PrintedAs410AndWithdrawn()
        Dim frm As frmPRGD020001
        Using msgs As New MsgCatcher
            DecideGrant().Close()
            ' The change application uses serial 3 and application number 2, after the B-11's
            ' serial 2.
            PutCsv("14_変更交付_学校_県", "B-17", Grant(3, 0, 2))
            frm = OpenForm(Of frmPRGD020001)()
            frm.btnCsvIn.PerformClick()
            frm.txtDBunsyoNo.Text = "交第2号"
            frm.btnDecide.PerformClick()
        End Using
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM T_KOUFUINFO WHERE DECIDE_BUNSYO_NO='交第2号'"))
        Assert.Equal(6, SchoolReads(14, OutFiles("15_変更交付決定_県_学校", Prefix() & "*_B-20.csv").Single()))
        Assert.Contains(PrintAll(frm.btnFileOut), Function(f) f.StartsWith("帳票_（別紙）変更交付決定額一覧"))
        Using msgs As New MsgCatcher
            PutCsv("14_変更交付_学校_県", "B-17D", Header(3, 0), "20250601090000")
            frm.btnCsvIn.PerformClick()
        End Using
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='09'"))
        ' Withdrawing the B-17 leaves one T_KOUFUINFO row, so only the change decision is removed.
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM T_KOUFUINFO"))
    End Sub

    <Fact>
    Public Sub PerformanceReportIsConfirmedAsY21PrintedAs440AndWithdrawn()
        Dim frm As frmPRPR010001
        Using msgs As New MsgCatcher
            DecideGrant().Close()
            ' The report is dated 31 March of the next year and carries 237600, as the B-11 did.
            PutCsv("31_実績報告_学校_県", "X-21", Header(3, 0).Concat({"1|報告第1号|" & _nendo + 1 & "/03/31|0|2|237600", "1|1|0|0|"}).Concat(
                {"0130400040000000001", "0130400040000000002"}.Select(
                    Function(id) "1|" & id & "|5|" & _nendo + 1 & "/03/31|10|" & _nendo & "/04/01|2|||報告第1号||118800|" & Months(9900, 0) & "|")))
            frm = OpenForm(Of frmPRPR010001)()
            frm.btnCsvIn.PerformClick()
            frm.txtBunsyoNo.Text = "確第1号"
            frm.btnDecide.PerformClick()
        End Using
        Assert.Equal(237600L, Count("SELECT JISSEIKI_AMOUNT FROM T_JISSEIKIINFO WHERE BUNSYO_NO='確第1号'"))
        Assert.Equal(7, SchoolReads(18, OutFiles("32_実績決定_県_学校", Prefix() & "*_Y-21.csv").Single()))
        Assert.Contains(PrintAll(frm.btnFileOut), Function(f) f.StartsWith("帳票_（別紙）確定額一覧"))
        Using msgs As New MsgCatcher
            PutCsv("31_実績報告_学校_県", "X-21D", Header(3, 0), "20250701090000")
            frm.btnCsvIn.PerformClick()
        End Using
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_JISSEIKIINFO"))
        Assert.Equal(0L, Count("SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='10'"))
    End Sub

    <Fact>
    Public Sub GrantImportRefusesAnOlderApplicationAndARevisionAlreadyTaken()
        Using msgs As New MsgCatcher
            Dim frm = DecideGrant()
            ' A B-11 with serial 1 after serial 2 was decided must be refused with MSG_011 taking
            ' "1" and "2".
            PutCsv("06_交付申請_学校_県", "B-11", Grant(1, 0, 1), "20250501090000")
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_011", "1", "2", "")))
            ' The same serial 2 again is refused with MSG_014 taking "2" and "0", and its file
            ' must be gone from the intake folder.
            Dim again = PutCsv("06_交付申請_学校_県", "B-11", Grant(2, 0, 1), "20250601090000")
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_014", "2", "0", "")))
            Assert.False(File.Exists(again))
        End Using
        Assert.Equal(1L, Count("SELECT COUNT(*) FROM T_KOUFUINFO"))
    End Sub

    <Fact>
    Public Sub IncomeNotificationOlderThanAStudentsLatestApplicationIsRefused()
        Using msgs As New MsgCatcher
            Dim frm = ImportIncome(1)
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_013", "0130400040000000001", "1", "")))
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            Assert.False(frm.btnDecide.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub MalformedSchoolCsvRowsAreRefusedWithTheirRowAndItem()
        Using msgs As New MsgCatcher
            ' An extra field gives the student record 25 fields against the 24 an A-1 record
            ' needs, which MSG_003 must report.
            PutCsv("01_資格認定申請", "A-1", Header(1, 0).Concat({A1Student("0130400040000000001", "山田　太郎", 100000) & "|余分"}))
            Dim frm = OpenForm(Of frmPRRA010001)()
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(clsMsgCommon.GetMessage("clsCsvCommon", "MSG_003", "24", "25", "")))
            ' with the item checks of system.ini's CsvInputChk on, a record missing its 登録番号 is refused by name
            clsDefine._strCsvInputChk = "1"
            PutCsv("01_資格認定申請", "A-1", Header(1, 0).Concat({A1Student("0130400040000000001", "山田　太郎", 100000).Replace("0130400040000000001", "")}))
            frm.btnCsvIn.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("clsCsvCommon", "MSG_004", "登録番号")))
            ' The assertion expects two texts containing frmPRRA010001's MSG_005 after the two
            ' refused imports, and no row may reach the grid.
            Assert.Equal(2, msgs.Texts.Where(Function(t) t.Contains(Msg("frmPRRA010001", "MSG_005"))).Count())
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
        End Using
    End Sub
End Class
