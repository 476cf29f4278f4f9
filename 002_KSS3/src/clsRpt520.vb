' Turns one school's yearly figures into a printable report. getReportSyu picks the report type
' and a layout file based on the school type code. getPrintSQL builds, without running it, a query
' filtered by the caller's parameter list and the shared processing year. The caller must run that
' query and store the result in dsReport under the REPORT_TABLE name. makeTable then converts
' those rows into a new formatted string table of the same name, padded with blank rows to a
' multiple of 60.
Imports Common
Imports KSS3.clsQueryDB3

Public Class clsRpt520


    ''' <summary>
    ''' makeTable reads its input table under this name and gives its output table the same name, so
    ''' the query result must be stored in the DataSet under exactly this key.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>
    ''' A public mutable shared field; getReportSyu copies its current value, so any change here
    ''' affects every later call.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' レポート情報の取得
    ''' </summary>
    ''' <param name="ReportSyu"></param>
    ''' <param name="SelectedReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE

            ' School types "01" and "04" share one layout. For any other code, SelectedReport is
            ' left unassigned, so the caller keeps whatever value it passed in by reference.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki52.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki52.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki52.rdlx"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' データセットの作成
    ''' </summary>
    ''' <param name="dsReport"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' データテーブルオブジェクトを生成
        Dim tblReport As New DataTable
        Try
            ' データテーブル名をセット
            tblReport.TableName = C_REPORT_TABLE

            ' 必要なカラムを準備
            tblReport.Columns.Add("WORD01", GetType(String))
            tblReport.Columns.Add("SCHOOL_NAME", GetType(String))
            tblReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            tblReport.Columns.Add("NAME", GetType(String))
            tblReport.Columns.Add("ALL_TOTAL", GetType(String))
            tblReport.Columns.Add("STUDENT_CNT", GetType(String))
            tblReport.Columns.Add("JISSEIKI_AMOUNT", GetType(String))
            tblReport.Columns.Add("KANENDO_DECIDE_KINGAKU", GetType(String))
            tblReport.Columns.Add("JISSEIKI_AMOUNT_GOUKEI", GetType(String))
            tblReport.Columns.Add("KANENDO_BIKOU", GetType(String))

            Dim ALL_TOTAL As String

            ' データセットの内容をデータテーブルに追加する
            For Each row As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                ' DECIDE_SUM is formatted with the zero-aware comma formatter, while the other
                ' amount columns below use convReportDispAmount.
                ALL_TOTAL = clsReportcommon.convReportDispZeroAmountComma(row("DECIDE_SUM"), False)

                ' Values are added by position, so their order must match the column order
                ' declared above. The first column is the processing year rendered as a Japanese
                ' era year, identical on every row. The combined column treats nulls as zero
                ' before adding, so 1000 plus a null gives 1000.
                tblReport.Rows.Add( _
                    clsWarekiCommon.str2YyWareki(CStr(clsDefine._intShoriNendo), clsWarekiCommon.enYearType.e03GanYaerDo), _
                    row("SCHOOL_NAME").ToString, _
                    row("CERTIFICATION_ID").ToString, _
                    row("NAME").ToString, _
                    ALL_TOTAL, _
                    row("STUDENT_CNT").ToString & "人", _
                    clsReportcommon.convReportDispAmount(row("JISSEIKI_AMOUNT"), True), _
                    clsReportcommon.convReportDispAmount(row("KANENDO_DECIDE_KINGAKU"), True), _
                    clsReportcommon.convReportDispAmount(CDec(clsCommon.convNullToZero(row("KANENDO_DECIDE_KINGAKU"))) + CDec(clsCommon.convNullToZero(row("JISSEIKI_AMOUNT"))), True), _
                    clsCommon.GetSplitMultiLineText(row("KANENDO_BIKOU").ToString, 85, 114, True, "") _
                    )
            Next

            ' Pads the table to whole blocks of 60 rows. For example, 45 rows gets 15 blanks, and
            ' 130 rows gets 60*3-130 = 50 blanks. Exactly 60 or 120 rows gets none, and an empty
            ' result stays empty.
            If tblReport.Rows.Count > 0 Then
                Dim DataCnt As Integer = tblReport.Rows.Count
                Dim AddCnt As Integer

                If DataCnt Mod 60 <> 0 Then
                    AddCnt = 0
                    If DataCnt < 60 Then
                        AddCnt = 60 - DataCnt
                    Else
                        ' The ceiling formula would also give the right answer below 60; the
                        ' separate branch just computes the same count directly.
                        AddCnt = CInt((60 * (Math.Ceiling(DataCnt / 60))) - DataCnt)
                    End If


                    For I As Integer = 1 To AddCnt
                        ' Only the first five columns get empty strings. The remaining five are
                        ' left at the column default, DBNull, rather than an empty string.
                        tblReport.Rows.Add(String.Empty, _
                                        String.Empty, _
                                        String.Empty, _
                                        String.Empty, _
                                        String.Empty)
                    Next
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return tblReport
    End Function

    ''' <summary>
    ''' 印刷用SQLの作成
    ''' </summary>
    ''' <returns>SQLコマンド</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' Requires param to hold at least four items, or five when bflg is True. Each value is
        ' embedded as a quoted literal with single quotes doubled.
        Dim sql As New System.Text.StringBuilder()
        Try

            sql.AppendLine("SELECT ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JISSEKI.DECIDE_SUM, ")
            sql.AppendLine("T_JISSEKI.STUDENT_CNT, ")
            sql.AppendLine("T_JISSEKI.JISSEIKI_AMOUNT, ")
            sql.AppendLine("T_JISSEKI.KANENDO_DECIDE_KINGAKU, ")
            sql.AppendLine("T_JISSEKI.KANENDO_BIKOU ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(")
            sql.AppendLine("T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            ' M_SCHOOL is read through the MASTERDB prefix rather than from the same database as
            ' the T_ tables.
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(")
            ' The T_JISSEKI subquery links each state record to its applications, confirmed
            ' records, results, and individual grant rows for the same target year.
            ' T_KOJINKOUFUGOKEIINFO contributes no columns; its inner join only drops rows that
            ' have no matching total entry.
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            sql.AppendLine("T_JISSEIKIINFO.STUDENT_CNT, ")
            sql.AppendLine("T_JISSEIKIINFO.JISSEIKI_AMOUNT, ")
            sql.AppendLine("T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU AS KANENDO_DECIDE_KINGAKU, ")
            sql.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU ")
            sql.AppendLine("FROM ")
            ' Each join pair is wrapped in its own parenthesis level, so adding another join needs
            ' another opening parenthesis here and a matching close after its ON clause.
            sql.AppendLine("((((")
            sql.AppendLine("T_STATE_MANAGE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER))")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_JISSEIKIINFO ")
            sql.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            sql.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            ' Only confirmed records with APPLY_TIMES '0' take part. This also limits which
            ' individual grant rows match, because their APPLY_TIMES is joined to the record's
            ' SERIAL_NUMBER.
            sql.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            sql.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            ' A left join, so schools with no matching row still appear, with null KANENDO
            ' columns. makeTable turns those nulls into zero when computing the combined total.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("T_KANENDO_SIKYU_INFO ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sql.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sql.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = 0) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "')")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "')")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "')")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "')")
            ' Uses the same shared processing year that makeTable prints as the era label, so the
            ' heading and the data year stay consistent.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")
            ' When bflg is True, results are narrowed to a single state serial number. When it is
            ' False, every serial number for the school, course and year is returned.
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            ' Only applications with APPLY_KUBUN '10' are counted.
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            ' Closes both the WHERE clause and the subquery's opening parenthesis before aliasing
            ' it.
            sql.AppendLine(")) AS T_JISSEKI ")
            sql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((")
            ' Combined with the LEFT JOIN above, this null test keeps only ledger rows that found
            ' a subquery match.
            sql.AppendLine("(T_JISSEKI.CERTIFICATION_ID IS NOT NULL)")
            sql.AppendLine(")) ")
            ' Sets the row order that makeTable keeps. This order therefore decides which rows
            ' fall into each 60-row block.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")


        Catch ex As Exception
            Throw ex
        End Try

        ' Returns the builder rather than a string, so callers can still append to the query
        ' before running it.
        Return sql
    End Function
End Class
