' The inquiry screens of the school build and the prefecture build, searched through their own buttons on a
' school database holding ledger, application and grant rows, and their CSV出力 read back from CSVOut\00_学校情報.
Imports System.Text

Public Class InquiryTests
    Implements IDisposable

    ''' <summary>
    ''' Seeded year and login year, also the year in the CSV name pattern; Student applies stopFrom
    ''' only to rows whose year equals it.
    ''' </summary>
    Private Const NENDO As Integer = 2026
    Private ReadOnly _db As String

    Public Sub New()
        ' The environment is reset before anything else, then common info and the masters are
        ' loaded. The school DB path is read only after that, and File.Copy with overwrite
        ' replaces any file already there with the template, so Seed always writes into a fresh
        ' copy.
        TestEnv.Reset()
        clsCommon.subSetCommonInfo(NENDO.ToString(), "0004", "04", "01", "サンプル学園高等学校", "013", NENDO)
        clsCommon.setWarekiMaster()
        clsCommon.setCodeMaster()
        clsCommon.setSchoolMaster()
        clsCommon.setGendoMaster()
        clsCommon.setSyotokuGendoMaster()
        _db = clsCommon.getSchoolFilePath()
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), _db, True)
        Seed()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot first, because closing a form removes it from
        ' Application.OpenForms while the loop is still walking it.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

#Region "setup"

    Private Sub Exec(sql As String)
        ' Each statement opens and disposes its own connection, so seeded rows are committed
        ' before any screen reads the file.
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & _db)
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A recipient's ledger: base row, and per year a state row (month states, 4月..3月), a detail row paying
    ''' 9,900 in months of state 2 and, when stopped (11), a stop row flagging those months.</summary>
    Private Sub Student(no As String, name As String, kana As String, start As Integer, status As String, credit As Integer, years As Integer(), Optional stopFrom As Integer = 13)
        ' The certification id is this fixed prefix plus the student number; no "1" gives
        ' "130400040001", the id the tests assert.
        Dim id = "13040004000" & no
        Exec("INSERT INTO T_JKSDAITYO_BASE (CERTIFICATION_ID,NAME,NAME_KANA,BIRTHDAY,ADDRESS,COURSE,SCHOOL_SYU,SCHOOL_ID,CREDIT_FLAG,START_DT,FEES,REDUCE_AMOUNT,ZANKIKAN,CERTIFICATE_STATUS,BIKOU) VALUES ('" &
             id & "','" & name & "','" & kana & "','2009-05-01 00:00:00','東京都渋谷区','01','04','0004'," & credit & ",'" & start & "-04-01 00:00:00',30000,0,36,'" & status & "','備考" & no & "')")
        For Each y In years
            Dim m = Enumerable.Range(1, 12)
            ' Only rows for NENDO use stopFrom; with the default 13 every month is '2'. With
            ' stopFrom 7, months 1..6 are '2' and 7..12 are '11', which in 4月..3月 order is October
            ' onward.
            Dim st = m.Select(Function(i) If(y = NENDO AndAlso i >= stopFrom, "'11'", "'2'"))
            Exec("INSERT INTO T_JKSDAITYO_STATE (CERTIFICATION_ID,TARGET_YEAR," & String.Join(",", m.Select(Function(i) "JUKYU_STATE_" & i)) & ") VALUES ('" & id & "','" & y & "'," & String.Join(",", st) & ")")
            ' ALL_TOTAL is 9900 times the number of '2' months: 12 gives 118800, and 佐藤's six give
            ' 59400. Stopped months get NULL pay and total, which the grids show as empty cells.
            Exec("INSERT INTO T_JKSDAITYO_DETAIL (CERTIFICATION_ID,TARGET_YEAR,ALL_TOTAL," & String.Join(",", m.Select(Function(i) "FEES_AMOUNT_" & i & ",PAY_AMOUNT_" & i & ",TOTAL_AMOUNT_" & i)) & ") VALUES ('" & id & "','" & y & "'," &
                 9900 * st.Count(Function(s) s = "'2'") & "," & String.Join(",", st.Select(Function(s) If(s = "'2'", "30000,9900,9900", "30000,NULL,NULL"))) & ")")
            ' A stop row is written only when stopFrom falls within 1..12 and only for the NENDO
            ' row, so only 佐藤 gets one.
            If stopFrom <= 12 AndAlso y = NENDO Then
                Exec("INSERT INTO T_JKSDAITYO_TEISHI (CERTIFICATION_ID,TARGET_YEAR," & String.Join(",", m.Select(Function(i) "TEISHI_FLG_" & i)) & ") VALUES ('" & id & "','" & y & "'," & String.Join(",", m.Select(Function(i) If(i >= stopFrom, "1", "0"))) & ")")
            End If
        Next
    End Sub

    ''' <summary>An application round of the school (T_STATE_MANAGE) and its rows per student (T_SHINSEIINFO; an 04 row
    ''' with its income row).</summary>
    Private Sub Round(serial As Integer, year As Integer, kbn As String, status As String, ParamArray apps As String())
        ' The round serial is the school serial of its rows, and status is copied to every
        ' T_SHINSEIINFO row of the round.
        Exec("INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,SERIAL_NUMBER,CREATE_DATE,SYORI_KBN,MODIFY_TIMES,STATUS,SHINSEI_CSV_FILE_NAME) VALUES ('013','04','0004','01','" &
             year & "'," & serial & ",'" & year & "-05-01 10:00:00','" & kbn & "',1,'" & status & "','r" & serial & "_A-1.csv')")
        For Each a In apps
            Dim p = a.Split(":"c)  ' student no : APPLY_KUBUN : row serial
            Exec("INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,SCHOOL_SERIAL_NUMBER,APPLY_DAY,APPLY_KUBUN,START_YM,STATUS,SETVALUE) VALUES ('13040004000" & p(0) & "'," & p(2) & "," & serial & ",'" &
                 year & "-04-10 00:00:00','" & p(1) & "','" & year & "-04-01 00:00:00','" & status & "','2')")
            ' Only APPLY_KUBUN 04 rows get an income row, keyed by the row serial, so row serials
            ' must be unique across all rounds.
            If p(1) = "04" Then Exec("INSERT INTO T_JKSDAITYO_SYUNYU (CERTIFICATION_ID,SERIAL_NUMBER,GUARDIAN_1_KAKUNIN,GUARDIAN_1_INCOME,KASAN_KBN,TARGET_YEAR) VALUES ('13040004000" & p(0) & "'," & p(2) & ",'1','150000','2','" & year & "')")
        Next
    End Sub

    ''' <summary>Four recipients (高橋 has used up his 36 months), four application rounds (one registered by the
    ''' prefecture) and a decided grant paying 山田 太郎 every month.</summary>
    Private Sub Seed()
        ' Only 山田 太郎 has two ledger years (2025 and 2026), which gives the history screen two
        ' years to pick.
        Student("1", "山田　太郎", "やまだ　たろう", 2025, "2", 0, {2025, 2026})
        Student("2", "山田　花子", "やまだ　はなこ", 2026, "2", 1, {2026})
        Student("3", "佐藤　次郎", "さとう　じろう", 2026, "11", 0, {2026}, stopFrom:=7)
        Student("4", "高橋　四郎", "たかはし　しろう", 2023, "2", 0, {2026})
        ' Rounds by status: 1 and 2 are 3, round 3 (kind 04) is 1, round 4 is 2. Rows total
        ' 2+4+1+2 = 9, which the review screen lists.
        Round(1, 2025, "01", "3", "1:01:1", "1:04:2")
        Round(2, 2026, "01", "3", "2:01:3", "2:04:4", "3:01:5", "3:04:6")
        Round(3, 2026, "04", "1", "1:04:7")
        Round(4, 2026, "01", "2", "3:01:8", "3:04:9")
        ' The three INSERTs go through one Exec as semicolon-separated statements. The grant is
        ' for 山田 太郎 only, and its base sum 118800 equals twelve BASE_ columns of 9900.
        Exec("INSERT INTO T_KOUFUINFO (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,TARGET_YEAR,APPLY_TIMES,DELETE_FLG) VALUES ('013','04','0004','01','2026',1,0);" &
             "INSERT INTO T_KAKUTEIRECORD (SCHOOL_SYU,SCHOOL_ID,COURSE,CERTIFICATION_ID,SERIAL_NUMBER,TARGET_YEAR,APPLY_TIMES) VALUES ('04','0004','01','130400040001',1,'2026',1);" &
             "INSERT INTO T_KOJINKOUFUINFO (CERTIFICATION_ID,TARGET_YEAR,APPLY_TIMES,DECIDE_BASE_SUM," & String.Join(",", Enumerable.Range(1, 12).Select(Function(i) "BASE_" & i)) &
             ") VALUES ('130400040001','2026',1,118800" & String.Concat(Enumerable.Repeat(",9900", 12)) & ")")
    End Sub

#End Region

#Region "screen helpers"

    ''' <summary>Opens the screen, presses 検索 (answering OK) and returns the texts of the message boxes shown.</summary>
    Private Shared Function Search(frm As Form, Optional prepare As Action = Nothing) As List(Of String)
        ' A form already shown is reused, so later searches keep the filters set by earlier ones.
        If Not frm.Visible Then frm.Show()
        ' prepare runs after Show, so it works on the loaded screen's controls, including the
        ' combo Tags that Pick reads.
        If prepare IsNot Nothing Then prepare()
        Using msgs As New MsgCatcher(DialogResult.OK)
            Button(frm, "btnSearch").PerformClick()
            ' Pending window messages are processed before the caught texts are read inside the
            ' Using block.
            Application.DoEvents()
            Return msgs.Texts
        End Using
    End Function

    Private Shared Function Button(frm As Form, name As String) As Button
        ' Find searches nested containers; Single fails the test if the name matches no button or
        ' several.
        Return CType(frm.Controls.Find(name, True).Single(), Button)
    End Function

    Private Shared Sub Pick(cmb As ComboBox, code As String)
        ' The combo's Tag holds the codes in item order. A code not in it gives IndexOf -1, which
        ' clears the selection.
        cmb.SelectedIndex = CType(cmb.Tag, ArrayList).IndexOf(code)
    End Sub

    Private Shared Function Cells(grid As DataGridView, col As Integer) As String()
        ' Convert.ToString turns Nothing and DBNull into "", so empty cells compare equal to "".
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(col).Value)).ToArray()
    End Function

    ''' <summary>Presses CSV出力 (answering OK); returns the file's lines (Shift-JIS, tab separated) from CSVOut\00_学校情報.</summary>
    Private Shared Function CsvOut(frm As Form, suffix As String) As String()
        Using msgs As New MsgCatcher(DialogResult.OK)
            Button(frm, "btnCsvOut").PerformClick()
            Application.DoEvents()
        End Using
        Dim files = Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報"), "01304000401" & NENDO & "*_search-" & suffix & ".csv")
        ' Fails unless exactly one file in the folder matches this screen's suffix for the year.
        Assert.Single(files)
        ' Code page 932 is Shift-JIS, the encoding the CSV is read back in.
        Return IO.File.ReadAllLines(files(0), Encoding.GetEncoding(932))
    End Function

    ''' <summary>The CSV holds the grid as shown: the header row, then each row's cells.</summary>
    Private Shared Sub AssertCsvIsGrid(lines As String(), grid As DataGridView)
        ' The header line must match the column headers in grid order; Skip(1) then compares every
        ' remaining line with a row, so any extra or missing line fails.
        Assert.Equal(String.Join(vbTab, grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText)), lines(0))
        Assert.Equal(grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(vbTab, r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value)))),
                     lines.Skip(1))
    End Sub

    ''' <summary>Runs a search that opens the student picker of type T, picks a row and presses 選択; returns whether the
    ''' picker closed by itself.</summary>
    Private Shared Function PickStudent(Of T As Form)(frm As Form, row As Integer) As Boolean
        Dim clicked = False, closedItself = True
        ' The timer ticks while Search is still inside the 検索 click, so the picker opened from it
        ' is found and driven from here.
        Using tm As New Timer With {.Interval = 100}
            AddHandler tm.Tick,
                Sub()
                    Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(d) d.Visible)
                    If dlg Is Nothing Then Return
                    ' Seeing the picker again after 選択 was pressed means it did not close on
                    ' selection; it is closed here so the test can go on, and the result becomes
                    ' False.
                    If clicked Then closedItself = False : dlg.Close() : Return
                    clicked = True
                    Dim grid = CType(dlg.Controls.Find("dgvList", True).Single(), DataGridView)
                    grid.CurrentCell = grid(0, row)
                    Button(dlg, "btnSelect").PerformClick()
                End Sub
            tm.Start()
            Search(frm)
        End Using
        ' Fails if no visible picker of type T ever appeared.
        Assert.True(clicked)
        Return closedItself
    End Function

    Private Shared Function Msg(frm As String, id As String) As String
        ' The expected text comes from the message store, so the assertions follow whatever
        ' wording it holds.
        Return clsMsgCommon.GetMessage(frm, id, "", "", "")
    End Function

#End Region

    <Fact>
    Public Sub LedgerSearchListsRecipientsWithRemainingMonthsAndCsvIsTheGrid()
        Dim frm As New frmSCSS010001
        ' One caught message means only the search question appeared.
        Assert.Single(Search(frm))     ' only the question: no error
        ' 高橋 (no months left in the year) is not listed; 佐藤's stopped months (October on) show no amount
        Assert.Equal({"130400040001", "130400040002", "130400040003"}, Cells(frm.dgvList, 0))
        ' The cells are from row 2 (佐藤): a paid month shows 9900, a stopped month is empty, and
        ' the total is 6 × 9900 = 59400.
        Assert.Equal({"9900", "", "59400"}, {21, 22, 28}.Select(Function(c) Convert.ToString(frm.dgvList(c, 2).Value)))
        ' 山田 太郎's total is 12 × 9900.
        Assert.Equal("118800", Convert.ToString(frm.dgvList(28, 0).Value))
        AssertCsvIsGrid(CsvOut(frm, "JyukyusyaDaichou"), frm.dgvList)
    End Sub

    <Fact>
    Public Sub LedgerFiltersByStatusNameKanaAndNumberAndReportsNoHits()
        Dim frm As New frmSCSS010001
        Search(frm, Sub() Pick(frm.cmbStatus, "11"))
        Assert.Equal({"130400040003"}, Cells(frm.dgvList, 0))
        Search(frm, Sub()
                        ' Status is put back to the first entry, or the earlier 11 filter would
                        ' still apply.
                        frm.cmbStatus.SelectedIndex = 0
                        frm.txtName.Text = "山田"
                    End Sub)
        Assert.Equal({"130400040001", "130400040002"}, Cells(frm.dgvList, 0))
        ' txtName still holds 山田, so this is a combined filter that leaves only 花子.
        Search(frm, Sub() frm.txtNameKana.Text = "はなこ")
        Assert.Equal({"130400040002"}, Cells(frm.dgvList, 0))
        Dim texts = Search(frm, Sub()
                                    frm.txtName.Text = ""
                                    frm.txtNameKana.Text = ""
                                    ' This id is not seeded and both name fields were cleared, so
                                    ' the search finds nothing and shows MSG_003.
                                    frm.txtCertificationId.Text = "1304000400039"
                                End Sub)
        Assert.Empty(Cells(frm.dgvList, 0))
        Assert.Contains(texts, Function(t) t.Contains(Msg("frmSCSS010001", "MSG_003")))
        ' CSV出力 of an empty list writes nothing
        Using msgs As New MsgCatcher(DialogResult.OK)
            ' The empty grid is still on screen from the failed search.
            frm.btnCsvOut.PerformClick()
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("frmSCSS010001", "MSG_007")))
        End Using
        Assert.Empty(Directory.GetFiles(Path.Combine(clsDefine._strConfCsvOutFolder, "00_学校情報"), "*JyukyusyaDaichou*"))
    End Sub

    <Fact>
    Public Sub HistoryPicksStudentShowsEachYearAndWritesCsv()
        Dim frm As New frmSCSS020001
        frm.Show()
        ' Row 0 of the picker is 山田 太郎, and the picker must close by itself after 選択.
        Assert.True(PickStudent(Of frmSCSS020002)(frm, 0))
        Assert.Equal("130400040001", frm.dgvList1(0, 0).Value)
        ' The year combo's codes are the ledger years of this student.
        Assert.Equal({"2025", "2026"}, CType(frm.cmbNendo.Tag, ArrayList).Cast(Of String)())
        Assert.Equal("36月", frm.dgvList4(0, 0).Value)
        frm.cmbNendo.SelectedIndex = 1
        ' Choosing 2026 drops the value by twelve, matching the twelve paid months seeded for
        ' 2025.
        Assert.Equal("24月", frm.dgvList4(0, 0).Value)
        ' the school sees its own applications (申請 / 決定), not the prefecture's registrations
        Assert.Equal({"決定", "決定", "申請"}, Cells(frm.dgvList7, 1))
        Dim csv = CsvOut(frm, "JyukyuJisseki")
        Assert.Equal("[生徒情報]", csv(0))
        ' The CSV holds a 2026 支給額 line with twelve 9900 months and their total 118800.
        Assert.Contains(String.Join(vbTab, "2026", "支給額", String.Join(vbTab, Enumerable.Repeat("9900", 12)), "118800"), csv)
    End Sub

    <Fact>
    Public Sub StatusCheckFiltersRoundsByYearKindAndStatusAndWritesCsv()
        Dim frm As New frmSCSS030001
        Search(frm)
        ' Column 3 holds the round serial; all four rounds appear without filters.
        Assert.Equal({"1", "2", "3", "4"}, Cells(frm.dgvList, 3))
        ' Status 2, the status of round 4, is not offered as a filter on the school screen.
        Assert.DoesNotContain("2", CType(frm.cmbStatus.Tag, ArrayList).Cast(Of String)())
        AssertCsvIsGrid(CsvOut(frm, "ShinseiShinsaJokyo"), frm.dgvList)
        Search(frm, Sub() Pick(frm.cmbNendo, "2025"))
        Assert.Equal({"1"}, Cells(frm.dgvList, 3))
        Search(frm, Sub()
                        ' The year is reset to its first entry so that the earlier 2025 filter
                        ' does not carry over; kind 04 with status 1 then leaves only round 3.
                        frm.cmbNendo.SelectedIndex = 0
                        Pick(frm.cmbSyoriKbn, "04")
                        Pick(frm.cmbStatus, "1")
                    End Sub)
        Assert.Equal({"3"}, Cells(frm.dgvList, 3))
    End Sub

    <Fact>
    Public Sub PrefectureLedgerSearchFiltersAndWritesCsv()
        Dim frm As New frmPRSS060001
        Search(frm)
        Assert.Equal({"130400040001", "130400040002", "130400040003"}, Cells(frm.dgvList, 0))
        AssertCsvIsGrid(CsvOut(frm, "ShikyusyaDaichou"), frm.dgvList)
        Search(frm, Sub() Pick(frm.cmbStatus, "11"))
        Assert.Equal({"130400040003"}, Cells(frm.dgvList, 0))
    End Sub

    <Fact>
    Public Sub PaymentTargetsCountPlannedAndPaidMonthsAndWriteCsv()
        Dim frm As New frmPRSS020001
        Search(frm)
        ' 基準額 予定: four students in April, 佐藤 stopped from October; 実績: the grant paid to 山田 太郎
        Assert.Equal({"4", "39600", "3", "29700"}, {2, 3, 14, 15}.Select(Function(c) Convert.ToString(frm.dgvList(c, 0).Value)))
        ' Row 1 comes from the T_KOJINKOUFUINFO grant: one student at 9900, twelve months, 118800
        ' in all.
        Assert.Equal({"1", "9900", "12", "118800"}, {2, 3, 26, 28}.Select(Function(c) Convert.ToString(frm.dgvList(c, 1).Value)))
        AssertCsvIsGrid(CsvOut(frm, "ShikyuTaisyo"), frm.dgvList)
    End Sub

    <Fact>
    Public Sub PaymentHistoryPicksStudentShowsRegisteredApplicationsAndWritesCsv()
        Dim frm As New frmPRSS010001
        frm.Show()
        ' Picker row 2 is 佐藤.
        Assert.True(PickStudent(Of frmPRSS010002)(frm, 2))
        Assert.Equal("130400040003", frm.dgvList1(0, 0).Value)
        ' 佐藤 has two rows in each of rounds 2 and 4; the screen shows two rows, both 登録.
        Assert.Equal({"登録", "登録"}, Cells(frm.dgvList7, 1))
        Assert.Equal("停止", frm.dgvList6(12, 0).Value)
        Dim csv = CsvOut(frm, "ShikyuJisseki")
        ' Six paid months of 9900, six empty stopped months, and 59400.
        Assert.Contains(String.Join(vbTab, "2026", "支給額", String.Join(vbTab, Enumerable.Repeat("9900", 6)), String.Join(vbTab, Enumerable.Repeat("", 6)), "59400"), csv)
    End Sub

    <Fact>
    Public Sub PrefectureStatusCheckShowsRegisteredRoundsAndWritesCsv()
        Dim frm As New frmPRSS080001
        frm.Show()
        ' The prefecture status combo offers only blank and 2.
        Assert.Equal({"", "2"}, CType(frm.cmbStatus.Tag, ArrayList).Cast(Of String)())
        Search(frm, Sub() Pick(frm.cmbStatus, "2"))
        Assert.Equal({"4"}, Cells(frm.dgvList, 3))
        AssertCsvIsGrid(CsvOut(frm, "ShinseiShinsaJokyo"), frm.dgvList)
    End Sub

    <Fact>
    Public Sub ReviewPaymentStatusListsEachApplicationFiltersAndWritesCsv()
        Dim frm As New frmPRSS040001
        Assert.Single(Search(frm))
        ' Column 1 is the round serial, one line per application row, nine in all.
        Assert.Equal({"1", "1", "2", "2", "2", "2", "3", "4", "4"}, Cells(frm.dgvList, 1))
        ' 佐藤's row shows his stop from October in the monthly states
        Dim row = frm.dgvList.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(3).Value) = "130400040003")
        ' The values are taken from seven chosen columns of 佐藤's round-2 row.
        Assert.Equal({"令和8年度", "資格審査", "佐藤　次郎", "決定", "停止", "認可", "停止"}, {0, 2, 4, 8, 9, 10, 16}.Select(Function(c) Convert.ToString(row.Cells(c).Value)))
        AssertCsvIsGrid(CsvOut(frm, "ShinsaShikyuJokyo"), frm.dgvList)
        Search(frm, Sub() Pick(frm.cmbSyoriKbn, "04"))
        ' Only APPLY_KUBUN 04 rows remain: rounds 1 and 3 for 山田 太郎, round 2 for 花子 and 佐藤, and
        ' round 4 for 佐藤.
        Assert.Equal({"130400040001", "130400040002", "130400040003", "130400040001", "130400040003"}, Cells(frm.dgvList, 3))
        Search(frm, Sub() Pick(frm.cmbStatus, "2"))
        ' Kind 04 is still selected, so status 2 leaves round 4's single 04 row.
        Assert.Equal({"4"}, Cells(frm.dgvList, 1))
        ' Kind 04 and status 2 still apply, and no 2025 round has status 2, so nothing matches and
        ' MSG_003 is shown.
        Dim texts = Search(frm, Sub() Pick(frm.cmbNendo, "2025"))
        Assert.Empty(Cells(frm.dgvList, 1))
        Assert.Contains(texts, Function(t) t.Contains(Msg("frmPRSS040001", "MSG_003")))
    End Sub
End Class
