' Chooses a report layout from a school-type code, builds the SQL that fetches approved
' applications for one school, and reshapes the query result into the flat table the layout binds
' to. getPrintSQL_Kyotu returns the SELECT text, and the caller runs it. makeTable then expects
' the result in dsReport under the name REPORT_TABLE, reads its columns by name, and returns a new
' table of the same name with formatted era dates and joined name strings. makeTable loads
' settings for clsReportcommon.SelectedReport, so that must already name the layout before it is
' called.
Imports System.Text

Public Class clsRpt280
    ''' <summary>
    ''' Names both the input table looked up in dsReport and the output table makeTable returns.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"
    ''' <summary>
    ''' Public and mutable, so any code can change the value getReportSyu hands back.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1
    ''' <summary> 
    ''' レポート様式名の取得
    ''' </summary> 
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki28.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki28.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki28.rdlx"
            Else
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Columns are added in the exact order of the values in the Rows.Add call below, because that
    ''' call fills them by position (25 columns, 25 values); inserting or moving a column means
    ''' moving its value too. SchoolShu is not read.
    ''' </summary>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        Dim dtReport As New DataTable
        Try
            dtReport.TableName = C_REPORT_TABLE
            dtReport.Columns.Add("WORD01", GetType(String))
            dtReport.Columns.Add("WORD02", GetType(String))
            dtReport.Columns.Add("WORD03", GetType(String))
            dtReport.Columns.Add("SETVALUE10", GetType(String))
            dtReport.Columns.Add("SETVALUE9", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            dtReport.Columns.Add("SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("NAME", GetType(String))
            dtReport.Columns.Add("SETTISYA_NAME", GetType(String))
            dtReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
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
            dtReport.Columns.Add("SUPPLY_FROM_TO", GetType(String))
            dtReport.Columns.Add("SUPPLY_STOP", GetType(String))
            dtReport.Columns.Add("RESTART", GetType(String))

            Dim strwk As String = Nothing
            Dim strwk2 As String = Nothing
            Dim strwk3 As String = Nothing
            Dim strwk4 As String = Nothing

            ' The three WORD texts are read once from the layout's settings and repeated on every
            ' output row.
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)

            strwk = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            strwk2 = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "")
            strwk3 = clsReportcommon.GetIniWord("WORD03", "", "", "", "", "")

            ' If dsReport has no table named REPORT_TABLE, Tables returns Nothing and this loop
            ' throws.
            For Each dr As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                ' Both SETVALUE and SETVALUE2 must be non-empty to print a range; if either is
                ' blank, e.g. only a start date, the column shows "-".
                If dr.Item("SETVALUE").ToString <> "" And dr.Item("SETVALUE2").ToString <> "" Then
                    ' CDate throws on text it cannot parse as a date, so a bad value fails the
                    ' whole table rather than one row.
                    strwk4 = clsWarekiCommon.str2Wareki(CDate(dr.Item("SETVALUE").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) +
                        "　～　" + clsWarekiCommon.str2Wareki(CDate(dr.Item("SETVALUE2").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False)
                Else
                    strwk4 = "-"
                End If


                ' SETVALUE9, SETVALUE3 and START_YM are converted with no blank check, so every
                ' row must carry a parseable date in each; CODE_NAME drops its first character,
                ' and an empty CODE_NAME makes Substring(1) throw.
                dtReport.Rows.Add(strwk,
                                  strwk2,
                                  strwk3,
                                  dr.Item("SETVALUE10").ToString(),
                                  clsWarekiCommon.str2Wareki(CDate(dr.Item("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False),
                                  dr.Item("SCHOOL_NAME").ToString + "　" + dr.Item("NAME").ToString + " 殿",
                                  dr.Item("SCHOOL_NAME").ToString(),
                                  dr.Item("NAME").ToString(),
                                  dr.Item("SETTISYA_NAME").ToString(),
                                  dr.Item("DAIHYO_YAKU").ToString + "　" + dr.Item("DAIHYO_NAME").ToString,
                                  dr.Item("CERTIFICATION_ID").ToString(),
                                  dr.Item("CODE_NAME").ToString().Substring(1),
                                  dr.Item("TDFK_NAME").ToString(),
                                  dr.Item("SHIRITSU_TANTO_NAME").ToString(),
                                  dr.Item("SHIRITSU_TEL_NO").ToString(),
                                  dr.Item("CHIJI").ToString(),
                                  dr.Item("CHIJI_NAME").ToString(),
                                  dr.Item("TDFK_NAME").ToString + "立" + dr.Item("SCHOOL_NAME").ToString(),
                                  dr.Item("YAKUSYOKU").ToString + "　" + dr.Item("DAIHYOSYA").ToString,
                                  dr.Item("KYOUIKU_IINKAI_NAME").ToString(),
                                  dr.Item("KOURITSU_TANTO_NAME").ToString(),
                                  dr.Item("KOURITSU_TEL_NO").ToString(),
                                  strwk4,
                                  clsWarekiCommon.str2Wareki(CDate(dr.Item("SETVALUE3").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False),
                                  clsWarekiCommon.str2Wareki(CDate(dr.Item("START_YM").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False)
                                  )
            Next


        Catch ex As Exception
            Throw ex
        End Try
        ' The new table is returned only; dsReport is left holding the original query result.
        Return dtReport
    End Function

    ''' <summary>
    ''' param(0) to param(3) are TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE, and param(4) the serial
    ''' number, read only when bflg is True. Returns the builder, not a string.
    ''' </summary>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, bflg As Boolean) As StringBuilder

        Dim strSQL As New StringBuilder

        Try
            '--------------------------------------------------------
            ' SQL 作成
            '--------------------------------------------------------

            strSQL.AppendLine("SELECT ")
            ' The selected names must match the columns makeTable reads by name.
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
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
            ' M_CODE_1 and M_CODE_2 both yield a column named CODE_NAME, so the result holds two
            ' columns with the same name.
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE2, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE3, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            strSQL.AppendLine("FROM ")
            ' Six opening parentheses nest the joins: each join except the last closes one, which
            ' keeps the chained INNER JOINs grouped.
            strSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            ' M_SCHOOL is matched on course, school type and school ID together, so a base row
            ' with no matching school drops out.
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
            ' Category '0005' decodes the course, and category '0007' below decodes the school
            ' type.
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")

            strSQL.AppendLine("WHERE ")
            ' Single quotes in each key are doubled before the key is placed in a quoted literal;
            ' the WHERE group opened here stays open until the closing parenthesis after the
            ' status test.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString().Replace("'", "''") & "') ")
            ' The processing year is inserted without quote escaping and compared as quoted text.
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg False the query returns every serial number for the school, course and
            ' year; with True it narrows to param(4).
            If bflg Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString().Replace("'", "''") & "')")
            End If
            ' Only rows with APPLY_KUBUN '03' and STATUS '2' are printed.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            ' Rows come back sorted by serial number and then certification ID, and makeTable
            ' keeps that order.
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        Return strSQL
    End Function
End Class
