''' <summary>
''' Produces the data for one report whose layout varies by a school-type code. getReportSyu turns
''' the code into an output kind and an .rdlx file name, getPrintSQL_Kyotu builds SELECT text for
''' the column names that makeTable later reads from the REPORT_TABLE table of a DataSet, and
''' makeTable reshapes those rows, with header wording read through clsReportcommon, into a flat
''' 32-column table. None of these methods runs the query or fills the DataSet; the caller moves the
''' text and the data between them. makeTable loads INI data for the report named by
''' clsReportcommon.SelectedReport at call time, not for the name getReportSyu returned, so that
''' shared value must already name the intended layout.
''' </summary>
Public Class clsRpt200

#Region "定数宣言"
    ''' <summary>
    ''' Names the output table in makeTable and is also the name makeTable uses to find the input
    ''' table in dsReport, so both tables share it.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

#Region "帳票情報定数"

    ''' <summary>
    ''' Public, shared and not constant, so any code can change it and the new value applies to
    ''' every later getReportSyu call in the process.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1       '帳票種類（1:PDF / 2:EXCEL）

#End Region

#End Region

    ''' <summary>
    ''' 帳票種類を選択する
    ''' </summary>
    ''' <param name="ReportSyu">帳票種類(1:Pdf、2:Excel)</param>
    ''' <param name="SelectedReport">選択された帳票(ex:***.rdlx)</param>
    ''' <remarks>機能：帳票種類を選択する</remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            '帳票種類設定
            ReportSyu = REPORT_TYPE

            'ユーザーが選択した帳票の判断
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes 01 and 04 share one layout. A code outside 01 to 04 matches no branch and
                ' leaves SelectedReport holding whatever the caller passed in, while ReportSyu is
                ' still set.
                SelectedReport = "KokusiYoshiki20.rdlx"
            ElseIf SchoolShu = "02" Then
                'ユーザーが 公立 を選択した場合
                SelectedReport = "KenrituYoshiki20.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki20.rdlx"
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Builds one output row per input row. Key1 to Key7 are header texts computed once, and Key3
    ''' and Key7 come from the first input row only, so every output row carries the same header
    ''' even if later rows name a different prefecture. Empty input throws on Rows(0) for codes 01
    ''' to 04; for any other code Key3 and Key7 stay Nothing and empty input yields an empty table.
    ''' </summary>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        Dim dtReport As New DataTable
        Try

            ' Rows are added below by position, not by name, so the order of these Columns.Add
            ' calls must match the order of the 32 values passed to Rows.Add. Moving or inserting
            ' a column here without the same change there shifts every later value into the wrong
            ' field.
            dtReport.TableName = C_REPORT_TABLE

            'Item定義()
            dtReport.Columns.Add("WORD01", GetType(String))
            dtReport.Columns.Add("WORD02", GetType(String))
            dtReport.Columns.Add("WORD03", GetType(String))
            dtReport.Columns.Add("WORD04", GetType(String))
            dtReport.Columns.Add("WORD05", GetType(String))
            dtReport.Columns.Add("WORD06", GetType(String))
            dtReport.Columns.Add("WORD07", GetType(String))
            dtReport.Columns.Add("SETVALUE10", GetType(String))
            dtReport.Columns.Add("SETVALUE9", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("NAME", GetType(String))
            dtReport.Columns.Add("SETTISYA_NAME", GetType(String))
            dtReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            dtReport.Columns.Add("DAIHYO_YAKU", GetType(String))
            dtReport.Columns.Add("DAIHYO_NAME", GetType(String))
            dtReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            dtReport.Columns.Add("CODE_NAME", GetType(String))
            dtReport.Columns.Add("TDFK_NAME", GetType(String))
            dtReport.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
            dtReport.Columns.Add("SHIRITSU_TEL_NO", GetType(String))
            dtReport.Columns.Add("CHIJI", GetType(String))
            dtReport.Columns.Add("CHIJI_NAME", GetType(String))
            dtReport.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            dtReport.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            dtReport.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
            dtReport.Columns.Add("KOURITSU_TEL_NO", GetType(String))
            dtReport.Columns.Add("SYOUCHOU_NAME", GetType(String))
            dtReport.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))
            dtReport.Columns.Add("SASHITOME_START_DT", GetType(String))
            dtReport.Columns.Add("SASHITOME_END_DT", GetType(String))


            Dim Key1 As String = Nothing
            Dim Key2 As String = Nothing
            Dim Key3 As String = Nothing
            Dim Key4 As String = Nothing
            Dim Key5 As String = Nothing
            Dim Key6 As String = Nothing
            Dim Key7 As String = Nothing

            'IniFile情報の取得
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)


            'ヘッダのキーになる部分を取得する
            Key1 = clsReportcommon.GetIniWord("WORD01")
            Key2 = clsReportcommon.GetIniWord("WORD02")

            ' WORD03 and WORD07 are skipped here because their text depends on the school code and
            ' on row data, which the branch below handles.
            Key4 = clsReportcommon.GetIniWord("WORD04")
            Key5 = clsReportcommon.GetIniWord("WORD05")
            Key6 = clsReportcommon.GetIniWord("WORD06")

            ' Key7 fills the WORD07 column in every case. For code 01 its text comes from the
            ' WORD08 entry with no row values, while 04, 02 and 03 use WORD07 with the first row's
            ' TDFK_NAME, KYOUIKU_IINKAI_NAME and CHIJI in that order. Key3 takes CHIJI for 01 and
            ' 04 but KYOUIKU_IINKAI_NAME for 02 and 03.
            If SchoolShu = "01" Or SchoolShu = "04" Then

                Key3 = clsReportcommon.GetIniWord("WORD03", dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString)

                If SchoolShu = "01" Then
                    Key7 = clsReportcommon.GetIniWord("WORD08")
                Else
                    Key7 = clsReportcommon.GetIniWord("WORD07", dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TDFK_NAME").ToString, _
                                            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, _
                                            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString)
                End If
            ElseIf SchoolShu = "02" Or SchoolShu = "03" Then
                Key3 = clsReportcommon.GetIniWord("WORD03", dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString)
                Key7 = clsReportcommon.GetIniWord("WORD07", dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TDFK_NAME").ToString, _
                                            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, _
                                            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString)
            End If

            ' Each input row must hold SETVALUE9, SASHITOME_START_DT and SASHITOME_END_DT as text
            ' CDate can parse. A DBNull becomes an empty string, CDate throws, and the whole call
            ' fails rather than skipping that row.
            For Each drReport As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                dtReport.Rows.Add(Key1, _
                                  Key2, _
                                  Key3, _
                                  Key4, _
                                  Key5, _
                                  Key6, _
                                  Key7, _
                                  drReport.Item("SETVALUE10").ToString, _
                                  clsWarekiCommon.str2Wareki(CDate(drReport.Item("SETVALUE9").ToString), _
                                                                clsWarekiCommon.enDateType.e01GgYyMmDd, _
                                                                False), _
                                  drReport.Item("SCHOOL_NAME").ToString + ChrW(12288) + drReport.Item("NAME").ToString + " 殿", _
                                  drReport.Item("SCHOOL_NAME").ToString, _
                                  drReport.Item("NAME").ToString, _
                                  drReport.Item("SETTISYA_NAME").ToString, _
                                  drReport.Item("DAIHYO_YAKU").ToString + ChrW(12288) + ChrW(12288) + drReport.Item("DAIHYO_NAME").ToString, _
                                  drReport.Item("DAIHYO_YAKU").ToString, _
                                  drReport.Item("DAIHYO_NAME").ToString, _
                                  drReport.Item("CERTIFICATION_ID").ToString, _
                                  drReport.Item("CODE_NAME").ToString.Substring(1), _
                                  drReport.Item("TDFK_NAME").ToString, _
                                  drReport.Item("SHIRITSU_TANTO_NAME").ToString, _
                                  drReport.Item("SHIRITSU_TEL_NO").ToString, _
                                  drReport.Item("CHIJI").ToString, _
                                  drReport.Item("CHIJI_NAME").ToString, _
                                  drReport.Item("TDFK_NAME").ToString + "立" + drReport.Item("SCHOOL_NAME").ToString, _
                                  drReport.Item("YAKUSYOKU").ToString + ChrW(12288) + ChrW(12288) + drReport.Item("DAIHYOSYA").ToString, _
                                  drReport.Item("KYOUIKU_IINKAI_NAME").ToString, _
                                  drReport.Item("KOURITSU_TANTO_NAME").ToString, _
                                  drReport.Item("KOURITSU_TEL_NO").ToString, _
                                  drReport.Item("SYOUCHOU_NAME").ToString + drReport.Item("SHOUCHOU_KYOKU_NAME").ToString + drReport.Item("SHOUCHOU_BUMON_NAME").ToString, _
                                  drReport.Item("SHOUCHOU_TEL_NO").ToString, _
                                 clsWarekiCommon.str2Wareki(CDate(drReport.Item("SASHITOME_START_DT").ToString), _
                                                            clsWarekiCommon.enDateType.e02GgYyMm, _
                                                            False), _
                                 clsWarekiCommon.str2Wareki(CDate(drReport.Item("SASHITOME_END_DT").ToString), _
                                                            clsWarekiCommon.enDateType.e02GgYyMm, _
                                                            False))

            Next

        Catch ex As Exception
                Throw ex
        End Try
        Return dtReport

    End Function
    ''' <summary>
    ''' Returns the SQL text without running it. param must hold at least four items, or five when
    ''' bflg is True, read in order as TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE and SERIAL_NUMBER. A
    ''' missing item throws ArgumentOutOfRangeException, and a Nothing item throws on ToString.
    ''' </summary>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        Dim sql As New System.Text.StringBuilder
        Try

            ' The selected column names are the ones makeTable reads from its input rows, apart
            ' from SHOUCHOU_POST_NUMBER and SHOUCHOU_JUSHO, which it does not use.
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
            sql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            sql.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            ' Both code lookups come back under the name CODE_NAME: the one joined on COURSE uses
            ' category 0005, and the one joined on SCHOOL_SYU uses category 0007.
            sql.AppendLine("M_CODE_1.CODE_NAME, ")
            sql.AppendLine("M_CODE_2.CODE_NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.SASHITOME_START_DT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.SASHITOME_END_DT, ")
            sql.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
            sql.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO ")
            sql.AppendLine("FROM ")
            ' There are nine opening parentheses, one for each join that follows, and each join
            ' clause ends with its own closing parenthesis. Adding or removing a join therefore
            ' means changing this count as well.
            sql.AppendLine("(((((((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            ' This join matches on both CERTIFICATION_ID and SERIAL_NUMBER, so a row here pairs
            ' with one specific application row. The KASAN_KBN filter below keeps only rows with
            ' value 99.
            sql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            ' T_STATE_MANAGE is reached through the application's SCHOOL_SERIAL_NUMBER. Its
            ' columns drive the WHERE filter and the first sort key.
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")

            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")

            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")

            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            sql.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")

            ' M_SETTEI is added with a comma and no join condition, which is a cross join. Each
            ' result row is repeated once per M_SETTEI row: a single settings row yields one copy,
            ' and an empty table yields no rows at all.
            sql.AppendLine(",MASTERDB.M_SETTEI AS M_SETTEI) ")

            ' Together with the IS NULL test near the end, this left join keeps only applications
            ' whose certification ID and school serial number have no row with STATUS 3 and
            ' APPLY_KUBUN 01. The main filter separately requires APPLY_KUBUN 04 with STATUS 3.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sql.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            sql.AppendLine(") AS TBL1 ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER)) ")

            sql.AppendLine("WHERE ")
            ' Each caller value is wrapped in quotes with any single quote doubled, so a value
            ' such as O'X appears in the text as 'O''X'.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")


            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            ' The target year comes from clsDefine._intShoriNendo, not from param, and is inserted
            ' without quote doubling.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            ' With bflg False the query covers every state record matching the four keys. With
            ' bflg True it is narrowed to the one SERIAL_NUMBER in param(4).
            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If

            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='99') ")
            sql.AppendLine(" AND ((TBL1.APPLY_KUBUN) IS NULL) ")
            sql.AppendLine(") ")
            ' Rows come back ordered by state record and then by certification ID. makeTable walks
            ' its input rows in sequence, so it keeps whatever order the filled table holds.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        Return sql

    End Function
End Class
