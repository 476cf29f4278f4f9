' Eligibility application, year-based (frmSCRA010001/010002) and credit-based (frmSCRA030001/030002/030003),
' opened from the school menu after login and school selection, driven through the forms' own buttons.
Imports System.Diagnostics
Imports System.Text

Public Class EligibilityTests
    Implements IDisposable

    ''' <summary>
    ''' Code page 932 (Shift-JIS) is used both to write the input CSVs and to read the CSVs the
    ''' forms write.
    ''' </summary>
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    Public Sub New()
        ' xUnit builds a new instance for every Fact, so each test starts from a freshly reset
        ' environment.
        TestEnv.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot first, because closing a form removes it from
        ' Application.OpenForms while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Logs in as the school user, selects school 013-02-0002 course 01 and presses the menu button;
    ''' returns the work form the menu opened.</summary>
    Private Function Open(Of T As Form)(msgs As MsgCatcher) As T
        ' Login and school selection run only when no menu form is open yet; later calls in the
        ' same test reuse the menu that is already open.
        If Not Application.OpenForms.OfType(Of frmCMCM010001)().Any() Then
            Dim login As New frmCMLG010001
            login.Show()
            login.txtUserId.Text = "school"
            login.txtPassword.Text = "school"
            login.btnLogin.PerformClick()
            Dim sr = Application.OpenForms.OfType(Of frmCMSR010001)().Single()
            ' The school is picked by content rather than by row index: column 0 must contain
            ' "0002" and column 2 must contain 全日制.
            Dim row = sr.dgvSchoolList.Rows.Cast(Of DataGridViewRow)().First(
                Function(r) r.Cells(0).Value.ToString().Contains("0002") AndAlso r.Cells(2).Value.ToString().Contains("全日制"))
            sr.dgvSchoolList.CurrentCell = row.Cells(0)
            sr.btnSelect.PerformClick()
        End If
        Dim menu = Application.OpenForms.OfType(Of frmCMCM010001)().Single()
        ' Any T other than frmSCRA010001 goes to the credit-based menu button, so only the two
        ' application forms can be opened this way.
        If GetType(T) Is GetType(frmSCRA010001) Then menu.btnJyukyuuSikakuSinsei.PerformClick() Else menu.btnJyukyuuSikakuSinseiTannisei.PerformClick()
        ' DoEvents lets the form opened by the click finish loading before it is looked up.
        Application.DoEvents()
        ' Last returns the newest instance of T, for example the second form opened after the
        ' first one was closed.
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>Writes student.csv / student_units.csv (tab separated, Shift-JIS) where the import reads it.</summary>
    Private Shared Sub StudentCsv(name As String, ParamArray lines As String())
        ' "|" becomes a tab and {Y} becomes the processing year, so the rows can be written
        ' readably and still match the year the forms check; a trailing CRLF ends the last row.
        File.WriteAllText(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", name),
                          String.Join(vbCrLf, lines.Select(Function(l) l.Replace("|", vbTab).Replace("{Y}", clsDefine._intShoriNendo.ToString()))) & vbCrLf, SJIS)
    End Sub

    ''' <summary>Dialogs the tests had to close themselves (their own button did not close them).</summary>
    Private ReadOnly _forced As New List(Of String)

    ''' <summary>Runs act on the dialog of type T as soon as it is shown (it is modal, so this cannot wait for it).</summary>
    Private Sub OnDialog(Of T As Form)(act As Action(Of T))
        ' The dialog is shown modally, so the click that opens it does not return until it closes;
        ' the 50 ms timer keeps ticking inside the modal loop and finds the dialog there.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                If f Is Nothing Then Return
                ' The timer is stopped before act runs, so a tick during act, for example while a
                ' message box is open, cannot start act a second time.
                tmr.Stop()
                Try
                    act(f)
                Finally
                    ' A dialog still visible after act was not closed by its own buttons; its name
                    ' is recorded and it is closed so the modal call returns, and tests assert
                    ' that _forced stays empty.
                    If f.Visible Then _forced.Add(f.Name) : f.Close()
                    tmr.Dispose()
                End Try
            End Sub
        tmr.Start()
    End Sub

    ''' <summary>Clicks a grid cell as the user does (CellContentClick).</summary>
    Private Shared Sub ClickCell(dgv As DataGridView, col As Integer, row As Integer)
        ' CellContentClick has no public trigger, so the protected OnCellContentClick is called
        ' through reflection to raise it with the given column and row.
        GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(dgv, {New DataGridViewCellEventArgs(col, row)})
    End Sub

    ''' <summary>Types text into a cell of a one-row grid as the user does (edit box, then leave the cell).</summary>
    Private Shared Sub Typ(dgv As DataGridView, col As Integer, text As String)
        dgv.Focus()
        ' Row 0 is always used, so this helper only fits the one-row edit grids of the dialogs.
        dgv.CurrentCell = dgv(col, 0)
        ' BeginEdit(True) selects the cell's current text, so the text set below replaces it
        ' instead of being appended.
        dgv.BeginEdit(True)
        If TypeOf dgv.EditingControl Is ComboBox Then
            Dim cb = DirectCast(dgv.EditingControl, ComboBox)
            ' Combo cells are set by item position; text that is not among the items gives index
            ' -1 and leaves nothing selected.
            cb.SelectedIndex = cb.Items.IndexOf(text)
        Else
            dgv.EditingControl.Text = text
        End If
        ' EndEdit commits the edited value to the cell, as leaving the cell would.
        dgv.EndEdit()
    End Sub

    Private Shared Function Cells(dgv As DataGridView, row As Integer) As String()
        ' Null cell values become "", so whole rows can be compared as string arrays.
        Return dgv.Rows(row).Cells.Cast(Of DataGridViewCell)().Select(Function(c) If(c.Value, "").ToString()).ToArray()
    End Function

    Private Shared Function Msg(frm As String, id As String, Optional p1 As String = "", Optional p2 As String = "") As String
        ' The message is built with the same lookup the forms use, and tests then check that a
        ' captured message contains it.
        Return clsMsgCommon.GetMessage(frm, id, p1, p2, "")
    End Function

    Private Shared Sub Exec(db As String, sql As String)
        ' The database file is addressed by name under TestEnv.DataDir\DB, and the Using block
        ' closes the connection after each statement.
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & Path.Combine(TestEnv.DataDir, "DB", db))
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function PdfText(file As String) As String
        ' pdftotext with "-" writes the extracted text to standard output; the path is quoted so
        ' folder names with spaces stay one argument.
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' All output is read before WaitForExit, so a full output pipe cannot stall the child
        ' process while the test waits for it.
        Dim text = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    Private Shared Function Count(db As String, sql As String) As Long
        ' Also used to read single numeric values such as amounts, not only counts.
        Return CLng(TestEnv.Scalar(db, sql))
    End Function

    Private Shared Function SchoolDb() As String
        ' Only the file name is returned, because Exec and TestEnv.Scalar add the data folder
        ' themselves.
        Return Path.GetFileName(clsCommon.getSchoolFilePath())
    End Function

    ' 番号|氏名|カナ|生年月日|住所|開始年月日|授業料|減免額|支給限度|申請しない|確認1|所得1|所得1-2|確認2|所得2|所得2-2|メモ
    Private Const S1 As String = "1|山田　太郎|ヤマダ　タロウ|2009/05/01|東京都新宿区|{Y}/04/01|9900|0|36||1|50000|0|1|0|0|"
    ''' <summary>
    ''' The two guardian incomes are 100000 each, which the grid shows as a total of 200000.
    ''' </summary>
    Private Const S2 As String = "2|鈴木　花子|スズキ　ハナコ|2009/06/01|東京都中野区|{Y}/04/01|12000|0|36||1|100000|0|1|100000|0|"

    Private Shared Sub Import(frm As frmSCRA010001, ParamArray lines As String())
        StudentCsv("student.csv", lines)
        ' The import reads the file that StudentCsv just wrote to the input folder.
        frm.btnCsvIn.PerformClick()
    End Sub

    <Fact>
    Public Sub ImportStudentsCalculatesIncomeCategoryPeriodAndAmounts()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, S2)
            ' income 50000: 2.0 times, fees 9900 = limit, so 9900; income 200000: 1.5 times, fees 12000 paid in full
            Assert.Equal({"0001", "山田　太郎", "9900", "9900", "36", "50000", "2.0倍加算"}, Cells(frm.dgvRegister, 0).Where(Function(v, i) {2, 4, 10, 13, 14, 22, 23}.Contains(i)))
            Assert.Equal({"0002", "鈴木　花子", "12000", "12000", "36", "200000", "1.5倍加算"}, Cells(frm.dgvRegister, 1).Where(Function(v, i) {2, 4, 10, 13, 14, 22, 23}.Contains(i)))
            Dim dir = Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報")
            ' A successful import moves the consumed file into 99_取込済みCSV instead of leaving it in
            ' the input folder.
            Assert.False(File.Exists(Path.Combine(dir, "student.csv")))
            Assert.NotEmpty(Directory.GetFiles(Path.Combine(dir, "99_取込済みCSV")))
        End Using
    End Sub

    <Fact>
    Public Sub AddEditCopyDeleteApplicants()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, S2)
            ' Insert adds a blank third row without opening a dialog; the edit dialog opens only
            ' when that row is clicked later.
            frm.btnIns.PerformClick()
            Assert.Equal(3, frm.dgvRegister.Rows.Count)
            ' The handler must be armed before the click that opens frmSCRA010002, because that
            ' click blocks until the dialog closes.
            OnDialog(Of frmSCRA010002)(
                Sub(d)
                    Typ(d.dgvEdit1, 0, "3") : Typ(d.dgvEdit1, 2, "佐藤　次郎") : Typ(d.dgvEdit1, 3, "さとう　じろう") : Typ(d.dgvEdit1, 4, "2009/07/01")
                    Typ(d.dgvEdit3, 0, clsDefine._intShoriNendo & "/10/01") : Typ(d.dgvEdit3, 1, "30000") : Typ(d.dgvEdit3, 2, "5000") : Typ(d.dgvEdit3, 5, "30")
                    Typ(d.dgvEdit4, 0, "確認済") : Typ(d.dgvEdit4, 1, "0") : Typ(d.dgvEdit4, 2, "0") : Typ(d.dgvEdit4, 3, "確認済") : Typ(d.dgvEdit4, 4, "0") : Typ(d.dgvEdit4, 5, "0")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' Clicking column 1 of the new row opens the edit dialog filled in above and then
            ' reloads the row from it.
            ClickCell(frm.dgvRegister, 1, 2)
            ' 30000 - 5000 over the 9900 limit, income 0: 2.5 times addition (9900 + 14850)
            Assert.Equal({"0003", "佐藤　次郎", "30000", "5000", "24750", "2.5倍加算"}, Cells(frm.dgvRegister, 2).Where(Function(v, i) {2, 4, 10, 11, 13, 23}.Contains(i)))
            ClickCell(frm.dgvRegister, 0, 0)
            frm.btnCopy.PerformClick()
            ' The copy is appended as row 3 with an empty register number and the name and amount
            ' of row 0.
            Assert.Equal({"", "山田　太郎", "9900"}, Cells(frm.dgvRegister, 3).Where(Function(v, i) {2, 4, 13}.Contains(i)))
            ClickCell(frm.dgvRegister, 0, 3)
            ' Deleting the copy leaves the three original register numbers in order.
            frm.btnDelete.PerformClick()
            Assert.Equal({"0001", "0002", "0003"}, frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(2).Value.ToString()))
            Assert.Empty(_forced)
        End Using
    End Sub

    <Fact>
    Public Sub SaveDraftToWorkTablesAndRestoreIt()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, S2)
            Dim before = Cells(frm.dgvRegister, 1)
            frm.btnStore.PerformClick()
            Dim db = SchoolDb()
            ' One base row per student; 6 detail rows fit one row per target year, since 36 months
            ' from April span three years and the 3-month student in the period test has one.
            Assert.Equal(2L, Count(db, "SELECT COUNT(*) FROM W_JKSDAITYO_BASE"))
            ' Four application rows for two students, two for each.
            Assert.Equal(4L, Count(db, "SELECT COUNT(*) FROM W_SHINSEIINFO"))
            Assert.Equal(6L, Count(db, "SELECT COUNT(*) FROM W_JKSDAITYO_DETAIL"))
            frm.btnClear.PerformClick()
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            frm.btnRestore.PerformClick()
            Assert.Equal(2, frm.dgvRegister.Rows.Count)
            ' The second student's row must come back cell for cell after the draft is cleared and
            ' restored.
            Assert.Equal(before, Cells(frm.dgvRegister, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmWritesLedgerApplicationAndCsvThenShowsAndPrintsIt()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, S2)
            frm.btnDecide.PerformClick()
            Dim db = SchoolDb()
            ' Confirmation records processing class 01 with serial number 1 in the state table.
            Assert.Equal(1L, Count(db, "SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='01' AND STATUS='1' AND SERIAL_NUMBER=1"))
            Assert.Equal(2L, Count(db, "SELECT COUNT(*) FROM T_JKSDAITYO_BASE WHERE CREDIT_FLAG='0'"))
            Assert.Equal(2L, Count(db, "SELECT COUNT(*) FROM T_JKSDAITYO_SYUNYU"))
            Assert.Equal(12000L, Count(db, "SELECT PLAN_PAY_AMOUNT FROM T_JKSDAITYO_BASE WHERE REGISTER_ID='0002'"))
            Assert.Equal(4L, Count(db, "SELECT COUNT(*) FROM T_SHINSEIINFO WHERE APPLY_KUBUN IN ('01','04')"))
            ' Confirmation empties the draft work tables.
            Assert.Equal(0L, Count(db, "SELECT COUNT(*) FROM W_JKSDAITYO_BASE"))
            ' A-1: header (file, day, year, application no 1, modify no 1), founder, school, one row per student
            Dim lines = File.ReadAllLines(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "01_資格認定申請"), "*_A-1.csv").Single(), SJIS)
            ' Five lines: header, founder, school and one line for each of the two students, so
            ' lines(4) is the second student.
            Assert.Equal(5, lines.Length)
            Assert.EndsWith(vbTab & clsDefine._intShoriNendo & vbTab & "1" & vbTab & "1", lines(0))
            Assert.StartsWith("0" & vbTab & "013" & vbTab & "02" & vbTab & "0002" & vbTab & "01" & vbTab & "サンプル都立高等学校", lines(2))
            ' The third field joins the year mod 100, written as two digits, with 013-02-0002 and
            ' the register number 0002.
            Assert.Equal({"1", "0002", (clsDefine._intShoriNendo Mod 100).ToString("00") & "-013-02-0002-0002", "0002", "鈴木　花子"}, lines(4).Split(vbTab(0)).Take(5))
            ' Field 13 carries the second student's planned payment of 12000, the same value
            ' stored as PLAN_PAY_AMOUNT.
            Assert.Equal("12000", lines(4).Split(vbTab(0))(13))
            ' 表示 on a new screen shows the stored applications in view mode
            frm.Close()
            Dim frm2 = Open(Of frmSCRA010001)(msgs)
            frm2.btnDisp.PerformClick()
            Assert.Equal({"0001", "0002"}, frm2.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(2).Value.ToString()))
            ' View mode hides the insert button.
            Assert.False(frm2.btnIns.Visible)
            ' ファイル出力: 021 through the export dialog
            OnDialog(Of frmCMFP010001)(
                Sub(d)
                    d.btnOutPDF.PerformClick()
                    d.btnClose.PerformClick()
                End Sub)
            ' Print opens frmCMFP010001 modally, and the handler armed above clicks PDF output and
            ' then close.
            frm2.btnPrint.PerformClick()
            Dim pdf = Directory.GetFiles(clsDefine._strConfReportOutFolder, "帳票_認定申請者一覧_*.pdf")
            Assert.NotEmpty(pdf)
            Assert.Contains("鈴木", PdfText(pdf.Last()))
            Assert.Empty(_forced)
        End Using
    End Sub

    <Fact>
    Public Sub ShowWithNothingRegisteredSaysSo()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            frm.btnDisp.PerformClick()
            ' With nothing registered, Show reports MSG_011 and leaves the grid empty.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_011")))
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ConfirmIsRefusedWhileAGrantApplicationIsOpenAndForStudentsAlreadyRegistered()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Dim db = SchoolDb()
            ' This state row (processing class 08, status 1) is for the same school, course and
            ' year, which makes the form refuse confirmation.
            Exec(db, "INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SERIAL_NUMBER,DELETE_FLG,SYORI_KBN,MODIFY_TIMES,STATUS,SHINSEI_CSV_FILE_NAME) " &
                     "VALUES ('013','02','0002','01','" & clsDefine._intShoriNendo & "',1,0,'08','1','1','grant')")
            Import(frm, S1)
            frm.btnDecide.PerformClick()
            ' Only the text before the first "{" is compared, so the check does not depend on what
            ' the form puts into the placeholder.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_025", "").Split("{"c)(0).Trim()))
            Assert.Equal(0L, Count(db, "SELECT COUNT(*) FROM T_JKSDAITYO_BASE"))
            ' once the grant application is closed the confirmation goes through, and the same student cannot be confirmed twice
            Exec(db, "UPDATE T_STATE_MANAGE SET STATUS='3'")
            frm.btnDecide.PerformClick()
            Assert.Equal(1L, Count(db, "SELECT COUNT(*) FROM T_JKSDAITYO_BASE"))
            Import(frm, S1)
            frm.btnDecide.PerformClick()
            ' Importing and confirming the same student again is refused with MSG_018 naming
            ' register 0001.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_018", "0001")))
            ' Two state rows remain: the inserted row and the one from the single confirmation
            ' that succeeded.
            Assert.Equal(2L, Count(db, "SELECT COUNT(*) FROM T_STATE_MANAGE"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportedStudentCsvImportsAgainUnchanged()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, S2)
            ' Each row is joined with "|" into one string, so the whole grid is compared as a
            ' list.
            Dim before = frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", Cells(frm.dgvRegister, r.Index))).ToList()
            frm.btnStore.PerformClick()
            frm.btnRestore.PerformClick()
            frm.btnRecoverCsvOut.PerformClick()
            Dim outCsv = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報"), "student_*.csv").Single()
            ' Two lines for two students, with no header line.
            Assert.Equal(2, File.ReadAllLines(outCsv, SJIS).Length)
            ' The exported file is copied back as the import input to check that export and import
            ' match each other.
            File.Copy(outCsv, Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "student.csv"))
            frm.btnCsvIn.PerformClick()
            Assert.Equal(before, frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", Cells(frm.dgvRegister, r.Index))).ToList())
        End Using
    End Sub

    <Fact>
    Public Sub IncomeCategoryAndAdditionFollowTheIncomeLimitMaster()
        ' fees 30000, no reduction, monthly limit 9900; incomes at the bounds of M_SYOTOKU_GENDO (201404 rows)
        Dim rows = {("0", "2.5倍加算", "24750"), ("85499", "2.0倍加算", "19800"), ("85500", "1.5倍加算", "14850"),
                    ("257500", "加算なし", "9900"), ("304200", "所得制限", "0")}
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            ' Column 23 holds the category and column 13 the amount that the loop checks.
            Import(frm, rows.Select(Function(r, i) (i + 1) & "|生徒" & i & "|セイト|2009/05/01||{Y}/04/01|30000|0|36||1|" & r.Item1 & "|0|1|0|0|").ToArray())
            For i = 0 To rows.Length - 1
                Dim c = Cells(frm.dgvRegister, i)
                Assert.Equal({rows(i).Item2, rows(i).Item3}, {c(23), c(13)})
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SupportPeriodRunsFromTheStartMonthForTheRemainingMonthsWithinTheIncomePeriod()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            ' start in October, 3 months left: Oct-Dec paid; start in April, 36 months: paid Apr-Jun (income period), rest of 36 months kept as 0
            Import(frm, "1|山田　太郎|ヤマダ　タロウ|2009/05/01||{Y}/10/01|9900|0|3||1|0|0|1|0|0|",
                        "2|鈴木　花子|スズキ　ハナコ|2009/06/01||{Y}/04/01|9900|900|36||1|0|0|1|0|0|")
            frm.btnStore.PerformClick()
            Dim db = SchoolDb(), y = clsDefine._intShoriNendo
            ' The twelve month columns are joined into one string, with NULL and "" shown as "-";
            ' month 1 is April, so October is position 7.
            Dim state = Function(reg As String, year As Integer) CStr(TestEnv.Scalar(db, "SELECT " &
                String.Join(" || ", Enumerable.Range(1, 12).Select(Function(m) "ifnull(nullif(JUKYU_STATE_" & m & ",''),'-')")) &
                " FROM W_JKSDAITYO_STATE s JOIN W_JKSDAITYO_BASE b USING (CERTIFICATION_ID) WHERE b.REGISTER_ID='" & reg & "' AND s.TARGET_YEAR=" & year))
            Assert.Equal("------111---", state("0001", y))
            Assert.Equal("111000000000", state("0002", y))
            Assert.Equal("000000000000", state("0002", y + 2))
            Assert.Equal(1L, Count(db, "SELECT COUNT(*) FROM W_JKSDAITYO_DETAIL d JOIN W_JKSDAITYO_BASE b USING (CERTIFICATION_ID) WHERE b.REGISTER_ID='0001'"))
            ' 29700 = 9900 x 3 months from October to December.
            Assert.Equal(29700L, Count(db, "SELECT d.FEES_TOTAL FROM W_JKSDAITYO_DETAIL d JOIN W_JKSDAITYO_BASE b USING (CERTIFICATION_ID) WHERE b.REGISTER_ID='0001'"))
            ' 27000 = (9900 - 900 reduction) x 3 months from April to June.
            Assert.Equal(27000L, Count(db, "SELECT d.PAY_TOTAL FROM W_JKSDAITYO_DETAIL d JOIN W_JKSDAITYO_BASE b USING (CERTIFICATION_ID) WHERE b.REGISTER_ID='0002' AND d.TARGET_YEAR=" & y))
        End Using
    End Sub

    <Fact>
    Public Sub MalformedStudentRowsAreRefusedWithRowAndItem()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA010001)(msgs)
            Import(frm, S1, "2|鈴木　花子|スズキ　ハナコ|2009/06/01||{Y}/04/01|12000|0|36||1|abc|0|1|0|0|")
            ' Non-numeric income is reported with row 2 and the item name.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_005", "2", "保護者1の市町村民税所得割額")))
            Import(frm, S1, "2|鈴木　花子|スズキ　ハナコ")
            ' A row with too few fields is reported as an item-count error.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_005", "2", "項目数")))
            Import(frm, "1||ヤマダ　タロウ|2009/05/01||{Y}/04/01|9900|0|36||1|0|0|1|0|0|")
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA010001", "MSG_005", "1", "氏名")))
            ' Any refused row leaves the grid empty, even when the other rows are valid.
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
            ' A refused file stays in the input folder instead of being moved to 99_取込済みCSV.
            Assert.True(File.Exists(Path.Combine(clsDefine._strConfCsvInFolder, "00_生徒情報", "student.csv")))
        End Using
    End Sub

    ' 番号|氏名|カナ|生年月日|住所|開始年月日|単位授業料|減免額|支給限度期間|支給限度単位|申請しない|確認1|所得1|所得1-2|確認2|所得2|所得2-2|メモ|グループ名|単位数|開始年月|履修期間|メモ
    Private Const U1 As String = "1|田中　一郎|タナカ　イチロウ|2009/05/01|東京都港区|{Y}/04/01|4812|0|36|74||1|50000|0|1|0|0||国語|10|{Y}/04/01|12|"
    Private Const U1b As String = "1|田中　一郎|タナカ　イチロウ|2009/05/01|東京都港区|{Y}/04/01|4812|0|36|74||1|50000|0|1|0|0||数学|5|{Y}/04/01|12|"
    ''' <summary>
    ''' 20 units at 6000 over 12 months gives 10000 a month, above the limit of 4812 x 20 / 12 =
    ''' 8020.
    ''' </summary>
    Private Const U2 As String = "2|中村　花子|ナカムラ　ハナコ|2009/06/01|東京都品川区|{Y}/04/01|6000|0|36|74||1|300000|0|1|0|0||英語|20|{Y}/04/01|12|"

    Private Shared Sub ImportUnits(frm As frmSCRA030001, ParamArray lines As String())
        StudentCsv("student_units.csv", lines)
        frm.btnCsvIn.PerformClick()
    End Sub

    <Fact>
    Public Sub ImportCreditStudentsCalculatesGroupsUnitsAndAmounts()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ImportUnits(frm, U1, U1b, U2)
            ' Three lines give two rows, because U1 and U1b share number 1 and become two groups
            ' of one student.
            Assert.Equal(2, frm.dgvRegister.Rows.Count)
            ' student 1: 国語 10 + 数学 5 = 15 units at 4812 over 12 months: 4812 x 15 / 12 = 6015 a month
            Assert.Equal({"4812", "0", "4812", "15", "6015"}, Cells(frm.dgvRegister, 0).Skip(12).Take(5))
        End Using
    End Sub

    <Fact>
    Public Sub EditCreditApplicantAndItsGroupsRecalculates()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ImportUnits(frm, U1, U1b, U2)
            ' 単位情報 of student 2: add 理科 10 units, delete 英語 (20 units)
            OnDialog(Of frmSCRA030003)(
                Sub(d)
                    d.txtGroupName.Text = "理科" : d.txtTanniSuu.Text = "10" : d.txtKaisiNenngetu.Text = clsDefine._intShoriNendo & "/04/01" : d.txtRishuuKikan.Text = "12"
                    d.btnAdd.PerformClick()
                    ' Row 0 is 英語, so the delete removes its 20 units and leaves the 10 units of
                    ' 理科.
                    d.dgvEdit3.CurrentCell = d.dgvEdit3(1, 0)
                    d.tbnDelete.PerformClick()
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ' Column 2 opens the units dialog frmSCRA030003, while column 1 opens the details
            ' dialog frmSCRA030002.
            ClickCell(frm.dgvRegister, 2, 1)
            ' 6000 x 10 / 12 = 5000 a month against a limit of 4812 x 10 / 12 = 4010, no addition
            Assert.Equal({"10", "4010"}, Cells(frm.dgvRegister, 1).Skip(15).Take(2))
            ' 詳細 of student 1: unit fee lowered to 3000, 15 units: 3000 x 15 / 12 = 3750 under the limit
            OnDialog(Of frmSCRA030002)(
                Sub(d)
                    ' Column 1 of the details grid is the unit fee.
                    Typ(d.dgvEdit3, 1, "3000")
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ClickCell(frm.dgvRegister, 1, 0)
            Assert.Equal({"3000", "0", "4812", "15", "3750"}, Cells(frm.dgvRegister, 0).Skip(12).Take(5))
            Assert.Empty(_forced)
        End Using
    End Sub

    <Fact>
    Public Sub CreditDraftConfirmPrintAndStudentCsv()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ImportUnits(frm, U1, U1b, U2)
            Dim before = frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", Cells(frm.dgvRegister, r.Index))).ToList()
            Dim db = SchoolDb()
            ' 一時保存 / 復元
            frm.btnStore.PerformClick()
            ' One work group row per group line: 国語 and 数学 for student 1 and 英語 for student 2.
            Assert.Equal(3L, Count(db, "SELECT COUNT(*) FROM W_GROUP_INFO"))
            Assert.Equal(2L, Count(db, "SELECT COUNT(*) FROM W_JKSDAITYO_BASE WHERE CREDIT_FLAG='1'"))
            frm.btnClear.PerformClick()
            frm.btnRestore.PerformClick()
            Assert.Equal(before, frm.dgvRegister.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", Cells(frm.dgvRegister, r.Index))).ToList())
            ' CSV出力: student_units_<time>.csv, one line per group
            frm.btnRecoverCsvOut.PerformClick()
            Dim outCsv = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "00_生徒情報"), "student_units_*.csv").Single()
            ' Field 18 (counted from 0) is the group name, after the 18 student fields that come
            ' first on each line.
            Assert.Equal({"国語", "数学", "英語"}, File.ReadAllLines(outCsv, SJIS).Select(Function(l) l.Split(vbTab(0))(18)))
            ' 確定: ledger with groups and units, A-1-2
            frm.btnDecide.PerformClick()
            Assert.Equal(1L, Count(db, "SELECT COUNT(*) FROM T_STATE_MANAGE WHERE SYORI_KBN='01'"))
            Assert.Equal(3L, Count(db, "SELECT COUNT(*) FROM T_GROUP_INFO"))
            ' 8020 = 4812 x 20 / 12, the limit, because 6000 x 20 / 12 = 10000 exceeds it and
            ' income of 300000 adds nothing.
            Assert.Equal(8020L, Count(db, "SELECT PLAN_PAY_AMOUNT FROM T_JKSDAITYO_BASE WHERE REGISTER_ID='0002' AND CREDIT_FLAG='1'"))
            Assert.True(Count(db, "SELECT COUNT(*) FROM T_JKSDAITYO_UNITS") > 0)
            Assert.Equal(0L, Count(db, "SELECT COUNT(*) FROM W_GROUP_INFO"))
            Dim lines = File.ReadAllLines(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "01_資格認定申請"), "*_A-1-2.csv").Single(), SJIS)
            Assert.Contains(lines, Function(l) l.Contains("中村　花子"))
            ' ファイル出力: 022
            OnDialog(Of frmCMFP010001)(
                Sub(d)
                    d.btnOutPDF.PerformClick()
                    d.btnClose.PerformClick()
                End Sub)
            frm.btnPrint.PerformClick()
            Dim pdf = Directory.GetFiles(clsDefine._strConfReportOutFolder, "帳票_認定申請者一覧(単位制)_*.pdf")
            Assert.NotEmpty(pdf)
            Assert.Contains("中村", PdfText(pdf.Last()))
            Assert.Empty(_forced)
        End Using
    End Sub

    <Fact>
    Public Sub CreditAmountFollowsUnitsUnitFeeAndRegisterPeriod()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ' unit fee 3000 with 1000 reduction, 24 units over 24 months: (3000 - 1000) x 24 / 24 = 2000 a month, under 4812 x 24 / 24
            ' no group: no units registered, nothing paid
            ImportUnits(frm, "1|田中　一郎|タナカ　イチロウ|2009/05/01||{Y}/04/01|3000|1000|36|74||1|300000|0|1|0|0||国語|24|{Y}/04/01|24|",
                             "2|中村　花子|ナカムラ　ハナコ|2009/06/01||{Y}/04/01|4812|0|36|74||1|300000|0|1|0|0|")
            Assert.Equal({"3000", "1000", "4812", "24", "2000"}, Cells(frm.dgvRegister, 0).Skip(12).Take(5))
            ' A student with no group has an empty unit count and a monthly amount of 0.
            Assert.Equal({"", "0"}, Cells(frm.dgvRegister, 1).Skip(15).Take(2))
        End Using
    End Sub

    <Fact>
    Public Sub MalformedCreditRowsAreRefusedWithRowAndItem()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ' the same group twice for one student, a group without units
            ImportUnits(frm, U1, U1)
            ' The repeated group is reported at row 2, the second line.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA030001", "MSG_005", "2", "グループ名")))
            ImportUnits(frm, U1, U1b.Replace("|数学|5|", "|数学||"))
            ' A group line with no units is refused with the row and the item name.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA030001", "MSG_005", "2", "単位数")))
            ImportUnits(frm, U1.Replace("|74|", "|x|"))
            ' Replacing 74 with a non-numeric value makes the unit limit item invalid at row 1.
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCRA030001", "MSG_005", "1", "支給限度単位")))
            Assert.Equal(0, frm.dgvRegister.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeletingTheFirstGroupAfterAReloadRemovesThatGroup()
        Using msgs As New MsgCatcher
            Dim frm = Open(Of frmSCRA030001)(msgs)
            ImportUnits(frm, U1, U1b, U2)
            ' 単位情報 of student 1: 数学 entered and updated unchanged (the grid is reloaded), then 国語 picked and deleted
            OnDialog(Of frmSCRA030003)(
                Sub(d)
                    d.dgvEdit3.CurrentCell = d.dgvEdit3(0, 1)
                    ' Update is pressed on row 1 (数学) without changes; it reloads the grid before
                    ' the first row is picked again.
                    d.btnUpdate.PerformClick()
                    d.dgvEdit3.CurrentCell = d.dgvEdit3(0, 0)
                    ' The row is both made current and selected before the delete, so it is the
                    ' group removed.
                    d.dgvEdit3.Rows(0).Selected = True
                    d.tbnDelete.PerformClick()
                    d.btnDecideEnd.PerformClick()
                End Sub)
            ClickCell(frm.dgvRegister, 2, 0)
            ' 数学 left: 5 units, 4812 x 5 / 12 = 2005
            Assert.Equal({"5", "2005"}, Cells(frm.dgvRegister, 0).Skip(15).Take(2))
            Assert.Empty(_forced)
        End Using
    End Sub
End Class
