' 学校選択画面 of both builds, the masters, 環境設定, バックアップ and the masked copy:
' each screen driven through its own buttons on a data folder with a small set of prefectures, founders and schools.
Imports System.Text.RegularExpressions

Public Class SelectionMasterTests
    Implements IDisposable

    ''' <summary>
    ''' Folder under TestEnv.DataDir that holds MASTER.db, the School.db template and the per-school
    ''' copies. The backup test looks for its files in the BackUp folder under it, and the masking
    ''' tests look for their run folder under mask.
    ''' </summary>
    Private Shared ReadOnly DbDir As String = Path.Combine(TestEnv.DataDir, "DB")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this seeding runs before every test and
    ''' Dispose runs after it. Tests may therefore change rows and files freely.
    ''' </summary>
    Public Sub New()
        TestEnv.Reset()
        clsCommon.setWarekiMaster()
        ' The current prefecture is 013 (Tokyo). The seed puts schools in both 013 and 027, so the
        ' tests can show which screens stay inside the current prefecture and which list every
        ' prefecture.
        clsDefine._strTDFKCode = "013"
        clsDefine._strTDFKName = "東京都"
        ' Rows are deleted but the tables are kept, so the schema stays. Emptying M_DATABASE_INFO
        ' means every test starts with no school database registered.
        For Each t In {"M_TDFK", "M_SCL_SETTISYA", "M_SCHOOL", "M_DATABASE_INFO", "M_SCL_SETTISYA_SETTEI", "M_SCHOOL_SETTEI"}
            Sql("MASTER.db", "DELETE FROM " & t)
        Next
        ' Osaka's CHIJI is empty, so a value saved on row 027 by the prefecture master test is
        ' plainly visible.
        Sql("MASTER.db", "INSERT INTO M_TDFK (TDFK_ID,TDFK_NAME,CHIJI) VALUES ('013','東京都','東京都知事'),('027','大阪府','')")
        Sql("MASTER.db", "INSERT INTO M_SCL_SETTISYA (TDFK_ID,SETTISYA_KBN,SETTISYA_ID,SETTISYA_NAME,DAIHYO_YAKU,DAIHYO_NAME,DELETE_FLG) VALUES " &
            "('013','4','0001','学校法人みなと学園','理事長','港一郎',0),('027','4','0009','学校法人なにわ学園','理事長','浪花次郎',0)")
        ' 0002 has no founder; 0103 is another school kind and course; 0500 belongs to another prefecture
        Sql("MASTER.db", "INSERT INTO M_SCHOOL (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,SCHOOL_NAME,SETTISYA_KBN,SETTISYA_ID,DELETE_FLG) VALUES " &
            "('013','02','0001','01','みなと高等学校','4','0001',0),('013','02','0002','01','青空高等学校','','',0)," &
            "('013','03','0103','02','北星高等学校','4','0001',0),('027','02','0500','01','なにわ北高等学校','4','0009',0)")
        ' Called after the inserts, so any master data these load comes from the seeded rows, not
        ' from earlier contents.
        clsCommon.setCodeMaster()
        clsCommon.setSchoolMaster()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list is copied first because closing a form removes it from Application.OpenForms.
        ' Enumerating the live collection while it shrinks would break the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Opens a new connection for each statement, with db taken as a file name inside DbDir. The
    ''' connection string does not set FailIfMissing, so a missing file would be created empty. That
    ''' is why school files are made with SchoolDb before rows are written to them.
    ''' </summary>
    Private Shared Sub Sql(db As String, text As String)
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & Path.Combine(DbDir, db))
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = text
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the scalar as text, so counts compare as strings. For example, COUNT(*) = 1 becomes
    ''' "1", and a NULL or missing result becomes "".
    ''' </summary>
    Private Shared Function Q(db As String, text As String) As String
        Return Convert.ToString(TestEnv.Scalar(db, text))
    End Function

    ''' <summary>A school database made from the template, as setSchoolDB would make it.</summary>
    Private Shared Function SchoolDb(name As String) As String
        ' Overwrites an existing copy. It returns the name so the call can be nested in Sql, as in
        ' Sql(SchoolDb(...), ...).
        File.Copy(Path.Combine(DbDir, "School.db"), Path.Combine(DbDir, name), True)
        Return name
    End Function

    ''' <summary>
    ''' Builds the expected text from the same message source the forms use. The assertions then
    ''' check that a caught text contains it, rather than comparing against fixed strings.
    ''' </summary>
    Private Shared Function Msg(frm As String, id As String, Optional p1 As String = "", Optional p2 As String = "") As String
        Return clsMsgCommon.GetMessage(frm, id, p1, p2, "")
    End Function

    ''' <summary>Makes the row whose cells satisfy the test the grid's current row, as a click on it does.</summary>
    Private Shared Sub Pick(dgv As DataGridView, test As Func(Of DataGridViewRow, Boolean))
        ' First throws when no row matches, so a wrong key fails the test here rather than at a
        ' later assertion.
        Dim row = dgv.Rows.Cast(Of DataGridViewRow)().First(test)
        ' A grid only accepts a visible cell as current, so the first visible one is taken. Hidden
        ' key columns would throw.
        dgv.CurrentCell = row.Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
    End Sub

    Private Shared Function Column(dgv As DataGridView, col As Integer) As String()
        Return dgv.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(col).Value)).ToArray()
    End Function

    Private Shared Function IsOpen(Of T As Form)() As Boolean
        Return Application.OpenForms.OfType(Of T)().Any()
    End Function

    Private Shared Sub ChooseTag(cmb As ComboBox, code As String)
        ' The combo's Tag holds an ArrayList of codes, in the same order as its items. A code not
        ' in the list gives IndexOf = -1, which leaves nothing selected.
        cmb.SelectedIndex = CType(cmb.Tag, ArrayList).IndexOf(code)
    End Sub

    '---------------------------------------------------------------- 学校選択画面
    <Fact>
    Public Sub SelectingASchoolRegistersAndCopiesItsDatabaseOnceThenOpensTheSchoolMenu()
        Using New MsgCatcher
            Dim frm As New frmCMSR010001
            frm.Show()
            ' School 0001 has a founder. Its database name is built as prefecture 013 + kind 02 +
            ' id 0001 + ".db", giving 013020001.db. The course 01 does not appear in the name.
            Pick(frm.dgvSchoolList, Function(r) CStr(r.Cells(0).Value) = "0001")
            frm.btnSelect.PerformClick()
            Assert.True(IsOpen(Of frmCMCM010001)())
            Assert.Equal("013020001.db", Q("MASTER.db", "SELECT DATABASE_NAME FROM M_DATABASE_INFO WHERE TDFK_ID='013' AND SCHOOL_SYU='02' AND SCHOOL_ID='0001' AND COURSE='01'"))
            Assert.Equal("みなと高等学校", clsDefine._strSchoolName)
            ' every table the code names is in the copied template or in MASTER
            Assert.Empty(GetType(clsDefine.clsDbTableName).GetFields().Select(Function(f) CStr(f.GetValue(Nothing))).
                Where(Function(t) Not clsCommon.funcCheckTable({t}, Path.Combine(DbDir, If(t.StartsWith("M_"), "MASTER.db", "013020001.db")))))
            ' the second selection finds the row and the file and keeps both as they are
            Sql("013020001.db", "INSERT INTO T_STATE_MANAGE (SCHOOL_ID) VALUES ('0001')")
            ' The same form selects again after the menu is open. One registration row and the
            ' inserted T_STATE_MANAGE row both survive, so the second pass neither adds a row nor
            ' copies the template over the file.
            frm.btnSelect.PerformClick()
            Assert.Equal("1", Q("MASTER.db", "SELECT COUNT(*) FROM M_DATABASE_INFO"))
            Assert.Equal("1", Q("013020001.db", "SELECT COUNT(*) FROM T_STATE_MANAGE"))
        End Using
    End Sub

    <Fact>
    Public Sub SelectionStopsWithoutTheTemplateOrWithAnOutdatedSchoolDatabase()
        ' With the template renamed there is nothing to copy from. It is moved back before the
        ' second half of the test.
        File.Move(Path.Combine(DbDir, "School.db"), Path.Combine(DbDir, "School.bak"))
        Using msgs As New MsgCatcher
            Dim frm As New frmCMSR010001
            frm.Show()
            Pick(frm.dgvSchoolList, Function(r) CStr(r.Cells(0).Value) = "0001")
            frm.btnSelect.PerformClick()
            Assert.False(IsOpen(Of frmCMCM010001)())
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMSR010001", "MSG_002")))
            Assert.False(File.Exists(Path.Combine(DbDir, "013020001.db")))

            File.Move(Path.Combine(DbDir, "School.bak"), Path.Combine(DbDir, "School.db"))
            ' The school file now exists but lacks a table. Selection must refuse it with MSG_004
            ' instead of opening the menu.
            Sql(SchoolDb("013020001.db"), "DROP TABLE W_SHINSEIINFO_BEF_KINGAKU_DTL")
            frm.btnSelect.PerformClick()
            Assert.False(IsOpen(Of frmCMCM010001)())
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("clsCommon", "MSG_004", clsCommon.getSchoolFilePath())))
        End Using
    End Sub

    <Fact>
    Public Sub SchoolBuildListsSchoolsWithAFounderFilteredByCodeNameAndCourse()
        Using New MsgCatcher
            Dim frm As New frmCMSR010001
            frm.Show()
            ' The school build lists every prefecture's schools that have a founder: 0001 and 0103
            ' from 013, and 0500 from 027. School 0002 is left out because it has no founder.
            Assert.Equal({"0001", "0103", "0500"}, Column(frm.dgvSchoolList, 0))
            ' "0001" contains "01" yet is not listed, while "0103" is. So the code filter matches
            ' the start of the code, not any part of it.
            frm.txtSchoolCode.Text = "01"
            frm.btnSearch.PerformClick()
            Assert.Equal({"0103"}, Column(frm.dgvSchoolList, 0))
            ' Clear empties the list instead of reloading every school.
            frm.btnClear.PerformClick()
            Assert.Empty(Column(frm.dgvSchoolList, 0))
            ' "北" keeps なにわ北高等学校, where it is the last character, so the name filter matches
            ' anywhere in the name.
            frm.txtSchoolName.Text = "北"
            frm.btnSearch.PerformClick()
            Assert.Equal({"0103", "0500"}, Column(frm.dgvSchoolList, 0))
            frm.txtSchoolName.Text = ""
            ' Course 01 keeps 0001 and 0500 and drops 0103, whose course is 02.
            ChooseTag(frm.cmbSchoolCourse, "01")
            frm.btnSearch.PerformClick()
            Assert.Equal({"0001", "0500"}, Column(frm.dgvSchoolList, 0))
        End Using
    End Sub

    <Fact>
    Public Sub PrefectureBuildListsOwnSchoolsAlsoWithoutFounderAndOpensThePrefectureMenu()
        ' Mode 2 is set before the form is created. The prefecture build then lists only
        ' prefecture 013, now including 0002, which has no founder.
        clsDefine._intConfSystemMode = 2
        Using New MsgCatcher
            Dim frm As New frmCMSR020001
            frm.Show()
            Assert.Equal({"0001", "0002", "0103"}, Column(frm.dgvSchoolList, 0))
            ChooseTag(frm.cmbSchoolShu, "03")
            frm.btnSearch.PerformClick()
            Assert.Equal({"0103"}, Column(frm.dgvSchoolList, 0))
            ' Unlike the school build, searching again after Clear shows rows, which the pick of
            ' 0002 relies on.
            frm.btnClear.PerformClick()
            frm.btnSearch.PerformClick()
            Pick(frm.dgvSchoolList, Function(r) CStr(r.Cells(0).Value) = "0002")
            frm.btnSelect.PerformClick()
            Assert.True(IsOpen(Of frmCMCM020001)())
            ' Selecting a school without a founder still creates its copy, named from 013 + 02 +
            ' 0002.
            Assert.True(File.Exists(Path.Combine(DbDir, "013020002.db")))
        End Using
    End Sub

    '---------------------------------------------------------------- masters
    <Fact>
    Public Sub PrefectureMasterSavesTheChosenRowAndRefusesTooLongText()
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMM010001
            frm.Show()
            ' Only the picked row 027 is written; the 013 check shows Tokyo's CHIJI untouched.
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "027")
            frm.txtTiji.Text = "大阪府知事"
            frm.txtKouritsuTel.Text = "06-1234-5678"
            frm.btnUpdate.PerformClick()
            Assert.Equal("大阪府知事|06-1234-5678", Q("MASTER.db", "SELECT CHIJI||'|'||KOURITSU_TEL_NO FROM M_TDFK WHERE TDFK_ID='027'"))
            Assert.Equal("東京都知事", Q("MASTER.db", "SELECT CHIJI FROM M_TDFK WHERE TDFK_ID='013'"))

            ' 51 full-width characters exceed 100 bytes at two or more bytes each (102 at two).
            ' The save is refused and the value from the first save stays.
            frm.txtTiji.Text = New String("あ"c, 51)
            frm.btnUpdate.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMM010001", "MSG_003", "知事", "100バイト以内")))
            Assert.Equal("大阪府知事", Q("MASTER.db", "SELECT CHIJI FROM M_TDFK WHERE TDFK_ID='027'"))
        End Using
    End Sub

    <Fact>
    Public Sub SchoolMasterSavesNameFeesAndFounderAndRefusesNonNumericFees()
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMM020001
            frm.Show()
            ' The school master lists only prefecture 013, including 0002, which has no founder.
            Assert.Equal({"0001", "0002", "0103"}, Column(frm.dgvMain, 0))
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "0002")
            frm.txtSchoolName.Text = "青空学園高等学校"
            frm.txtMonthFees.Text = "9900"
            ' Index 1 of the founder list is the founder stored below as 4/0001. The ticked box is
            ' stored as SCHOOL_INJI = 1.
            frm.cmbSettisya.SelectedIndex = 1
            frm.chkSchoolInji.Checked = True
            frm.btnUpdate.PerformClick()
            Assert.Equal("青空学園高等学校|9900|4|0001|1",
                         Q("MASTER.db", "SELECT SCHOOL_NAME||'|'||MONTH_FEES||'|'||SETTISYA_KBN||'|'||SETTISYA_ID||'|'||SCHOOL_INJI FROM M_SCHOOL WHERE SCHOOL_ID='0002'"))

            ' "12a" is refused as not half-width digits, and MONTH_FEES keeps 9900.
            frm.txtMonthFees.Text = "12a"
            frm.btnUpdate.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMM020001", "MSG_006", "月額授業料", "半角数字")))
            Assert.Equal("9900", Q("MASTER.db", "SELECT MONTH_FEES FROM M_SCHOOL WHERE SCHOOL_ID='0002'"))
        End Using
    End Sub

    <Fact>
    Public Sub SchoolMasterDoesNotCarryThePreviousRowsCourseToARowWhoseCourseIsNotListed()
        ' Course 99 is not an entry of the course list, so this row cannot be shown as any course.
        Sql("MASTER.db", "INSERT INTO M_SCHOOL (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,SCHOOL_NAME,SETTISYA_KBN,SETTISYA_ID,DELETE_FLG) VALUES ('013','02','0004','99','南風高等学校','','',0)")
        Using New MsgCatcher
            Dim frm As New frmCMMM020001
            frm.Show()
            ' Row 0103 (course 02) is picked first. Picking 0004 must clear the course list to -1
            ' rather than keep 02, and saving must not write 02 into 0004.
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "0103")
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "0004")
            Assert.Equal(-1, frm.cmbCourse.SelectedIndex)
            frm.btnUpdate.PerformClick()
            Assert.Equal("0", Q("MASTER.db", "SELECT COUNT(*) FROM M_SCHOOL WHERE SCHOOL_ID='0004' AND COURSE='02'"))
        End Using
    End Sub

    <Fact>
    Public Sub DeletingASchoolAsksAgainWhenItsLedgerHasRowsAndKeepsItsDatabase()
        ' School 0001 is registered and its file holds a ledger row. School 0002 has neither, so
        ' deleting 0002 goes through without the second question MSG_004.
        Sql("MASTER.db", "INSERT INTO M_DATABASE_INFO (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,DATABASE_NAME) VALUES ('013','02','0001','01','013020001.db')")
        Sql(SchoolDb("013020001.db"), "INSERT INTO T_JKSDAITYO_BASE (SCHOOL_SYU,SCHOOL_ID,COURSE,DELETE_FLG) VALUES ('02','0001','01','0')")
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMM020001
            frm.Show()
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "0002")
            frm.btnDelete.PerformClick()
            Assert.DoesNotContain(msgs.Texts, Function(t) t.Contains(Msg("frmCMMM020001", "MSG_004")))
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "0001")
            frm.btnDelete.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMM020001", "MSG_004")))
            ' Both 0002 and 0001 are gone from the grid. The query below has no DELETE_FLG filter,
            ' so the rows are removed from the table, not flagged. The registration row and the
            ' file of 0001 stay.
            Assert.Equal({"0103"}, Column(frm.dgvMain, 0))
            Assert.Equal("0103", Q("MASTER.db", "SELECT group_concat(SCHOOL_ID) FROM M_SCHOOL WHERE TDFK_ID='013'"))
            Assert.Equal("1", Q("MASTER.db", "SELECT COUNT(*) FROM M_DATABASE_INFO"))
            Assert.True(File.Exists(Path.Combine(DbDir, "013020001.db")))
        End Using
    End Sub

    <Fact>
    Public Sub FounderMasterSavesNamesAndDeletesAfterASecondQuestionWhenSchoolsUseIt()
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMM030001
            frm.Show()
            ' The founder grid holds the prefecture in column 0 and the founder id in column 2.
            Pick(frm.dgvMain, Function(r) CStr(r.Cells(0).Value) = "013" AndAlso CStr(r.Cells(2).Value) = "0001")
            frm.txtSettisyaName.Text = "学校法人みなと学院"
            frm.txtDaihyoName.Text = "港花子"
            frm.btnUpdate.PerformClick()
            ' DAIHYO_YAKU was not edited and keeps 理事長.
            Assert.Equal("学校法人みなと学院|理事長|港花子", Q("MASTER.db", "SELECT SETTISYA_NAME||'|'||DAIHYO_YAKU||'|'||DAIHYO_NAME FROM M_SCL_SETTISYA WHERE SETTISYA_ID='0001'"))

            ' Founder 0001 is used by schools 0001 and 0103, so deleting it asks MSG_004 first.
            ' The founder row is removed, but the schools keep SETTISYA_ID 0001.
            frm.btnDelete.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMM030001", "MSG_004")))
            Assert.Equal("0009", Q("MASTER.db", "SELECT group_concat(SETTISYA_ID) FROM M_SCL_SETTISYA"))
            Assert.Equal("0001", Q("MASTER.db", "SELECT SETTISYA_ID FROM M_SCHOOL WHERE SCHOOL_ID='0001'"))
        End Using
    End Sub

    '---------------------------------------------------------------- 環境設定
    <Fact>
    Public Sub EnvironmentSettingsAdoptTickedDistributedFoundersAndSchools()
        ' Founder 0003 exists only as a deleted row under an old name.
        Sql("MASTER.db", "INSERT INTO M_SCL_SETTISYA (TDFK_ID,SETTISYA_KBN,SETTISYA_ID,SETTISYA_NAME,DELETE_FLG) VALUES ('013','3','0003','旧名称',1)")
        ' Distributed founders: 0001 matches a live row, 0002 is new, and 0003 matches the deleted
        ' row.
        Sql("MASTER.db", "INSERT INTO M_SCL_SETTISYA_SETTEI (TDFK_ID,SETTISYA_KBN,SETTISYA_ID,SETTISYA_NAME) VALUES " &
            "('013','4','0001','配布名称'),('013','4','0002','学校法人あおぞら学園'),('013','3','0003','新名称')")
        Sql("MASTER.db", "INSERT INTO M_SCHOOL_SETTEI (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,SCHOOL_NAME) VALUES " &
            "('013','02','0001','01','配布名称'),('013','02','0301','02','新設高等学校')")
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMG010001
            frm.Show()
            ' With nothing ticked, the update is refused with MSG_003.
            frm.btnUpdate.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG010001", "MSG_003")))
            For Each r As DataGridViewRow In frm.dgvSclSettisya.Rows
                r.Cells("chkSettiSelect").Value = True
            Next
            For Each r As DataGridViewRow In frm.dgvSchool.Rows
                r.Cells("chkSclSelect").Value = True
            Next
            frm.btnUpdate.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG010001", "MSG_002")))
            ' the reloaded lists show every adopted row ticked and locked
            Assert.All(frm.dgvSclSettisya.Rows.Cast(Of DataGridViewRow)().Concat(frm.dgvSchool.Rows.Cast(Of DataGridViewRow)()),
                       Sub(r) Assert.True(r.Cells(0).ReadOnly AndAlso CBool(r.Cells(0).Value)))
        End Using
        ' new rows are added, a deleted one is replaced, a live one is left as it is
        Assert.Equal("0001:学校法人みなと学園,0002:学校法人あおぞら学園,0003:新名称",
                     Q("MASTER.db", "SELECT group_concat(SETTISYA_ID||':'||SETTISYA_NAME) FROM (SELECT * FROM M_SCL_SETTISYA WHERE TDFK_ID='013' ORDER BY SETTISYA_ID)"))
        ' School 0002 is excluded because it is a seeded school of the same kind, not a
        ' distributed one. School 0001 keeps its live name, and 0301 is added.
        Assert.Equal("0001:みなと高等学校,0301:新設高等学校",
                     Q("MASTER.db", "SELECT group_concat(SCHOOL_ID||':'||SCHOOL_NAME) FROM (SELECT * FROM M_SCHOOL WHERE SCHOOL_SYU='02' AND TDFK_ID='013' AND SCHOOL_ID<>'0002' ORDER BY SCHOOL_ID)"))
    End Sub

    '---------------------------------------------------------------- バックアップ, masked copy
    <Fact>
    Public Sub BackupCopiesTickedDatabasesUnderTimeStampedNamesAndReportsMissingFiles()
        ' Both schools are registered, but only 0001 gets a file. The third grid row therefore
        ' points at a missing file.
        Sql("MASTER.db", "INSERT INTO M_DATABASE_INFO (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,DATABASE_NAME) VALUES " &
            "('013','02','0001','01','013020001.db'),('013','03','0103','02','013030103.db')")
        SchoolDb("013020001.db")
        Using msgs As New MsgCatcher
            Dim frm As New frmCMMG020001
            frm.Show()
            ' MASTER.db is listed first, then the registered databases.
            Assert.Equal({"MASTER.db", "013020001.db", "013030103.db"}, Column(frm.dgvSchoolList, frm.dgvSchoolList.Columns("DATABASE_NAME").Index))
            frm.dgvSchoolList.Rows(0).Cells("CHECK_BOX").Value = True
            frm.dgvSchoolList.Rows(1).Cells("CHECK_BOX").Value = True
            ' One second is taken off because the stamp in the file name has whole-second
            ' precision. A backup made at 10:00:00.9 is named 10:00:00, which can be earlier than
            ' a start time taken at 10:00:00.5.
            Dim before = Date.Now.AddSeconds(-1)
            frm.btnBackUp.PerformClick()
            ' Names are sorted so the school backup (starting with digits) comes before the MASTER
            ' one.
            Dim backups = Directory.GetFiles(Path.Combine(DbDir, "BackUp")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
            Assert.Equal(2, backups.Length)
            Dim m = Regex.Match(backups(0), "^013020001_(\d{8}_\d{6})\.db$")
            Assert.True(m.Success, backups(0))
            Assert.InRange(Date.ParseExact(m.Groups(1).Value, "yyyyMMdd_HHmmss", Nothing), before, Date.Now)
            Assert.Matches("^MASTER_\d{8}_\d{6}\.db$", backups(1))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG020001", "MSG_002", Path.Combine(DbDir, "BackUp"))))

            ' Row 2's file 013030103.db was never created, so this run reports MSG_006.
            frm.dgvSchoolList.Rows(2).Cells("CHECK_BOX").Value = True
            frm.btnBackUp.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG020001", "MSG_006")))
        End Using
    End Sub

    ''' <summary>Switches the backup screen to the helpdesk mode, lists the DB folder, ticks all and masks.</summary>
    Private Shared Function MaskAll() As String
        ' Switches the screen to masking and lists the DB folder, then ticks every listed file.
        ' Single fails unless exactly one run folder exists under mask.
        Dim frm As New frmCMMG020001
        frm.Show()
        frm.rdoMasking.Checked = True
        frm.btnSearch.PerformClick()
        For Each r As DataGridViewRow In frm.dgvSchoolList.Rows
            r.Cells("CHECK_BOX").Value = True
        Next
        frm.btnMasking.PerformClick()
        Return Directory.GetDirectories(Path.Combine(DbDir, "mask")).Single()
    End Function

    <Fact>
    Public Sub MaskedCopyOverwritesOnlyPersonalColumnsAndLeavesTheSourceUntouched()
        Dim src = SchoolDb("013020001.db")
        Sql(src, "INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,NAME,NAME_KANA,BIRTHDAY,ADDRESS,REASON,BIKOU,SCHOOL_ID) VALUES ('C1','山田太郎','やまだたろう','2008-05-05','港区芝1-1','転居','連絡済','0001')")
        ' Application kind 05 holds a name in SETVALUE, while kind 01 holds an amount.
        Sql(src, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,APPLY_KUBUN,SETVALUE,REASON) VALUES ('C1','05','山田太郎','被災'),('C1','01','1000','継続')")
        Const Row As String = "SELECT CERTIFICATION_ID||'|'||NAME||'|'||NAME_KANA||'|'||BIRTHDAY||'|'||ADDRESS||'|'||REASON||'|'||BIKOU||'|'||SCHOOL_ID FROM T_JKSDAITYO_BASE"
        Const Apply As String = "SELECT group_concat(APPLY_KUBUN||':'||SETVALUE||':'||REASON) FROM (SELECT * FROM T_SHINSEIINFO ORDER BY APPLY_KUBUN)"
        Dim run As String
        Using msgs As New MsgCatcher
            run = MaskAll()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG020001", "MSG_008", run, "mask.log")))
        End Using
        Dim masked = Path.Combine(run, "013020001_mask.db")
        Assert.True(File.Exists(masked))
        ' Name, kana, birthday, address, reason and note are replaced with fixed values; the
        ' birthday becomes 2000-04-01. CERTIFICATION_ID and SCHOOL_ID are kept.
        Assert.Equal("C1|○○　○○|ああ　ああ|2000-04-01|○○○○|○○○○|○○○○|0001", Q(masked, Row))
        ' SETVALUE is masked for kind 05 only, and kind 01 keeps 1000. REASON is masked in both
        ' rows.
        Assert.Equal("01:1000:○○○○,05:○○　○○:○○○○", Q(masked, Apply))
        ' The source file keeps every original value.
        Assert.Equal("C1|山田太郎|やまだたろう|2008-05-05|港区芝1-1|転居|連絡済|0001", Q(src, Row))
        Assert.Equal("01:1000:継続,05:山田太郎:被災", Q(src, Apply))
        Assert.Contains("【成功】", File.ReadAllText(Path.Combine(run, "mask.log"), System.Text.Encoding.GetEncoding("Shift-JIS")))
    End Sub

    <Fact>
    Public Sub MaskingAFileThatIsNoDatabaseFailsAndLeavesNoCopy()
        ' A text file with a database name in the DB folder, so the listing ticks it.
        File.WriteAllText(Path.Combine(DbDir, "013020009.db"), "not a database")
        Using msgs As New MsgCatcher
            Dim run = MaskAll()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmCMMG020001", "MSG_011", run, "mask.log")))
            ' Every .db file under the run folder, subfolders included, is counted, so not even a
            ' partial copy may remain.
            Assert.Empty(Directory.GetFiles(run, "*.db", SearchOption.AllDirectories))
            Assert.Contains("【失敗】", File.ReadAllText(Path.Combine(run, "mask.log"), System.Text.Encoding.GetEncoding("Shift-JIS")))
        End Using
    End Sub
End Class
