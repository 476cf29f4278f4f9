' Issue 5 (clsCsvCommon: CSV writer and reader, file names, serial-number and revision checks) and issue 3 (schema):
' through clsCsvCommon and clsCommon as the exchange screens and the school selection call them, on a school
' database made from the School.db template for the distributed public school 013-02-0002-01.
Imports System.Text

Public Class CsvSchemaTests

    Private ReadOnly _nendo As Integer = Date.Now.Year
    Private ReadOnly _db As String
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    Public Sub New()
        TestEnv.Reset()
        clsCommon.subSetCommonInfo(_nendo.ToString(), "0002", "02", "01", "サンプル都立高等学校", "013", _nendo)
        clsCommon.setSettishaMaster()
        clsCommon.setSchoolMaster()
        _db = clsCommon.getSchoolFilePath()
        File.Copy(Path.Combine(TestEnv.DataDir, "DB", "School.db"), _db, True)
    End Sub

    Private Shared Function Msg(id As String, Optional p1 As String = "", Optional p2 As String = "") As String
        Return clsMsgCommon.GetMessage("clsCsvCommon", id, p1, p2, "")
    End Function

    Private Shared Function Joined(ParamArray values As String()) As String
        Return String.Join("|", values)
    End Function

    ''' <summary>A student record of the A-1 layout (24 fields) as the application screens write it.</summary>
    Private Function Student(name As String) As Object()
        Return {"1", "0002", "0130200020000000001", "0001", name, "やまだ　たろう", "2009/05/01", "東京都新宿区西新宿二丁目8番1号", "01",
                _nendo & "/04/01", 9900, 0, 9900, 9900, 36, "", "1", 100000, DBNull.Value, "2", 0, 0, "2", "転入生（４月）"}
    End Function

    '---------------------------------------------------------------- issue 5: writer and reader
    <Fact>
    Public Sub CsvWrittenWithTheHeaderRowsReadsBackIntactAndAMalformedRowIsRefused()
        Dim name As String = ""
        clsCsvCommon.funcMakeCSVFileName(name)
        Dim csv = Path.Combine(clsDefine._strConfCsvOutFolder, name & "_A-1.csv")
        Dim rows = clsCsvCommon.getCsvHeaderInfoArray(name, New Date(_nendo, 4, 10), _nendo, 3, 2)
        rows.Add(Student("山田　太郎"))
        clsCsvCommon.OutputCSV(csv, rows, False, True)
        ' Shift-JIS on disk, one tab-separated line per record
        Assert.Equal(4, File.ReadAllLines(csv, SJIS).Length)
        Assert.StartsWith("1" & vbTab & "0002" & vbTab & "0130200020000000001" & vbTab & "0001" & vbTab & "山田　太郎" & vbTab, File.ReadAllLines(csv, SJIS)(3))

        Using msgs As New MsgCatcher
            Dim recs As New ArrayList
            Assert.True(clsCsvCommon.InputCSV(2, csv, recs), String.Join("/", msgs.Texts))
            Dim r = recs.Cast(Of clsCsvCommon.csvInSikyuuSinsa)().ToList()
            Assert.Equal(4, r.Count)
            Assert.Equal(Joined(name, _nendo & "/04/10", _nendo.ToString(), "3", "2"),
                         Joined(r(0).strCSVFileName, r(0).strCerDay, r(0).strTargetYear, r(0).strSinSeiKai, r(0).strSyuuseiKai))
            Assert.Equal("013|2|0002|東京都|東京都知事|知事　太郎|163-0001|東京都新宿区",
                         Joined(r(1).strSettisyaTdkfId, r(1).strSettisyaKbn, r(1).strSettisyaId, r(1).strSettisyaName,
                                r(1).strSettisyaDaihyoYaku, r(1).strSettisyaDaihyoName, r(1).strSettisyaPostNumber, r(1).strSettisyaAddress1))
            Assert.Equal("013|02|0002|01|サンプル都立高等学校|校長　二郎|9900|4812|1",
                         Joined(r(2).strSchoolTdkfId, r(2).strSchoolSyu, r(2).strSchoolId, r(2).strSchoolCourse, r(2).strSchoolName,
                                r(2).strSchoolDaihyoName, r(2).strSchoolMonthFees, r(2).strSchoolUnitFees, r(2).strSchoolInji))
            Assert.Equal("0130200020000000001|山田　太郎|やまだ　たろう|東京都新宿区西新宿二丁目8番1号|36|100000||転入生（４月）",
                         Joined(r(3).strNinteiNo, r(3).strName, r(3).strKana, r(3).strAddress, r(3).strSikyuuGendo,
                                r(3).strShotokuP1, r(3).strShotokuP1_2, r(3).strBikou))
            Assert.Empty(msgs.Texts)

            ' a student record appended one field short stops the import at that row
            clsCsvCommon.OutputCSV(csv, New ArrayList From {Student("鈴木　花子").Take(23).ToArray()}, True, True)
            Assert.False(clsCsvCommon.InputCSV(2, csv, New ArrayList))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_007", Path.GetFileName(csv), "5")) AndAlso t.Contains(Msg("MSG_003", "24", "23")))
        End Using
    End Sub

    <Fact>
    Public Sub FileNameStartsWithSchoolAndYearSoCallersFindTheNewestFileOfTheirSchoolAndKind()
        Dim before = Date.Now.AddSeconds(-1)
        Dim name As String = ""
        clsCsvCommon.funcMakeCSVFileName(name)
        Dim prefix = "013" & "02" & "0002" & "01" & _nendo
        Assert.Equal(prefix, name.Substring(0, 15))
        Assert.InRange(Date.ParseExact(name.Substring(15), "yyyyMMddHHmmss", Nothing), before, Date.Now)
        ' as the import screens look for the school's A-10: older and other files lie beside it
        Dim dir = Directory.CreateDirectory(Path.Combine(clsDefine._strConfCsvInFolder, "05_変更")).FullName
        For Each f In {name & "_A-10.csv", prefix & "20000101000000_A-10.csv", prefix & "29991231235959_A-1.csv",
                       "013020003" & "01" & _nendo & "29991231235959_A-10.csv", "013020002" & "01" & (_nendo - 1) & "29991231235959_A-10.csv"}
            File.WriteAllText(Path.Combine(dir, f), "")
        Next
        Assert.Equal(Path.Combine(dir, name & "_A-10.csv"), clsCommon.getLatestFilePath(dir, name.Substring(0, 15) & "*_A-10.csv"))
    End Sub

    '---------------------------------------------------------------- issue 5: serial numbers and revisions
    ''' <summary>Rounds 1 and 2 (revised once) of this school and a later round of another school; one student's
    ''' applications, the newest of them deleted.</summary>
    Private Sub SeedRounds()
        TestEnv.Scalar(_db, "INSERT INTO T_STATE_MANAGE (TDFK_ID,SCHOOL_SYU,SCHOOL_ID,COURSE,SERIAL_NUMBER,MODIFY_TIMES) VALUES " &
                       "('013','02','0002','01',1,1),('013','02','0002','01',2,1),('013','02','0002','01',2,2),('013','02','0003','01',9,1)")
        TestEnv.Scalar(_db, "INSERT INTO T_SHINSEIINFO (CERTIFICATION_ID,SERIAL_NUMBER,DELETE_FLG) VALUES ('C1',5,0),('C1',8,1),('C2',3,NULL)")
    End Sub

    <Fact>
    Public Sub SerialNumberChecksAcceptTheCurrentRoundAndRefuseAnOlderOrUnknownOne()
        SeedRounds()
        Using msgs As New MsgCatcher
            ' prefecture: a school file older than the newest round held is refused
            Assert.True(clsCsvCommon.CheckSerialNoForPR(_db, 2, Nothing, False, True))
            Assert.False(clsCsvCommon.CheckSerialNoForPR(_db, 1, Nothing, False, True))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_011", "1", "2")))
            ' school: a prefecture file must answer a round the school sent
            Assert.True(clsCsvCommon.CheckSerialNoForSC(_db, 1, Nothing, False, True))
            Assert.False(clsCsvCommon.CheckSerialNoForSC(_db, 3, Nothing, False, True))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_012", "3")))
            ' per student: a deleted newer application does not block
            Assert.True(clsCsvCommon.CheckSerialNoForSC(_db, 0, New Hashtable From {{"C1", 5}, {"C2", 3}}, True, False))
            Assert.Equal(2, msgs.Texts.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RevisionChecksRefuseARevisionAlreadyImportedOrNotTheLatest()
        SeedRounds()
        Using msgs As New MsgCatcher
            ' prefecture: the same round and revision is taken once
            Assert.True(clsCsvCommon.CheckModifyTimesForPR(_db, 2, 3))
            Assert.False(clsCsvCommon.CheckModifyTimesForPR(_db, 2, 2))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_014", "2", "2")))
            ' school: the answer must be to the latest revision the school sent
            Assert.True(clsCsvCommon.CheckModifyTimesForSC(_db, 2, 2))
            Assert.False(clsCsvCommon.CheckModifyTimesForSC(_db, 2, 1))
            Assert.Contains(msgs.Texts, Function(t) t.Contains(Msg("MSG_015", "2", "1")))
            Assert.Equal(2, msgs.Texts.Count)
        End Using
    End Sub

    '---------------------------------------------------------------- issue 3: schema
    <Fact>
    Public Sub EveryNamedTableExistsAndTheRequiredColumnCheckRefusesAnOlderSchoolDatabase()
        Dim master = Path.Combine(TestEnv.DataDir, "DB", "MASTER.db")
        Dim missing = GetType(clsDefine.clsDbTableName).GetFields().Select(Function(f) CStr(f.GetValue(Nothing))).
            Where(Function(t) Not clsCommon.funcCheckTable({t}, If(t.StartsWith("M_"), master, _db))).ToList()
        Assert.Empty(missing)
        Assert.True(clsCommon.funcCheckTableField(clsCommon.chkSchTableFields, _db))
        TestEnv.Scalar(_db, "ALTER TABLE W_JKSDAITYO_SYUNYU DROP COLUMN GUARDIAN_2_INCOME_2")
        Assert.False(clsCommon.funcCheckTableField(clsCommon.chkSchTableFields, _db))
    End Sub
End Class
