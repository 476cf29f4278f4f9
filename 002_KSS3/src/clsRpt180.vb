Option Strict Off
Imports System

''' <summary>
''' Shared members that prepare one report. getReportSyu picks the layout file from the school type,
''' getPrintSQL_Kyotu builds the query text, and makeTable reshapes the query's rows into the flat
''' string table the layout prints. makeTable reads those rows from a table named REPORT_TABLE in
''' the given DataSet. It loads its ini words for clsReportcommon.SelectedReport, not for the value
''' getReportSyu returns, so that shared value must already name the right layout. REPORT_TYPE is a
''' public shared field, so a change made anywhere affects every later call.
''' </summary>
Public Class clsRpt180
    ''' <summary>出力されるデータテーブル名</summary>
    Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>データ保持つモード</summary>
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' レポート種類の取得
    ''' </summary>
    ''' <param name="ReportSyu">レポート種類</param>
    ''' <param name="SelectedReport">レポート帳票</param>
    ''' <param name="SchoolShu">学校種別</param>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        Try
            ' The mode returned is always the shared REPORT_TYPE, whatever the school type.
            ReportSyu = REPORT_TYPE

            ' "01" and "04" share the national layout. Any other code leaves SelectedReport as the
            ' caller passed it.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Code 04 gets the same file as 01 here, but makeTable treats only 01 specially
                ' for WORD06. A 04 report therefore builds WORD06 from row data, as 02 and 03 do.
                SelectedReport = "KokusiYoshiki18.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki18.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki18.rdlx"
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 帳票出力用テーブルの設定
    ''' </summary>
    ''' <param name="dsReport">出力データテーブル</param>
    ''' <param name="SchoolShu">学校種別</param>
    ''' <returns>印刷データ</returns>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' A new table is built each time. dsReport is only read here.
        Dim dtPrint As DataTable = New DataTable

        Try
            ' The output table takes the same name as the input table that makeTable reads,
            ' REPORT_TABLE.
            dtPrint.TableName = C_REPORT_TABLE

            'データモードぶんカラム追加
            dtPrint.Columns.Add("WORD01", GetType(String))
            ' Rows.Add below fills columns by position. The order of these Add calls must match
            ' the order of values there, and a column inserted here without its matching value
            ' shifts every later field.
            dtPrint.Columns.Add("WORD02", GetType(String))
            dtPrint.Columns.Add("WORD03", GetType(String))
            dtPrint.Columns.Add("WORD04", GetType(String))
            dtPrint.Columns.Add("WORD05", GetType(String))
            dtPrint.Columns.Add("WORD06", GetType(String))
            ' SETVALUE9, SASHITOME_START_DT and SASHITOME_END_DT are String columns because they
            ' hold text already formatted by str2Wareki, not date values.
            dtPrint.Columns.Add("SETVALUE10", GetType(String))
            dtPrint.Columns.Add("SETVALUE9", GetType(String))
            dtPrint.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            dtPrint.Columns.Add("SCHOOL_NAME", GetType(String))
            dtPrint.Columns.Add("NAME", GetType(String))
            dtPrint.Columns.Add("SETTISYA_NAME", GetType(String))
            dtPrint.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            dtPrint.Columns.Add("CERTIFICATION_ID", GetType(String))
            dtPrint.Columns.Add("CODE_NAME", GetType(String))
            dtPrint.Columns.Add("TDFK_NAME", GetType(String))
            dtPrint.Columns.Add("SASHITOME_START_DT", GetType(String))
            dtPrint.Columns.Add("SASHITOME_END_DT", GetType(String))
            dtPrint.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
            dtPrint.Columns.Add("SHIRITSU_TEL_NO", GetType(String))
            dtPrint.Columns.Add("CHIJI", GetType(String))
            dtPrint.Columns.Add("CHIJI_NAME", GetType(String))
            dtPrint.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            dtPrint.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            dtPrint.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            dtPrint.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
            dtPrint.Columns.Add("KOURITSU_TEL_NO", GetType(String))
            ' SYOUCHOU_NAME receives three M_SETTEI fields run together with no separator, not
            ' just the single column of that name.
            dtPrint.Columns.Add("SYOUCHOU_NAME", GetType(String))
            dtPrint.Columns.Add("SHOUCHOU_TEL_NO", GetType(String))

            ' WORD01 to WORD06 are computed once before the loop and copied into every output row.
            Dim WORD01 As String = Nothing
            Dim WORD02 As String = Nothing
            Dim WORD03 As String = Nothing
            Dim WORD04 As String = Nothing
            Dim WORD05 As String = Nothing
            Dim WORD06 As String = Nothing

            'ini設定
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)

            'iniByte順データ取得
            WORD01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            ' Only the key varies in these calls, and the five extra arguments are empty. The
            ' WORD06 call below differs because it passes three values from the first input row.
            WORD02 = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "")
            WORD03 = clsReportcommon.GetIniWord("WORD03", "", "", "", "", "")
            WORD04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")
            ' After WORD05 is read, WORD06 is chosen. Type 01 reads ini key WORD07, and other
            ' types build it from the first input row, so for them an input table with no rows
            ' throws on Rows(0) before the loop.
            WORD05 = clsReportcommon.GetIniWord("WORD05", "", "", "", "", "")

            '学種により分岐
            If (SchoolShu = "01") Then
                'WORD06はiniから取得
                WORD06 = clsReportcommon.GetIniWord("WORD07", "", "", "", "", "")
            Else
                'WORD06は編集
                WORD06 = clsReportcommon.GetIniWord("WORD06", dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TDFK_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString, dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString, "", "")
            End If

            ''データテーブルに値をセット
            For Each r As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                dtPrint.Rows.Add(WORD01, WORD02, WORD03, WORD04, WORD05, WORD06, _
                                 r("SETVALUE10").ToString, clsWarekiCommon.str2Wareki(CDate(r("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False), _
                                 r("SCHOOL_NAME").ToString + "　" + r("NAME").ToString + " 殿", r("SCHOOL_NAME").ToString, _
                                 r("NAME").ToString, r("SETTISYA_NAME").ToString, r("DAIHYO_YAKU").ToString + "　" + r("DAIHYO_NAME").ToString, r("CERTIFICATION_ID").ToString, _
                                 r("CODE_NAME").ToString.Substring(1), _
                                 r("TDFK_NAME").ToString, clsWarekiCommon.str2Wareki(CDate(r("SASHITOME_START_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False), clsWarekiCommon.str2Wareki(CDate(r("SASHITOME_END_DT").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False), _
                                 r("SHIRITSU_TANTO_NAME").ToString, r("SHIRITSU_TEL_NO").ToString, _
                                 r("CHIJI").ToString, r("CHIJI_NAME").ToString, r("TDFK_NAME").ToString + "立" + r("SCHOOL_NAME").ToString, r("YAKUSYOKU").ToString + "　" + r("DAIHYOSYA").ToString, _
                                r("KYOUIKU_IINKAI_NAME").ToString, r("KOURITSU_TANTO_NAME").ToString, r("KOURITSU_TEL_NO").ToString, r("SYOUCHOU_NAME").ToString + r("SHOUCHOU_KYOKU_NAME").ToString + r("SHOUCHOU_BUMON_NAME").ToString, r("SHOUCHOU_TEL_NO").ToString)
            Next
        Catch ex As Exception
            ' The build ends here on any of these failures: a value CDate cannot parse, an empty
            ' CODE_NAME (Substring(1) on an empty string throws), or a missing input column. The
            ' partly filled dtPrint is never returned.
            Throw ex
        End Try

        ' With school type 01 and an empty input table, the result has all its columns and no
        ' rows.
        Return dtPrint
    End Function

    ''' <summary>
    ''' 共通印刷SQL
    ''' </summary>
    ''' <param name="param">KEY</param>
    ''' <param name="bflg">個別モードフラグ (True:個別モード)</param>
    ''' <returns>SQL</returns>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' The query text is only built and returned, and running it is left to the caller.
        Dim sql As New System.Text.StringBuilder

        Try
            ' The selected column names are the field names makeTable reads from each input row,
            ' so renaming one here needs the same change there.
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
            sql.AppendLine("(((((((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            ' School, founder and prefecture rows are required by inner joins. A student whose
            ' school has no M_SCHOOL match on course, type and ID drops out of the report.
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
            ' M_CODE is joined twice under different aliases. Category '0005' rows are matched on
            ' COURSE and '0007' rows on SCHOOL_SYU, and a missing code row drops the student. Both
            ' aliases select a column named CODE_NAME.
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            sql.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")
            ' The comma joins M_SETTEI to every row without a condition, so each extra M_SETTEI
            ' row repeats every student row.
            sql.AppendLine(",MASTERDB.M_SETTEI AS M_SETTEI) ")
            ' The subquery filters on status and kind before the join. A non-null TBL1 row
            ' therefore means that a matching approved kind "01" application exists.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sql.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            sql.AppendLine(") AS TBL1 ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            ' The closing parenthesis ends the bracket nesting opened after FROM. Each join is
            ' wrapped in its own level, so adding or removing a join means changing both ends.
            sql.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER)) ")
            ' Prefecture, school type, school, course and year are tested on T_STATE_MANAGE, the
            ' row that T_SHINSEIINFO reaches through SCHOOL_SERIAL_NUMBER.
            sql.AppendLine("WHERE ")
            ' The parameter order is fixed: 0 prefecture, 1 school type, 2 school, 3 course, and 4
            ' serial number only in individual mode. Single quotes are doubled so that a value
            ' stays inside its literal.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString.Replace("'", "''") _
                        & "') ")
            ' For example, a value ab'c is written into the text as 'ab''c'.
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString.Replace("'", "''") _
                        & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString.Replace("'", "''") _
                        & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString.Replace("'", "''") _
                        & "') ")
            ' The year comes from the shared clsDefine._intShoriNendo rather than from param, and
            ' it is inserted without quote doubling.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo _
                        & "') ")
            ' In individual mode, param must hold a fifth item, or Item(4) throws.
            If bflg = True Then
                ' AppendLine ends each piece with a line break, so the missing trailing space here
                ' does not join this condition to the next AND.
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4).ToString.Replace("'", "''") _
                            & "')")
            End If
            ' Only approved (status "2") kind "04" applications with KASAN_KBN "99" are printed.
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            sql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='99') ")
            ' This keeps only certificates with no row in TBL1. A certificate that also has an
            ' approved kind "01" application for the same school serial number is left out.
            sql.AppendLine(" AND ((TBL1.APPLY_KUBUN) IS NULL) ")
            ' This closes the outer parenthesis opened at the start of the WHERE clause, which
            ' wraps all the conditions.
            sql.AppendLine(") ")
            ' Rows come back grouped by school serial number and then by certificate, and this is
            ' the order in which they print.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            ' The statement ends with a semicolon, so anything appended to the returned builder
            ' lands after it.
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            ' The param reads are what can fail here. Fewer than four items, or fewer than five in
            ' individual mode, makes Item throw, and a Nothing item makes ToString throw.
            Throw ex
        End Try

        Return sql
    End Function

End Class
