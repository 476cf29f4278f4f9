' Prepares the data for one printed report: getPrintSQL_Kyotu builds SQL text from a parameter
' list and clsDefine._intShoriNendo, getReportSyu picks a layout file from a school-type code, and
' makeTable turns the query's rows into the flat string table that the layout binds to. makeTable
' reads its input by column name from a table named REPORT_TABLE inside the DataSet it is given,
' so every alias the query selects (CHIJI, ALL_TOTAL, SUM_1 and so on) must keep its name if the
' SQL is changed. makeTable also reads the shared clsReportcommon.SelectedReport instead of taking
' the layout as a parameter.
Option Strict Off
Option Explicit On

Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' Every member is Shared, so callers use it without an instance. REPORT_TYPE is public and
''' writable, so whatever it holds is what getReportSyu hands back.
''' </summary>
Public Class clsRpt530
    '----------------------------------------------------------------------------
    '定数定義
    '----------------------------------------------------------------------------
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    '----------------------------------------------------------------------------
    'レポート種類：１この帳票は国私立高校は１ですからこれで固定します
    '----------------------------------------------------------------------------
    Public Shared REPORT_TYPE As Integer = 1

    '----------------------------------------------------------------------------
    'レポート選択時の分岐
    '  国私立高校 ： KokusiYoshiki53.rdlx
    '  県立高校 　： KenrituYoshiki53.rdlx
    '  市立高校 　： ItirituYoshiki53.rdlx
    '----------------------------------------------------------------------------
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, _
                                    ByRef SelectedReport As String, _
                                    ByVal SchoolShu As String)
        Try
            ' ReportSyu is set to REPORT_TYPE whatever the school code is; only SelectedReport
            ' depends on SchoolShu.
            ReportSyu = REPORT_TYPE
            ' Codes are compared as exact two-character strings, and "01" and "04" share one
            ' layout. For any other value, such as "1" or Nothing, no branch runs and
            ' SelectedReport keeps the value the caller passed in.
            If (SchoolShu = "01" Or SchoolShu = "04") Then
                SelectedReport = "KokusiYoshiki53.rdlx"
            ElseIf (SchoolShu = "02") Then
                SelectedReport = "KenrituYoshiki53.rdlx"
            ElseIf (SchoolShu = "03") Then
                SelectedReport = "ItirituYoshiki53.rdlx"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '----------------------------------------------------------------------------
    '印刷処理
    '----------------------------------------------------------------------------
    'SQLデータをデータテーブルに変換
    '  各帳票毎にレポート設定用のデータテーブルに置き換えます。
    '----------------------------------------------------------------------------
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' Every column is String, so numbers and dates reach the layout already formatted. The
        ' table is built fresh and shares no rows with dsReport.
        Dim dtReport As New DataTable
        Try

            '------------------------------------------------------------------------------------------------
            'データテーブルの定義
            '------------------------------------------------------------------------------------------------

            '初期化
            dtReport = New DataTable
            dtReport.TableName = C_REPORT_TABLE        'このレポートのData sourceに設定するデータテーブルを設定


            'データテーブルにフィールド定義
            dtReport.Columns.Add("WORD01", GetType(String))
            dtReport.Columns.Add("WORD02", GetType(String))
            dtReport.Columns.Add("WORD03", GetType(String))
            dtReport.Columns.Add("WORD04", GetType(String))
            dtReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            dtReport.Columns.Add("SETVALUE10", GetType(String))
            dtReport.Columns.Add("SETVALUE9", GetType(String))
            dtReport.Columns.Add("SETTISYA_NAME", GetType(String))
            dtReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("NAME", GetType(String))
            dtReport.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("TDFK_NAME", GetType(String))
            dtReport.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            dtReport.Columns.Add("REDUCE_DECISION", GetType(String))
            dtReport.Columns.Add("REDUCE_RESULTS", GetType(String))
            ' AMOUNT_1 to AMOUNT_12 are the last 12 columns, which makes 29 in all. They take list
            ' items 1 to 12 in order.
            For i As Integer = 1 To 12
                dtReport.Columns.Add("AMOUNT_" & i.ToString, GetType(String))
            Next

            '------------------------------------------------------------------------------------------------
            '印刷用データを設定
            '------------------------------------------------------------------------------------------------
            Dim word01 As String = Nothing
            Dim word02 As String = Nothing
            Dim word03 As String = Nothing
            Dim word04 As String = Nothing

            Dim nendo As String = Nothing

            'ヘッダー部
            Call clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            ' The setIniData call above passes clsReportcommon.SelectedReport, so the header words
            ' depend on whatever that shared field holds when makeTable runs. The processing year
            ' is converted once here and reused as the first extra argument for WORD02 and WORD03.
            nendo = clsWarekiCommon.str2YyWareki(clsDefine._intShoriNendo, clsWarekiCommon.enYearType.e02GanYaer)

            Dim strALL_TOTAL As String = Nothing

            word01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            word02 = clsReportcommon.GetIniWord("WORD02", nendo, "", "", "", "")
            word04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")

            ' WORD03 is built once from row 0 and copied into every output row. If the source
            ' table has no rows, Rows(0) throws and no table is returned. For a SchoolShu other
            ' than the four codes, word03 stays Nothing.
            If (SchoolShu = "01" Or SchoolShu = "04") Then

                word03 = clsReportcommon.GetIniWord("WORD03", nendo, dsReport.Tables(C_REPORT_TABLE).Rows(0)("CHIJI").ToString, "", "", "")

            ElseIf (SchoolShu = "02" Or SchoolShu = "03") Then

                ' This reads a different M_TDFK column from the branch above: KYOUIKU_IINKAI_NAME
                ' instead of CHIJI. Both are selected by getPrintSQL_Kyotu.
                word03 = clsReportcommon.GetIniWord("WORD03", nendo, dsReport.Tables(C_REPORT_TABLE).Rows(0)("KYOUIKU_IINKAI_NAME").ToString, "", "", "")

            End If

            ' This list is reused for each row. Index 0 holds DECIDE_SUM and indexes 1 to 12 hold
            ' the monthly amounts, and it is cleared at the end of each pass.
            Dim list As ArrayList = New ArrayList()

            For Each row As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows

                ' REDUCE_DECISION is chosen in priority order. Example: ALL_TOTAL is null and
                ' YEAR_SERIAL_NUMBER_MAX is 7, so DECIDE_SUM is formatted instead. If neither
                ' passes CheckSetValue, the literal "0" is used and the formatter is skipped.
                ' Every branch assigns, so no value carries over from the previous row.
                If (clsCommon.CheckSetValue(row("ALL_TOTAL"))) Then

                    strALL_TOTAL = clsReportcommon.convReportDispZeroAmountComma(row("ALL_TOTAL"), False)

                ElseIf (clsCommon.CheckSetValue(row("YEAR_SERIAL_NUMBER_MAX"))) Then
                    strALL_TOTAL = clsReportcommon.convReportDispZeroAmountComma(row("DECIDE_SUM"), False)

                Else

                    strALL_TOTAL = "0"

                End If

                ' DECIDE_SUM is formatted again here for REDUCE_RESULTS, whichever branch above
                ' was taken.
                list.Add(clsReportcommon.convReportDispZeroAmountComma(row("DECIDE_SUM"), False))

                For i As Integer = 1 To 12
                    ' Month i pairs JUKYU_STATE_i with SUM_i. The amount is formatted first (with
                    ' True), and then it goes with the state into ConvNullToZeroByJukyuStatus,
                    ' whose result becomes AMOUNT_i.
                    list.Add(clsCommon.ConvNullToZeroByJukyuStatus(row("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispAmountComma(row("SUM_" + i.ToString).ToString(), True), "", ""))
                Next


                ' The values are positional and follow the column order above: 16 header and
                ' detail values, then list items 0 to 12. SETVALUE9 passes through CDate, so an
                ' empty or non-date value throws and aborts the whole table. The combined names
                ' use a full-width space as separator, and " 殿" is appended after the name.
                dtReport.Rows.Add( _
                word01, _
                word02, _
                word03, _
                word04, _
                row("CERTIFICATION_ID").ToString, _
                row("SETVALUE10").ToString, _
                clsWarekiCommon.str2Wareki(CDate(row("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False), _
                row("SETTISYA_NAME").ToString, _
                row("DAIHYO_YAKU").ToString + "　" + row("DAIHYO_NAME").ToString, _
                row("SCHOOL_NAME").ToString + "　" + row("NAME").ToString + " 殿", _
                row("SCHOOL_NAME").ToString, _
                row("NAME").ToString, _
                row("TDFK_NAME").ToString + "立" + row("SCHOOL_NAME").ToString, _
                row("TDFK_NAME").ToString, _
                row("YAKUSYOKU").ToString + "　　" + row("DAIHYOSYA").ToString, _
                strALL_TOTAL, _
               list.Item(0), _
               list.Item(1), _
               list.Item(2), _
               list.Item(3), _
               list.Item(4), _
               list.Item(5), _
               list.Item(6), _
               list.Item(7), _
               list.Item(8), _
               list.Item(9), _
               list.Item(10), _
               list.Item(11), _
               list.Item(12) _
               )
                ' Without this, the next row's Add calls would append after index 12, and the
                ' Item(0) to Item(12) reads would repeat the first row's values.
                list.Clear()
            Next

        Catch ex As Exception
            Throw ex
        End Try

        ' Reached only when every row converted; any exception is rethrown, so the caller never
        ' gets a partial table.
        Return dtReport
    End Function

    ' <summary>
    ' 印刷用SQL作成
    ' </summary>
    ' <param name="param">パラメータ配列</param>
    ' <param name="bflg">帳票種類フラグ(True:辞退一部のみ False:一部一覧/一部・辞退一覧）</param>
    ' <returns>印刷用SQL</returns>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, _
                                       ByVal bflg As Boolean _
                                       ) As StringBuilder

        '印刷用SQL
        Dim sbPrint As New StringBuilder

        Try

            ' param is read by position. Items 0 to 3 filter T_STATE_MANAGE's TDFK_ID, SCHOOL_SYU,
            ' SCHOOL_ID and COURSE in three subqueries, and item 4 is read only when bflg is True,
            ' so a four-item list throws only in that case. Single quotes in each value are
            ' doubled before it is placed between quotes.
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("T_JISSEKI.SETVALUE10, ")
            sbPrint.AppendLine("T_JISSEKI.SETVALUE9, ")
            sbPrint.AppendLine("M_TDFK.TDFK_NAME, ")
            sbPrint.AppendLine("M_TDFK.CHIJI, ")
            sbPrint.AppendLine("M_TDFK.CHIJI_NAME, ")
            sbPrint.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            sbPrint.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            sbPrint.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            sbPrint.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            sbPrint.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            sbPrint.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sbPrint.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            sbPrint.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            sbPrint.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sbPrint.AppendLine("M_CODE_1.CODE_NAME, ")
            sbPrint.AppendLine("M_CODE_2.CODE_NAME, ")
            sbPrint.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            sbPrint.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            sbPrint.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sbPrint.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sbPrint.AppendLine("LAST_KINGAKU.ALL_TOTAL, ")
            ' makeTable reads these aliases by name, so their order in the list can change but
            ' their names cannot. The trailing comma on each line depends on
            ' YEAR_SERIAL_NUMBER_MAX and DECIDE_SUM coming after them.
            For i As Integer = 1 To 12
                sbPrint.AppendLine("T_JISSEKI.SUM_" + i.ToString + ", ")
                sbPrint.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" + i.ToString + ", ")
            Next
            sbPrint.AppendLine("YEAR_SYUNYU.YEAR_SERIAL_NUMBER_MAX, ")
            sbPrint.AppendLine("T_JISSEKI.DECIDE_SUM ")
            sbPrint.AppendLine("FROM ")
            ' There are eight opening parentheses, one for each of the first eight joins (M_SCHOOL
            ' through LAST_KINGAKU). Each is closed after its ON clause, and the final YEAR_SYUNYU
            ' join is not wrapped. A new join needs one more parenthesis here, closed after its
            ' condition.
            sbPrint.AppendLine("(((((((( ")
            sbPrint.AppendLine("T_JKSDAITYO_BASE ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sbPrint.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbPrint.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbPrint.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sbPrint.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sbPrint.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sbPrint.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("MASTERDB.M_TDFK AS M_TDFK ")
            sbPrint.AppendLine("ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")
            sbPrint.AppendLine("INNER JOIN ")
            ' M_CODE is joined twice under different aliases, once for each category code. Because
            ' these are inner joins, a base row whose COURSE or SCHOOL_SYU has no entry in that
            ' category is dropped.
            sbPrint.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            sbPrint.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            sbPrint.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            sbPrint.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            sbPrint.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")
            sbPrint.AppendLine("LEFT JOIN ")
            sbPrint.AppendLine("(")
            ' T_JISSEKI: for the parameters and processing year, links each application row with
            ' APPLY_KUBUN '10' through T_KAKUTEIRECORD, T_JISSEIKIINFO, T_KOJINKOUFUINFO and
            ' T_KOJINKOUFUGOKEIINFO. This yields SETVALUE9, SETVALUE10, DECIDE_SUM and SUM_1 to
            ' SUM_12 for each certification.
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sbPrint.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            sbPrint.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            sbPrint.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i As Integer = 1 To 12
                sbPrint.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" + i.ToString + ", ")
            Next
            sbPrint.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            sbPrint.AppendLine("FROM ")
            ' These four parentheses close after the T_SHINSEIINFO, T_KAKUTEIRECORD,
            ' T_JISSEIKIINFO and T_KOJINKOUFUINFO joins in that order; the last join is not
            ' wrapped.
            sbPrint.AppendLine("(((( ")
            sbPrint.AppendLine("T_STATE_MANAGE ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_SHINSEIINFO ")
            sbPrint.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_KAKUTEIRECORD ")
            sbPrint.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_JISSEIKIINFO ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("(T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            sbPrint.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            sbPrint.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            sbPrint.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            sbPrint.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            sbPrint.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            sbPrint.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_KOJINKOUFUINFO ")
            sbPrint.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            ' T_KOJINKOUFUINFO.APPLY_TIMES is matched to the decision record's SERIAL_NUMBER, and
            ' the total table below is then matched on that same APPLY_TIMES.
            sbPrint.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            sbPrint.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sbPrint.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")

            sbPrint.AppendLine("WHERE ")
            sbPrint.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            ' The same year filter is repeated in each of the three subqueries and in the
            ' T_JKSDAITYO_STATE join, so changing the year logic means changing all four places.
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg True, the rows are limited to the single T_STATE_MANAGE.SERIAL_NUMBER
            ' given in param(4).
            If bflg = True Then
                '一部のみの場合
                sbPrint.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            sbPrint.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            sbPrint.AppendLine("))AS T_JISSEKI ")
            ' Because this is a LEFT JOIN, base rows without a T_JISSEKI match survive it, but the
            ' outer WHERE at the end removes them.
            sbPrint.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID) ")
            sbPrint.AppendLine("LEFT JOIN ")
            ' A missing state row leaves JUKYU_STATE_1 to JUKYU_STATE_12 null rather than dropping
            ' the certification.
            sbPrint.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            sbPrint.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sbPrint.AppendLine(") ")

            ' LAST_KINGAKU: for each certification, it takes the largest SETVALUE8 among the
            ' filtered application rows, finds the smallest T_SHINSEIINFO_BEF_KINGAKU serial above
            ' it, and returns that row's ALL_TOTAL. Example: the largest SETVALUE8 is 3 and the
            ' stored serials are 2, 4 and 6, so serial 4 is used. With no serial above 3,
            ' ALL_TOTAL is null and makeTable falls back.
            sbPrint.AppendLine("LEFT JOIN ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("bef.CERTIFICATION_ID, ")
            sbPrint.AppendLine("bef.ALL_TOTAL ")
            sbPrint.AppendLine("FROM ")
            sbPrint.AppendLine("T_SHINSEIINFO_BEF_KINGAKU as bef ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            sbPrint.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            sbPrint.AppendLine("FROM ")
            sbPrint.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sbPrint.AppendLine("MAX(T_SHINSEIINFO.SETVALUE8) AS SETVALUE8 ")
            sbPrint.AppendLine("FROM ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("T_SHINSEIINFO ")
            sbPrint.AppendLine("INNER JOIN ")
            sbPrint.AppendLine("T_STATE_MANAGE ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER =T_STATE_MANAGE.SERIAL_NUMBER ")
            sbPrint.AppendLine(") ")
            sbPrint.AppendLine("INNER JOIN ")
            ' This self-join keeps only application rows whose SETVALUE8 equals the SERIAL_NUMBER
            ' of another application row for the same certification.
            sbPrint.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("(T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND (T_SHINSEIINFO.SETVALUE8 = T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sbPrint.AppendLine("WHERE ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" + param(0).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + param(1).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + param(2).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + param(3).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                '一部のみの場合
                sbPrint.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" + param(4).ToString.Replace("'", "''") + "')")
            End If
            sbPrint.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            sbPrint.AppendLine(") ")
            sbPrint.AppendLine("GROUP BY ")
            sbPrint.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ) AS last_shinsei ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("(last_shinsei.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            ' The comparison is strictly greater, so a serial equal to SETVALUE8 is never chosen.
            sbPrint.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE8) ")
            sbPrint.AppendLine("GROUP BY ")
            sbPrint.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            sbPrint.AppendLine(") AS bef_min ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("(bef.CERTIFICATION_ID = bef_min.CERTIFICATION_ID) ")
            sbPrint.AppendLine("AND (bef.SERIAL_NUMBER = bef_min.SERIAL_NUMBER) ")
            sbPrint.AppendLine(") AS LAST_KINGAKU ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID = LAST_KINGAKU.CERTIFICATION_ID ")
            sbPrint.AppendLine(") ")

            ' YEAR_SYUNYU: the highest SERIAL_NUMBER of APPLY_KUBUN '04' application rows that
            ' have a T_JKSDAITYO_SYUNYU row with KASAN_KBN between '2' and '5'. It never applies
            ' param(4), even when bflg is True, and makeTable only checks whether it has a value.
            sbPrint.AppendLine("LEFT JOIN ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("SELECT ")
            sbPrint.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sbPrint.AppendLine("MAX(T_SHINSEIINFO.SERIAL_NUMBER) AS YEAR_SERIAL_NUMBER_MAX ")
            sbPrint.AppendLine("FROM ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("T_STATE_MANAGE  ")
            sbPrint.AppendLine("INNER JOIN  ")
            sbPrint.AppendLine("T_SHINSEIINFO  ")
            sbPrint.AppendLine("ON  ")
            sbPrint.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER ")
            sbPrint.AppendLine(") ")
            sbPrint.AppendLine("INNER JOIN  ")
            sbPrint.AppendLine("T_JKSDAITYO_SYUNYU  ")
            sbPrint.AppendLine("ON  ")
            sbPrint.AppendLine("(T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID)  ")
            sbPrint.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sbPrint.AppendLine("WHERE ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" + param(0).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + param(1).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + param(2).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + param(3).ToString.Replace("'", "''") + "') ")
            sbPrint.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sbPrint.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04')  ")
            sbPrint.AppendLine("AND  ")
            sbPrint.AppendLine("( ")
            sbPrint.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2')  ")
            sbPrint.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            sbPrint.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            sbPrint.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            sbPrint.AppendLine(") ")
            sbPrint.AppendLine(") ")
            sbPrint.AppendLine("GROUP BY ")
            sbPrint.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            sbPrint.AppendLine(") AS YEAR_SYUNYU ")
            sbPrint.AppendLine("ON ")
            sbPrint.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID = YEAR_SYUNYU.CERTIFICATION_ID ")

            sbPrint.AppendLine("WHERE ")
            sbPrint.AppendLine("( ")
            ' Keeps only certifications that matched T_JISSEKI, which makes the earlier LEFT JOIN
            ' act as an inner one.
            sbPrint.AppendLine("(T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            sbPrint.AppendLine(") ")

            ' Rows come out grouped by state serial number and then by certification, and
            ' makeTable keeps that order in the output table.
            sbPrint.AppendLine("ORDER BY ")
            sbPrint.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            sbPrint.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' The builder itself is returned, not a string.
        Return sbPrint

    End Function


End Class
