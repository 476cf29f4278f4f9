' Produces the data for the form-13 report. getReportSyu picks a layout file from the school type
' code. getPrintSQL_Kyotu builds the SELECT text that gathers application, school, founder,
' prefecture and settings fields. makeTable turns the rows of the REPORT_TABLE table in the passed
' DataSet into a 30-column string table. makeTable reads source columns by the same names the
' SELECT list returns, so the two must change together when a field is added or renamed. makeTable
' also loads fixed wording through clsReportcommon for the layout held in
' clsReportcommon.SelectedReport, so that value must be set before it is called.
Imports System.Text

''' <summary>
''' Every member is Shared, so callers use the class without creating an instance.
''' </summary>
Public Class clsRpt130

    ''' <summary>
    ''' 帳票出力SQL・レポートDatatable作成関数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>
    ''' レポート種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' Gives its results only through the ByRef arguments. SelectedReport is assigned only for
    ''' codes "01" to "04"; for any other code it keeps whatever the caller passed in.
    ''' </summary>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        Try
            ' REPORT_TYPE is a public Shared field, so a value assigned to it elsewhere changes
            ' what every later call returns here.
            ReportSyu = REPORT_TYPE

            ' Codes "01" and "04" share one layout, while "02" and "03" each have their own.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki13.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki13.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki13.rdlx"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' レポート用Datatable作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>別表様式13号様式Datatable</remarks>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' Builds one output row for each row of dsReport's REPORT_TABLE. The fixed words are
        ' resolved once before the loop and repeated in every row, while WORD04 is rebuilt for
        ' each row. When SchoolShu is "01" to "04", Rows(0) is read before the loop, so an empty
        ' source table raises an IndexOutOfRangeException. For any other code, an empty source
        ' table simply gives an empty result.
        Dim tblReport As New DataTable

        Try

            ' Columns are added in exactly the order the values are passed to Rows.Add below,
            ' which fills by position. Inserting or moving a column here without the same change
            ' there shifts every later value into the wrong field.
            tblReport.TableName = C_REPORT_TABLE

            ''〇'固定文字
            tblReport.Columns.Add("WORD01", GetType(String))  '平成
            tblReport.Columns.Add("WORD02", GetType(String))  '年度分専修学校高等課程補助金の道府県別概要について（通知）
            tblReport.Columns.Add("WORD03", GetType(String))  '指狂都道府県教育委員会
            tblReport.Columns.Add("WORD04", GetType(String))  '平成 XX 年度分 、平成 XX 年 X 月から平成 XX 年 X 月分まで（教）
            tblReport.Columns.Add("WORD05", GetType(String))  '下記のとおり、補助金の概要についてご報告申し上げます。
            tblReport.Columns.Add("WORD06", GetType(String))  '記
            tblReport.Columns.Add("WORD07", GetType(String))  '道府県立の専修学校高等課程に係る認可の申請について
            tblReport.Columns.Add("SETVALUE10", GetType(String))  '文部科学大臣 様
            tblReport.Columns.Add("SETVALUE9", GetType(String))  '平成  年 月  日
            tblReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))  '（  学校名  ）　　（  設置者  ）　　殿
            tblReport.Columns.Add("SCHOOL_NAME", GetType(String))  '（  学校名  ）
            tblReport.Columns.Add("NAME", GetType(String))  '（  設置者  ）
            tblReport.Columns.Add("SETTISYA_NAME", GetType(String))  '設  置  者
            tblReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))  '（  代  表  役  ）　　（  代  表  者  ）　　様　　殿
            tblReport.Columns.Add("DAIHYO_YAKU", GetType(String))  '代　表　役
            tblReport.Columns.Add("DAIHYO_NAME", GetType(String))  '代　表　者
            tblReport.Columns.Add("CERTIFICATION_ID", GetType(String))  '第                    号
            tblReport.Columns.Add("CODE_NAME", GetType(String))  '（  認可コード名 ）
            tblReport.Columns.Add("TDFK_NAME", GetType(String))  '道府県立の専修学校の高等課程について、関係法令に則りこれを認可されるよう申請します。
            tblReport.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))  '（  担当者  ）
            tblReport.Columns.Add("SHIRITSU_TEL_NO", GetType(String))  '（  電話番号  ）
            tblReport.Columns.Add("CHIJI", GetType(String))  '（ 都道府県知事 ）
            tblReport.Columns.Add("CHIJI_NAME", GetType(String))  '（ 知事名 ）
            tblReport.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))  '道府県立X○○○専修学校高等課程
            tblReport.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))  '（  役　職  ）　　（ 代表者 ）
            tblReport.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))  '（  教育委員会  ）
            tblReport.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))  '（  担当者  ）
            tblReport.Columns.Add("KOURITSU_TEL_NO", GetType(String))  '（  電話番号  ）
            tblReport.Columns.Add("SYOUCHOU_NAME", GetType(String))  '文部科学省高等教育局専門教育課
            tblReport.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))  '（  電話番号  ）

            Dim rowelm As DataRow
            ' The seven words start as Nothing. For a SchoolShu outside "01" to "04", WORD03 and
            ' WORD07 are never assigned and go into every row as Nothing.
            Dim WORD01 As String = vbNullString
            Dim WORD02 As String = vbNullString
            Dim WORD03 As String = vbNullString
            Dim WORD04 As String = vbNullString
            Dim WORD05 As String = vbNullString
            Dim WORD06 As String = vbNullString
            Dim WORD07 As String = vbNullString

            ''実行フォルダーの中にあるIniファイルから値を読み込みます。
            ''Iniファイル名
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            ' setIniData must run before these GetIniWord calls. Each call names a key and takes
            ' five further value arguments, which are all empty strings for the four words fetched
            ' here.
            WORD01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            WORD02 = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "")
            WORD05 = clsReportcommon.GetIniWord("WORD05", "", "", "", "", "")
            WORD06 = clsReportcommon.GetIniWord("WORD06", "", "", "", "", "")


            ''道府県あるいは教育委員会に宛てるかどうかの判定
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" fill WORD03 from CHIJI, while "02" and "03" use
                ' KYOUIKU_IINKAI_NAME. Both branches read only Rows(0), so every output row
                ' carries the first source row's addressee.
                WORD03 = clsReportcommon.GetIniWord("WORD03", dsReport.Tables(C_REPORT_TABLE).Rows(0)("CHIJI").ToString, "", "", "", "")

                If SchoolShu = "01" Then
                    ' Code "01" reads key WORD08 into WORD07 with no values. Code "04" makes the
                    ' same WORD07 call as codes "02" and "03", passing TDFK_NAME,
                    ' KYOUIKU_IINKAI_NAME and CHIJI.
                    WORD07 = clsReportcommon.GetIniWord("WORD08", "", "", "", "", "")
                Else
                    WORD07 = clsReportcommon.GetIniWord("WORD07", dsReport.Tables(C_REPORT_TABLE).Rows(0)("TDFK_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("KYOUIKU_IINKAI_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("CHIJI").ToString, "", "")
                End If

            ElseIf SchoolShu = "02" Or SchoolShu = "03" Then
                WORD03 = clsReportcommon.GetIniWord("WORD03", dsReport.Tables(C_REPORT_TABLE).Rows(0)("KYOUIKU_IINKAI_NAME").ToString, "", "", "", "")
                WORD07 = clsReportcommon.GetIniWord("WORD07", dsReport.Tables(C_REPORT_TABLE).Rows(0)("TDFK_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("KYOUIKU_IINKAI_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0)("CHIJI").ToString, "", "")
            End If

            ''対象年度ワーク
            Dim WrkTaisyoYear As String = vbNullString
            ' For each row, START_YM must be convertible by CDate. clsCommon.funcEndKikan derives
            ' a second value from it, and that value must also pass through CDate. WORD04's four
            ' values are START_YM formatted with e02GgYyMm, the derived value with e02GgYyMm, and
            ' the derived value twice with e03GgYy.
            For Each rowelm In dsReport.Tables(C_REPORT_TABLE).Rows

                '●対象年度ワーク編集
                WrkTaisyoYear = clsCommon.funcEndKikan(CDate(rowelm("START_YM")))

                ''対象期間(GetIniWordを使う際には、日付ワークは日付型に変換する)
                WORD04 = clsReportcommon.GetIniWord("WORD04", clsWarekiCommon.str2Wareki(CDate(rowelm("START_YM").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False), clsWarekiCommon.str2Wareki(CDate(WrkTaisyoYear), clsWarekiCommon.enDateType.e02GgYyMm, False), clsWarekiCommon.str2Wareki(CDate(WrkTaisyoYear), clsWarekiCommon.enDateType.e03GgYy, False), clsWarekiCommon.str2Wareki(CDate(WrkTaisyoYear), clsWarekiCommon.enDateType.e03GgYy, False), "")

                tblReport.Rows.Add(WORD01,                                      '平成 
                                   WORD02,                                      '年度分専修学校高等課程補助金の道府県別概要について（通知）
                                   WORD03,                                      '指狂都道府県教育委員会
                                   WORD04,                                      '平成 XX 年度分 、平成 XX 年 X 月から平成 XX 年 X 月分まで（教）
                                   WORD05,                                      '下記のとおり、補助金の概要についてご報告申し上げます。
                                   WORD06,                                      '記
                                   WORD07,                                      '道府県立の専修学校高等課程に係る認可の申請について
                                   rowelm("SETVALUE10").ToString,               '文部科学大臣 様
                                   clsWarekiCommon.str2Wareki(CDate(rowelm("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False),  '平成  年 月  日
                                   rowelm("SCHOOL_NAME").ToString & "　" & rowelm("NAME").ToString & " 殿",  '（  学校名  ）　　（  設置者  ）　　殿
                                   rowelm("SCHOOL_NAME").ToString,              '（  学校名  ）
                                   rowelm("NAME").ToString,                     '（  設置者  ）
                                   rowelm("SETTISYA_NAME").ToString,            '設  置  者
                                   rowelm("DAIHYO_YAKU").ToString & "　　" & rowelm("DAIHYO_NAME").ToString, '（  代  表  役  ）　　（  代  表  者  ）　　様　　殿
                                   rowelm("DAIHYO_YAKU").ToString,              '代　表　役
                                   rowelm("DAIHYO_NAME").ToString,              '代　表　者
                                   rowelm("CERTIFICATION_ID").ToString,         '第                    号
                                   rowelm("CODE_NAME").ToString.Substring(1),   '（  認可コード名 ）
                                   rowelm("TDFK_NAME").ToString,                '道府県立の専修学校の高等課程について、関係法令に則りこれを認可されるよう申請します。
                                   rowelm("SHIRITSU_TANTO_NAME").ToString,      '（  担当者  ）
                                   rowelm("SHIRITSU_TEL_NO").ToString,          '（  電話番号  ）
                                   rowelm("CHIJI").ToString,                    '（ 都道府県知事 ）
                                   rowelm("CHIJI_NAME").ToString,               '（ 知事名 ）
                                   rowelm("TDFK_NAME").ToString & "立" & rowelm("SCHOOL_NAME").ToString, '道府県立X○○○専修学校高等課程
                                   rowelm("YAKUSYOKU").ToString & "　　" & rowelm("DAIHYOSYA").ToString, '（ 代表者 ）
                                   rowelm("KYOUIKU_IINKAI_NAME").ToString,      '（  教育委員会  ）
                                   rowelm("KOURITSU_TANTO_NAME").ToString,      '（  担当者  ）
                                   rowelm("KOURITSU_TEL_NO").ToString,          '（  電話番号  ）
                                   rowelm("SYOUCHOU_NAME").ToString & rowelm("SHOUCHOU_KYOKU_NAME").ToString & rowelm("SHOUCHOU_BUMON_NAME").ToString, '文部科学省高等教育局専門教育課
                                   rowelm("SHOUCHOU_TEL_NO").ToString)          '（  電話番号  ）
            Next

        Catch ex As Exception
            ' Any failure, such as a missing column, an unconvertible date or a short CODE_NAME,
            ' reaches the caller instead of a partly filled table.
            Throw ex
        End Try

        Return tblReport

    End Function

#Region "SQL"

    ''' <summary>
    ''' 帳票SQL
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="bflg"></param>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        ' param must hold at least four entries, read in order as TDFK_ID, SCHOOL_SYU, SCHOOL_ID
        ' and COURSE. It needs a fifth entry, the state serial number, when bflg is True. The
        ' result is returned as a StringBuilder, not a string.
        Dim sql As New StringBuilder

        Try
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            sql.AppendLine("M_TDFK.TDFK_NAME, ")
            sql.AppendLine("M_TDFK.CHIJI, ")
            sql.AppendLine("M_TDFK.CHIJI_NAME, ")
            sql.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            sql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            sql.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            sql.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            sql.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            sql.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
            sql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("M_CODE_1.CODE_NAME, ")
            sql.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            sql.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.START_YM, ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU.KIKAN_KBN ")
            sql.AppendLine("FROM ")
            ' Seven opening parentheses pair with the group-closing parenthesis after each of the
            ' seven joins that follow, so each join wraps the previous ones. Adding or removing a
            ' join means rebalancing this count.
            sql.AppendLine("(((((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            sql.AppendLine("INNER JOIN ")
            ' M_SETTEI is listed after a comma with no join condition, so each of its rows is
            ' paired with every row joined so far. It supplies the SHOUCHOU and SYOUCHOU fields.
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER), MASTERDB.M_SETTEI AS M_SETTEI ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            ' M_CODE is limited to category '0005' and matched on COURSE, supplying the CODE_NAME
            ' that makeTable trims.
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")

            ' Together with the IS NULL test in the WHERE clause, this LEFT JOIN keeps only rows
            ' whose certification ID and school serial number have no status-'3' application of
            ' kubun '01'. Such an application would fill TBL1.APPLY_KUBUN and drop the row.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sql.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sql.AppendLine("FROM T_SHINSEIINFO ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            sql.AppendLine(") AS TBL1 ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")


            sql.AppendLine("WHERE ")
            ' Each param value has its single quotes doubled so the value stays inside its quoted
            ' literal. All the values are compared as text.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            ' The processing year comes from clsDefine._intShoriNendo and is quoted as text
            ' without the quote doubling used for the param values.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg False the query covers every state serial number for the school, course
            ' and year; with True it is narrowed to param(4).
            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            ' Only status-'3' applications of kubun '04' whose income rows have KASAN_KBN '1'
            ' remain.
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='1') ")
            sql.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")
            ' Closes the outer parenthesis opened at the start of the WHERE condition; each AND
            ' line balances its own parentheses.
            sql.AppendLine(") ")
            ' Sorting by state serial number and then certification ID fixes the order of the
            ' result rows.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        Return sql
    End Function

#End Region

End Class
