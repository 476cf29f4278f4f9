' ファイル出力 dialog (frmCMFP010001) and 様式出力 (frmCMFO010001): the layouts of Data/Report filled from the
' school's database by the program's own report code, written to PDF/Excel and read back (pdftotext, NPOI).
Imports System.Diagnostics
Imports NPOI.HSSF.UserModel

''' <summary>
''' Each test rebuilds the environment and the in-memory masters in the constructor, selects a
''' school of one type, adds students, and produces a report the way a user does. It then reads the
''' written PDF with pdftotext or the Excel file with NPOI, and looks for the expected text.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' These constants go into the output dialog's argument list, but SelectSchool and Student also
    ''' write '13' and '9901' as literals, so changing a constant means changing those literals too.
    ''' </summary>
    Private Const TDFK As String = "13", SCHOOL As String = "9901", COURSE As String = "01"
    ''' <summary>
    ''' The processing year is the current calendar year, so every year-based value and date the
    ''' tests write moves with the clock.
    ''' </summary>
    Private ReadOnly _nendo As Integer = Date.Now.Year

    Public Sub New()
        ' The environment is reset before the wareki, code and report masters are loaded into
        ' memory, so each test starts from the same state.
        TestEnv.Reset()
        clsCommon.setWarekiMaster()
        clsCommon.setCodeMaster()
        clsCommon.setReportMaster()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms is copied to a list first because closing a form removes it from that
        ' collection, and changing a collection while enumerating it throws.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Opens a new connection for each statement and runs the text as given, without parameters, so
    ''' any quoting must already be in the SQL.
    ''' </summary>
    Private Shared Sub Sql(dbFile As String, sql As String)
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & dbFile)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>Adds a row to a master table of MASTER.db unless one with the same key values is there.</summary>
    Private Shared Sub Master(table As String, keys As String, cols As String, values As String)
        ' Keys, columns and values are split on commas, so no value may contain a comma; a key
        ' missing from cols gives IndexOf -1 and the lookup throws.
        Dim k = keys.Split(","c), v = values.Split(","c), c = cols.Split(","c).ToList()
        ' Each key's value is found by the key's position in cols; for example
        ' CATEGORY_CODE,CODE_VALUE against the values '0007','04','学校種' builds
        ' CATEGORY_CODE='0007' AND CODE_VALUE='04'.
        Dim where = String.Join(" AND ", k.Select(Function(x) x & "=" & v(c.IndexOf(x))))
        ' INSERT … SELECT … WHERE NOT EXISTS makes repeated calls harmless: a second SelectSchool
        ' in the same MASTER.db adds no duplicate master rows.
        Sql(Path.Combine(TestEnv.DataDir, "DB", "MASTER.db"),
            "INSERT INTO " & table & " (" & cols & ") SELECT " & values & " WHERE NOT EXISTS (SELECT 1 FROM " & table & " WHERE " & where & ")")
    End Sub

    ''' <summary>Selects a school of the given type as the school selection screen does, with its master rows and a
    ''' fresh school database made from the School.db template; returns that database's path.</summary>
    Private Function SelectSchool(syu As String) As String
        ' The school type passed in goes both into the common info here and into the M_SCHOOL,
        ' M_CODE and M_SYOTOKU_GENDO rows below, so every row matches the selected type.
        clsCommon.subSetCommonInfo(_nendo.ToString(), SCHOOL, syu, COURSE, "みなと高等学校", TDFK, _nendo)
        Master("M_TDFK", "TDFK_ID", "TDFK_ID,TDFK_NAME,CHIJI,CHIJI_NAME,KYOUIKU_IINKAI_NAME", "'13','東京都','東京都知事','都知事花子','東京都教育委員会'")
        Master("M_SCL_SETTISYA", "SETTISYA_ID", "TDFK_ID,SETTISYA_KBN,SETTISYA_ID,SETTISYA_NAME,DAIHYO_YAKU,DAIHYO_NAME", "'13','1','9901','学校法人みなと学園','理事長','港一郎'")
        Master("M_SCHOOL", "SCHOOL_ID", "TDFK_ID,SCHOOL_ID,SCHOOL_NAME,SCHOOL_SYU,COURSE,SETTISYA_KBN,SETTISYA_ID,ADDRESS1,ADDRESS2,ADDRESS3,YAKUSYOKU,DAIHYOSYA",
               "'13','9901','みなと高等学校','" & syu & "','" & COURSE & "','1','9901','東京都','港区','芝公園1-1','校長','港太郎'")
        Master("M_CODE", "CATEGORY_CODE,CODE_VALUE", "CATEGORY_CODE,CODE_VALUE,CODE_NAME", "'0007','" & syu & "','学校種'")
        ' This row's KASAN_KBN_CODE '2' is the code the income rows use, so a student whose income
        ' row carries '2' is counted under 加算なし on the applicant list.
        Master("M_SYOTOKU_GENDO", "TARGET_YEAR,SCHOOL_SYU,COURSE,KASAN_KBN_CODE", "TARGET_YEAR,SCHOOL_SYU,COURSE,KASAN_KBN_CODE,KASAN_KBN_NAME", "'201404','" & syu & "','" & COURSE & "','2','加算なし'")
        Dim db = clsCommon.getSchoolFilePath()
        ' Copying with overwrite gives each call a fresh database from the template and drops
        ' anything an earlier call added.
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), db, True)
        Sql(db, "INSERT INTO T_STATE_MANAGE (SERIAL_NUMBER,TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SYORI_KBN) VALUES (1,'13','" & syu & "','9901','" & COURSE & "','" & _nendo & "','01')")
        Return db
    End Function

    ''' <summary>Adds a student with one application (kubun, status) of the school's processing year.</summary>
    Private Sub Student(db As String, id As String, name As String, credit As String, serial As Integer, kubun As String, status As String, Optional bikou As String = "")
        ' The base row is inserted only when no row has that certification id, so calling Student
        ' twice for one id adds a second application but keeps one ledger row.
        Sql(db, "INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,REGISTER_ID,NAME,SCHOOL_ID,SCHOOL_SYU,COURSE,CREDIT_FLAG,FEES,REDUCE_AMOUNT,PLAN_BASE_AMOUNT,PLAN_ADD_AMOUNT,PLAN_PAY_AMOUNT) " &
                "SELECT '" & id & "','R" & id & "','" & name & "','9901','" & clsDefine._strSchoolShu & "','" & COURSE & "','" & credit & "',9900,0,9900,0,9900 WHERE NOT EXISTS (SELECT 1 FROM T_JKSDAITYO_BASE WHERE CERTIFICATION_ID='" & id & "')")
        ' All dates come from the processing year; SETVALUE10 carries the serial, so serial 11
        ' gives 教第11号.
        Sql(db, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,SCHOOL_SERIAL_NUMBER,STATUS,APPLY_KUBUN,START_YM,BIKOU,SETVALUE,SETVALUE2,SETVALUE9,SETVALUE10) VALUES ('" &
                id & "'," & serial & ",1,'" & status & "','" & kubun & "','" & _nendo & "-06-01','" & bikou & "','" & _nendo & "-04-01','" & _nendo & "-07-01','" & _nendo & "-06-10','教第" & serial & "号')")
    End Sub

    ''' <summary>Opens the file output dialog for the reports, presses the PDF (or Excel) button and answers its questions.</summary>
    Private Function Export(ids As String(), Optional excel As Boolean = False) As List(Of String)
        ' The report ids go in as the first ArrayList; the second repeats the constants with the
        ' current school type from clsDefine.
        Dim frm As New frmCMFP010001(New ArrayList(ids), New ArrayList From {TDFK, clsDefine._strSchoolShu, SCHOOL, COURSE, 1, "01"}, False)
        Using msgs As New MsgCatcher
            frm.Show()
            If excel Then frm.btnOutExcel.PerformClick() Else frm.btnOutPDF.PerformClick()
            ' DoEvents lets queued window messages from the button's work run before the caught
            ' texts are returned.
            Application.DoEvents()
            ' The texts are taken while the catcher is still in scope, before Using disposes it.
            Return msgs.Texts
        End Using
    End Function

    Private Shared Function OutFile(pattern As String) As String
        ' Single throws when no file or more than one file matches, so each pattern must match
        ' exactly one output.
        Return Directory.GetFiles(clsDefine._strConfReportOutFolder, pattern).Single()
    End Function

    Private Shared Function PdfText(file As String, Optional page As Integer = 0) As String
        ' A positive page adds -f and -l to extract that page alone; for example page 2 gives -f 2
        ' -l 2 "file" -, and the trailing - sends the text to standard output.
        Dim args = If(page > 0, "-f " & page & " -l " & page & " ", "") & """" & file & """ -"
        Using p = Process.Start(New ProcessStartInfo("pdftotext", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Standard output is read to the end before WaitForExit, so a full pipe buffer cannot
            ' leave both processes waiting on each other.
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>
    ''' Only the first sheet is read; every cell's string value is joined with "|", so an assertion
    ''' can search the whole sheet as one string.
    ''' </summary>
    Private Shared Function XlsText(file As String) As String
        Using fs = IO.File.OpenRead(file)
            Dim sheet = New HSSFWorkbook(fs).GetSheetAt(0)
            Dim cells As New List(Of String)
            For r = 0 To sheet.LastRowNum
                Dim row = sheet.GetRow(r)
                ' GetRow returns Nothing for rows that were never written, and those rows are
                ' skipped.
                If row IsNot Nothing Then cells.AddRange(row.Cells.Select(Function(c) c.StringCellValue))
            Next
            Return String.Join("|", cells)
        End Using
    End Function

    <Fact>
    Public Sub SectionListReportListsTheStudentsWithTheFooterCount()
        Dim db = SelectSchool("04")                                   ' national/private: KokusiYoshiki22.rpx
        ' Credit flag 01, serial 11, kubun 02, status 3 with the remark 家計急変, which the list must
        ' show next to the name.
        Student(db, "C0001", "山田一郎", "01", 11, "02", "3", "家計急変")
        Export({"220"})
        Dim text = PdfText(OutFile("帳票_支給停止申出者一覧_1_*.pdf"))
        Assert.Contains("支給停止申出者一覧", text)
        Assert.Contains("みなと高等学校", text)
        Assert.Contains("山田一郎", text)
        Assert.Contains("家計急変", text)
        ' 1名 is the footer count for the single student added above.
        Assert.Contains("1名", text)
    End Sub

    <Fact>
    Public Sub PageNoticeReportCarriesTheIniWordingToPdfAndExcel()
        Dim db = SelectSchool("02")                                   ' prefectural: KenrituYoshiki24.rdlx + .ini
        Student(db, "C0002", "鈴木花子", "0", 12, "02", "2")
        Export({"240"})
        Dim text = PdfText(OutFile("帳票_支給停止通知_*.pdf"))
        Assert.Contains("高等学校等就学支援金支給停止通知書", text)
        Assert.Contains("鈴木花子", text)
        ' The expected name is the one that SelectSchool's Master call wrote into M_TDFK.
        Assert.Contains(CStr(TestEnv.Scalar("MASTER.db", "SELECT KYOUIKU_IINKAI_NAME FROM M_TDFK WHERE TDFK_ID='13'")), text)
        ' The same report is then written to Excel; its .xls extension keeps OutFile's pattern
        ' apart from the PDF.
        Export({"240"}, excel:=True)
        Assert.Contains("鈴木花子", XlsText(OutFile("帳票_支給停止通知_*.xls")))
    End Sub

    <Fact>
    Public Sub ApplicantListStartsWithTheHeadCountPage()
        Dim db = SelectSchool("03")                                   ' municipal: ItirituYoshiki02-1.rpx + KyotsuYoshiki02-1.rpx
        Student(db, "C0003", "佐藤次郎", "0", 21, "01", "1")
        ' The second call adds the 04 application under the same id; the base row stays single.
        Student(db, "C0003", "佐藤次郎", "0", 22, "04", "1")
        ' The income row sits on the 04 application's serial and uses KASAN_KBN '2', which is why
        ' page 1 is expected to show 加算なし with 1名.
        Sql(db, "INSERT INTO T_JKSDAITYO_SYUNYU (CERTIFICATION_ID,SERIAL_NUMBER,KASAN_KBN) VALUES ('C0003',22,'2')")
        Export({"021"})
        Dim file = OutFile("帳票_認定申請者一覧_1_*.pdf")
        Dim count = PdfText(file, 1)
        Assert.Contains("人数集計", count)
        Assert.Matches("加算なし\s+1名", count)
        Dim list = PdfText(file, 2)
        Assert.Contains("佐藤次郎", list)
        Assert.Contains("9,900円", list)
        Assert.DoesNotContain("#,0円", list)                          ' 支給額 formatted as a number, not the format text
        Assert.Contains("高等学校（全日制）", list)                   ' 課程 whole after the report drops its first character
    End Sub

    <Fact>
    Public Sub ApprovalListPrintsAStudentWithoutRemainingPeriod()
        Dim db = SelectSchool("04")                                   ' KokusiYoshiki05-1.rpx
        Student(db, "C0005", "高橋四郎", "0", 31, "01", "2")
        Student(db, "C0005", "高橋四郎", "0", 32, "04", "2")
        ' Only the 01 application (serial 31) is changed, setting SETVALUE to '2' and clearing
        ' SETVALUE2.
        Sql(db, "UPDATE T_SHINSEIINFO SET SETVALUE='2', SETVALUE2=NULL WHERE SERIAL_NUMBER=31")
        Sql(db, "INSERT INTO T_JKSDAITYO_SYUNYU (CERTIFICATION_ID,SERIAL_NUMBER,KASAN_KBN) VALUES ('C0005',32,'2')")
        Export({"051"})
        Dim list = PdfText(OutFile("帳票_*資格認定結果一覧_*.pdf"), 2)
        Assert.Contains("高橋四郎", list)
    End Sub

    <Fact>
    Public Sub ReportWithoutDataIsReportedAndWritesNoFile()
        SelectSchool("04")
        ' No student is added, so report 230 has no rows to print.
        Dim msgs = Export({"230"})
        Assert.Contains(msgs, Function(t) t.Contains(clsMsgCommon.GetMessage("frmCMFP010001", "MSG_002", "", "", "")))
        Assert.Empty(Directory.GetFiles(clsDefine._strConfReportOutFolder, "帳票_支給停止者一覧_*"))
    End Sub

    <Fact>
    Public Sub FormOutputScreenWritesTheSchoolsApplicationFormAndTheBlankSheet()
        SelectSchool("04")
        Dim frm As New frmCMFO010001
        Using msgs As New MsgCatcher
            frm.Show()
            ' Choosing this entry fills CmdGakkou, which is expected to hold the same school
            ' twice.
            frm.cmbSettiShamei.SelectedItem = "0002|東京都"
            Assert.Equal({"0002|サンプル都立高等学校", "0002|サンプル都立高等学校"}, frm.CmdGakkou.Items.Cast(Of String)())
            frm.CmdGakkou.SelectedIndex = 1                           ' the school's second entry: 定時制
            Assert.Equal("高等学校（定時制）", frm.txtKateiTou.Text)
            frm.rdoJyukyuu01.Checked = True                           ' 011: the school's own data
            frm.btnPDF.PerformClick()
            frm.rdoJyukyuu02.Checked = True                           ' 012: blank sheet
            frm.btnExcel.PerformClick()
        End Using
        Dim text = PdfText(OutFile("帳票_受給資格認定申請書（その１）_*.pdf"))
        ' The expected name is read from M_TDFK's row for '013'.
        Assert.Contains(CStr(TestEnv.Scalar("MASTER.db", "SELECT KYOUIKU_IINKAI_NAME FROM M_TDFK WHERE TDFK_ID='013'")), text)
        Assert.Contains("殿", text)
        Assert.Contains("サンプル都立高等学校", text)
        Assert.Contains("高等学校（定時制）", text)
        Assert.Contains("受給資格認定申請書（その１）(別紙)", XlsText(OutFile("帳票_受給資格認定申請書（その１）(別紙)_*.xls")))
    End Sub
End Class
