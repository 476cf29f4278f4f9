' Turns per-student payment rows into the row layout of an ActiveReports report, with a layout
' file chosen by school type. getPrintSQL_Kyotu builds the query text, filtered by TDFK_ID,
' SCHOOL_SYU, SCHOOL_ID and COURSE from its param list, optionally one school serial number, and
' the processing year from clsDefine. makeTable then reads the result from a table named
' REPORT_TABLE in the caller's DataSet and reshapes it into a new table with the same name.
' makeTable loads ini data for whatever clsReportcommon.SelectedReport holds at that moment.
' getReportSyu only hands a layout name back through its ByRef argument.
Imports GrapeCity.ActiveReports
Imports System.Text

Public Class clsRpt510
    '共通定数
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"
    ''' <summary>
    ''' Public and Shared, so any caller can change it at runtime; getReportSyu copies its current
    ''' value, which need not be 1.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1

    Public Sub New()

    End Sub

    '=========================================================
    'サプレスタイトル可
    'サプレス集計可
    '=========================================================
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try

            ' The report kind comes from the shared REPORT_TYPE field, whatever SchoolShu holds.
            ReportSyu = REPORT_TYPE
            ' SchoolShu is compared as a two-character code, and "01" and "04" share one layout.
            ' Any other value, including Nothing or an empty string, matches no branch, so
            ' SelectedReport comes back holding the caller's prior value.
            If SchoolShu = "01" Or SchoolShu = "04" Then                'M_SCHOOL学校種別
                SelectedReport = "KokusiYoshiki51.rdlx"
            ElseIf SchoolShu = "02" Then                                '公立
                SelectedReport = "KenrituYoshiki51.rdlx"
            ElseIf SchoolShu = "03" Then                                '私立
                SelectedReport = "ItirituYoshiki51.rdlx"
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '=========================================================
    'テーブルクリエート
    '=========================================================
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As System.Data.DataTable

        ' The output table is built from scratch on every call; this method only reads the
        ' caller's DataSet.
        Dim H40Table As New System.Data.DataTable

        Dim WORD01 As String
        Dim WORD02 As String
        Dim WORD03 As String
        Dim WORD04 As String
        Dim ALL_TOTAL As String

        Dim dr As DataRow
        Dim i As Integer
        Dim j As Integer
        ' Scratch list for one source row: index 0 holds the formatted DECIDE_SUM and indexes 1 to
        ' 12 hold the monthly amounts, 13 entries in all.
        Dim arEf As New ArrayList

        Try

            ' Column order matters: Rows.Add later fills cells by position, so inserting or
            ' reordering a column here shifts every later value into the wrong field.
            H40Table.TableName = C_REPORT_TABLE

            H40Table.Columns.Add("WORD01", GetType(String))     '上段左
            H40Table.Columns.Add("WORD02", GetType(String))     '上段中央
            H40Table.Columns.Add("WORD03", GetType(String))     '上段表中央
            H40Table.Columns.Add("WORD04", GetType(String))     '上段右
            H40Table.Columns.Add("CERTIFICATION_ID", GetType(String))
            H40Table.Columns.Add("SETVALUE10", GetType(String))     '学校記号番号
            H40Table.Columns.Add("SETVALUE9", GetType(String))     '学校記号番号

            H40Table.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))     '学校名＋氏名
            H40Table.Columns.Add("SCHOOL_NAME", GetType(String))     '学校名
            H40Table.Columns.Add("NAME", GetType(String))     '氏名
            H40Table.Columns.Add("CHIJI_AND_CHIJI_NAME", GetType(String))     '知事    
            H40Table.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))     '教育員会    
            H40Table.Columns.Add("SETTISYA_NAME", GetType(String))     '設置者　名    
            H40Table.Columns.Add("REDUCE_DECISION", GetType(String))     '減免決定金額
            H40Table.Columns.Add("REDUCE_RESULTS", GetType(String))     '減免実績金額

            ' Adds AMOUNT_1 to AMOUNT_12, for 27 columns in total, the same count as the values
            ' passed to Rows.Add.
            For i = 1 To 12                             '支給実績額
                H40Table.Columns.Add("AMOUNT_" & i.ToString, GetType(String))
            Next

            WORD01 = Nothing
            WORD02 = Nothing
            WORD03 = Nothing
            WORD04 = Nothing
            ' Loads ini data for the layout held in clsReportcommon.SelectedReport, not one
            ' derived from SchoolShu; the four GetIniWord lookups run after it.
            Call clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            ' Converts the processing year clsDefine._intShoriNendo to a Japanese-era year string
            ' in the e02GanYaer form; the WORD02 and WORD03 lookups receive it as their second
            ' argument.
            Dim getWareki As String = clsWarekiCommon.str2YyWareki(CStr(clsDefine._intShoriNendo), clsWarekiCommon.enYearType.e02GanYaer)
            ALL_TOTAL = Nothing

            ' The four header words are fetched once and repeated unchanged on every output row.
            WORD01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            WORD02 = clsReportcommon.GetIniWord("WORD02", getWareki, "", "", "", "")
            WORD03 = clsReportcommon.GetIniWord("WORD03", getWareki, "", "", "", "")
            WORD04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")

            With dsReport.Tables(C_REPORT_TABLE)

                arEf = New ArrayList

                ' Walks the source rows in the order the query returned them, and each source row
                ' adds one output row.
                For Each dr In dsReport.Tables(C_REPORT_TABLE).Rows

                    ' Chooses the REDUCE_DECISION value in three steps: the ALL_TOTAL column when
                    ' clsCommon.CheckSetValue accepts it, else DECIDE_SUM when
                    ' YEAR_SERIAL_NUMBER_MAX is accepted, else the literal "0". For example, a row
                    ' with no ALL_TOTAL but a YEAR_SERIAL_NUMBER_MAX shows its DECIDE_SUM in both
                    ' REDUCE_DECISION and REDUCE_RESULTS. Every branch assigns, so no value
                    ' carries over from the previous row.
                    If clsCommon.CheckSetValue(dr("ALL_TOTAL")) Then
                        ALL_TOTAL = clsReportcommon.convReportDispZeroAmountComma(dr("ALL_TOTAL"), False)
                    Else
                        If clsCommon.CheckSetValue(dr("YEAR_SERIAL_NUMBER_MAX")) = True Then
                            ALL_TOTAL = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_SUM"), False)
                        Else
                            ALL_TOTAL = "0"
                        End If
                        '厳密に言うとこれはおかしい
                        '単純にDECIDE_SUMを取得する。 2016/12/07

                    End If

                    ' Becomes arEf(0), which lands in REDUCE_RESULTS.
                    arEf.Add(clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_SUM"), False))

                    ' Each month's SUM is formatted by convReportDispAmountComma with True, then
                    ' passed with that month's JUKYU_STATE through
                    ' clsCommon.ConvNullToZeroByJukyuStatus, so the stored text depends on the
                    ' month's status. Month j ends up at arEf(j) and in AMOUNT_j.
                    For j = 1 To 12
                        arEf.Add(clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & j.ToString).ToString _
                                                      , clsReportcommon.convReportDispAmountComma(dr("SUM_" & j.ToString).ToString, True) _
                                                      , "", ""))
                    Next

                    ' Positional mapping: ALL_TOTAL goes to REDUCE_DECISION, arEf(0) to
                    ' REDUCE_RESULTS, and arEf(1) to arEf(12) to AMOUNT_1 to AMOUNT_12. SETVALUE9
                    ' goes through CDate before era conversion, so a value that is not a date
                    ' throws and no table is returned. The addressee line joins school name, a
                    ' full-width space, name and 殿; CHIJI and CHIJI_NAME are joined with the same
                    ' space.
                    H40Table.Rows.Add(WORD01, WORD02, WORD03, WORD04, dr("CERTIFICATION_ID").ToString(), dr("SETVALUE10").ToString(), _
                                              clsWarekiCommon.str2Wareki(CDate(dr("SETVALUE9").ToString()), clsWarekiCommon.enDateType.e01GgYyMmDd, False), dr("SCHOOL_NAME").ToString & "　" & dr("NAME").ToString & " 殿" _
                                              , dr("SCHOOL_NAME").ToString, dr("NAME").ToString, dr("CHIJI").ToString & "　" & dr("CHIJI_NAME").ToString _
                                              , dr("KYOUIKU_IINKAI_NAME").ToString, dr("SETTISYA_NAME").ToString, ALL_TOTAL, arEf(0), arEf(1), arEf(2), arEf(3), arEf(4), arEf(5) _
                                              , arEf(6), arEf(7), arEf(8), arEf(9), arEf(10), arEf(11), arEf(12))
                    ' Clearing is needed because the indexes above are fixed at 0 to 12. Without
                    ' it, the next row's values would be appended after position 12, and every row
                    ' would repeat the first row's amounts.
                    arEf.Clear()
                Next
            End With
        Catch ex As Exception
            Throw ex
        End Try
        ' An empty source table yields a table with all columns but no rows.
        Return H40Table
    End Function
    '共通
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        ' Only builds the SELECT text and returns the builder; running it is left to the caller.
        ' param needs at least four items, used as TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE, plus
        ' a fifth serial number when bflg is True. A shorter list raises
        ' ArgumentOutOfRangeException from the ArrayList indexer.
        Dim strSQL As New StringBuilder

        Try
            ' Output column names must match what makeTable reads by name, such as ALL_TOTAL,
            ' YEAR_SERIAL_NUMBER_MAX, DECIDE_SUM, SUM_n and JUKYU_STATE_n; renaming one breaks
            ' makeTable at runtime.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_JISSEKI.SETVALUE10, ")
            strSQL.AppendLine("T_JISSEKI.SETVALUE9, ")
            strSQL.AppendLine("M_TDFK.TDFK_NAME, ")
            strSQL.AppendLine("M_TDFK.CHIJI, ")
            strSQL.AppendLine("M_TDFK.CHIJI_NAME, ")
            strSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("LAST_KINGAKU.ALL_TOTAL, ")
            ' Emits SUM_1 and JUKYU_STATE_1 through SUM_12 and JUKYU_STATE_12 in pairs; each line
            ' can end with a comma because DECIDE_SUM is always appended after the loop.
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JISSEKI.SUM_" & i.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("YEAR_SYUNYU.YEAR_SERIAL_NUMBER_MAX, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_SUM ")

            strSQL.AppendLine("FROM ")
            ' Eight opening parentheses, each closed after one of the following joins, because
            ' every join pair is nested in its own parentheses; adding or removing a join means
            ' changing this count.
            strSQL.AppendLine("(((((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ")
            strSQL.AppendLine("ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            ' M_CODE is joined twice under two aliases: by course with category '0005', and by
            ' school type with category '0007'.
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")
            ' T_JISSEKI collects per certification the DECIDE_SUM and monthly SUM_n of
            ' applications with APPLY_KUBUN '10' for the requested school and year. It joins the
            ' confirmed record, the school's T_JISSEIKIINFO, the individual payment row and its
            ' monthly totals.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i As Integer = 1 To 12                    '実績額
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(((( ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JISSEIKIINFO ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("(T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            ' Only confirmed records with APPLY_TIMES '0' qualify; the next join matches the
            ' payment row's APPLY_TIMES against the confirmed record's SERIAL_NUMBER.
            strSQL.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            strSQL.AppendLine("WHERE ")
            ' Each parameter has its single quotes doubled before it goes inside a quoted literal;
            ' the processing year is inserted as its plain string.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "') ")
            ' With bflg True the rows are narrowed to one school serial number from param(4);
            ' last_shinsei repeats this optional filter, but YEAR_SYUNYU does not.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine("))AS T_JISSEKI ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID) ")
            strSQL.AppendLine("LEFT JOIN ")
            ' Monthly status columns come from T_JKSDAITYO_STATE for the processing year only;
            ' when no such row exists, every JUKYU_STATE_n is Null.
            strSQL.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "') ")
            strSQL.AppendLine(") ")

            '2016/09/10 新規追加
            '前金額を取得
            strSQL.AppendLine("LEFT JOIN ")
            ' LAST_KINGAKU picks one earlier amount per certification in three layers. Worked
            ' example: if the highest SETVALUE8 found is 3 and T_SHINSEIINFO_BEF_KINGAKU holds
            ' serials 2, 4 and 6, bef_min picks 4 and that row's ALL_TOTAL is returned. With no
            ' serial above SETVALUE8, ALL_TOTAL is Null and makeTable uses its fallback.
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("bef.CERTIFICATION_ID, ")
            strSQL.AppendLine("bef.ALL_TOTAL ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU as bef ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            strSQL.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            ' last_shinsei takes the highest SETVALUE8 per certification among APPLY_KUBUN '10'
            ' applications in scope. The join to T_SHINSEIINFO_LAST keeps only values that equal
            ' the SERIAL_NUMBER of an application of the same certification.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("MAX(T_SHINSEIINFO.SETVALUE8) AS SETVALUE8 ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER =T_STATE_MANAGE.SERIAL_NUMBER ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("(T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE8 = T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "') ")
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ) AS last_shinsei ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("(last_shinsei.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            ' Strictly greater, so an amount row whose serial equals SETVALUE8 is never chosen.
            strSQL.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE8) ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS bef_min ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("(bef.CERTIFICATION_ID = bef_min.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (bef.SERIAL_NUMBER = bef_min.SERIAL_NUMBER) ")

            strSQL.AppendLine(") AS LAST_KINGAKU ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID = LAST_KINGAKU.CERTIFICATION_ID ")
            strSQL.AppendLine(") ")


            ' YEAR_SYUNYU gives the highest application serial per certification among APPLY_KUBUN
            ' '04' applications in scope whose T_JKSDAITYO_SYUNYU row has KASAN_KBN 2, 3, 4 or 5;
            ' makeTable only tests whether it is set.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("MAX(T_SHINSEIINFO.SERIAL_NUMBER) AS YEAR_SERIAL_NUMBER_MAX ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_STATE_MANAGE  ")
            strSQL.AppendLine("INNER JOIN  ")
            strSQL.AppendLine("T_SHINSEIINFO  ")
            strSQL.AppendLine("ON  ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN  ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU  ")
            strSQL.AppendLine("ON  ")
            strSQL.AppendLine("(T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID)  ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04')  ")
            strSQL.AppendLine("AND  ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2')  ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS YEAR_SYUNYU ")
            strSQL.AppendLine("ON ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID = YEAR_SYUNYU.CERTIFICATION_ID ")

            ' Drops base rows with no T_JISSEKI match, so the earlier LEFT JOIN behaves as an
            ' inner join and only certifications with qualifying payment data are listed.
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("(T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine(") ")
            ' Orders by school serial number, then certification ID; makeTable keeps this order in
            ' its output rows.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' When bflg is False the same text is returned with no serial filter in any subquery.
        Return strSQL
    End Function

End Class
