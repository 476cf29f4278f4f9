' Builds the data for a notice of certification results and payment amounts, in three steps that
' share the table name REPORT_TABLE. getPrintSQL composes a query for one school and the
' processing year, either for all of its applications or for one serial number. makeTable reads
' the query's result from a DataSet table of that name and turns each record into a row of display
' strings. It then pads the output with blank rows up to a multiple of 60. getReportSyu chooses
' which layout file, by school type, renders those rows.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Extensibility.Document

Imports System.Text

''' <summary>
''' 
''' 帳票出力：認定結果及び支給額決定通知書
'''
''' </summary>
''' <remarks></remarks>
Public Class clsRpt440

    '----- 様式Iの種類を設定する定数 -----
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' Used both as the name of the input table makeTable reads from dsReport and as the name given
    ''' to the table it returns, so the caller must fill the query result under this name.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>
    ''' レポートの種類を取得する
    ''' </summary>
    ''' <param name="ReportSyu">レポートの種類(REFOUT)</param>
    ''' <param name="SelectedReport">レポート様式のファイル名(REFOUT)</param>
    ''' <param name="SchoolShu">学校種</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        Try

            ' ReportSyu is taken from the shared, writable REPORT_TYPE field, so it reflects any
            ' value another caller has assigned there, not always 1.
            ReportSyu = clsRpt440.REPORT_TYPE

            '(レポートの切り替え)区分
            If SchoolShu = "01" Or SchoolShu = "04" Then

                ' School types "01" and "04" share one layout. Any type other than "01" to "04"
                ' leaves SelectedReport exactly as the caller passed it in, because it is ByRef
                ' and no Else branch assigns it.
                SelectedReport = "KokusiYoshiki44.rdlx"

            ElseIf SchoolShu = "02" Then

                SelectedReport = "KenrituYoshiki44.rdlx"

            ElseIf SchoolShu = "03" Then

                SelectedReport = "ItirituYoshiki44.rdlx"

            End If

        Catch ex As Exception

            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' 帳票作成用のデータテーブルをリタ－ン
    ''' </summary>
    ''' <param name="dsReport">作成前のデータセット</param>
    ''' <returns>作成後のデータテーブル</returns>
    ''' <remarks></remarks>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable

        '作成後の帳票作成用データテーブル
        Dim dtReport As New DataTable
        '前処理が完了後の金額文字列
        Dim strDecide_Sum As String
        '1行のデータ
        Dim drRow As DataRow

        Dim intRowCount As Integer
        Dim intDummyAll As Integer                                         'ダミ－行の総数
        Dim k As Integer                                                   'ループカウンター用

        Try
            'データテーブル名を指定
            dtReport.TableName = C_REPORT_TABLE

            'データテーブルに列を作成する
            dtReport.Columns.Add("WORD01", GetType(String))
            ' The ten columns are filled by position in the Rows.Add call below, so their order
            ' here must match the order of values there.
            dtReport.Columns.Add("SCHOOL_NAME", GetType(String))
            dtReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            dtReport.Columns.Add("NAME", GetType(String))
            dtReport.Columns.Add("ALL_TOTAL", GetType(String))
            dtReport.Columns.Add("STUDENT_CNT", GetType(String))
            dtReport.Columns.Add("JISSEIKI_AMOUNT", GetType(String))
            dtReport.Columns.Add("KANENDO_DECIDE_KINGAKU", GetType(String))
            dtReport.Columns.Add("JISSEIKI_AMOUNT_GOUKEI", GetType(String))
            dtReport.Columns.Add("KANENDO_BIKOU", GetType(String))

            'データを作成する
            For Each drRow In dsReport.Tables(C_REPORT_TABLE).Rows

                'データセットから金額の列を取得する(前処理)
                strDecide_Sum = clsReportcommon.convReportDispZeroAmountComma(drRow("DECIDE_SUM"), False)


                ' WORD01 receives the processing year as a Japanese era year string, and
                ' STUDENT_CNT gets the counter suffix 人 appended. JISSEIKI_AMOUNT_GOUKEI is the
                ' sum of the prior-year decided amount and the actual amount, each null treated as
                ' zero. For example, KANENDO_DECIDE_KINGAKU 1000 and a null JISSEIKI_AMOUNT give
                ' 1000. Nulls are expected because the query left-joins the prior-year payment
                ' table. The remark text is split into lines with the limits 85 and 114.
                dtReport.Rows.Add( _
                     clsWarekiCommon.str2YyWareki(CStr(clsDefine._intShoriNendo), clsWarekiCommon.enYearType.e03GanYaerDo) _
                    , drRow("SCHOOL_NAME").ToString _
                    , drRow("CERTIFICATION_ID").ToString _
                    , drRow("NAME").ToString _
                    , strDecide_Sum _
                    , drRow("STUDENT_CNT").ToString & "人" _
                    , clsReportcommon.convReportDispAmount(drRow("JISSEIKI_AMOUNT"), True) _
                    , clsReportcommon.convReportDispAmount(drRow("KANENDO_DECIDE_KINGAKU"), True) _
                    , clsReportcommon.convReportDispAmount(CDec(clsCommon.convNullToZero(drRow("KANENDO_DECIDE_KINGAKU"))) + CDec(clsCommon.convNullToZero(drRow("JISSEIKI_AMOUNT"))), True) _
                    , clsCommon.GetSplitMultiLineText(drRow("KANENDO_BIKOU").ToString, 85, 114, True, "") _
                     )

            Next

            '2016/01/21 Add Start ------------------------------------------------------
            If dtReport.Rows.Count > 0 Then

                ' 行数が60行の倍数になるようにダミーデータを生成する

                intRowCount = dtReport.Rows.Count

                ' An exact multiple such as 60 or 120 rows needs no padding. An empty result also
                ' gets none, because the outer check skips it.
                If intRowCount Mod 60 <> 0 Then

                    intDummyAll = 0

                    '60の倍数になるようにDummy行も含めた行数を設定する
                    If intRowCount < 60 Then
                        ' For example, 25 data rows get 35 blank rows, filling one page of 60.
                        intDummyAll = 60 - intRowCount
                    Else
                        ' For example, 61 rows give Ceiling(61/60) = 2, so 2 × 60 − 61 = 59 blank
                        ' rows and 120 in total.
                        intDummyAll = CInt(60 * Math.Ceiling(intRowCount / 60) - intRowCount)
                    End If

                    For k = 1 To intDummyAll
                        ' Only five values are supplied. The first five columns get empty strings
                        ' and the remaining five keep their default values.
                        dtReport.Rows.Add( _
                             String.Empty _
                           , String.Empty _
                           , String.Empty _
                           , String.Empty _
                           , String.Empty _
                            )

                    Next

                End If

            End If
            '2016/01/21 Add End --------------------------------------------------------

        Catch ex As Exception

            Throw ex

        End Try

        'データテーブルをreturn
        Return dtReport

    End Function

    ''' <summary>
    ''' 新規SQL作成(T_KAKUTEI)
    ''' </summary>
    ''' <param name="param">抽出条件</param>
    ''' <param name="bflg">全件／個別</param>
    ''' <returns>SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        ' The SQL text is returned as a StringBuilder, so the caller must convert it to a string
        ' before running it.
        Dim sb As New StringBuilder

        Try
            sb.AppendLine("SELECT ")
            ' The nine selected column names are the ones makeTable reads from each row, so
            ' renaming one here requires the same change there.
            sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sb.AppendLine("T_JISSEKI.DECIDE_SUM, ")
            sb.AppendLine("T_JISSEKI.STUDENT_CNT, ")
            sb.AppendLine("T_JISSEKI.JISSEIKI_AMOUNT, ")
            sb.AppendLine("T_JISSEKI.KANENDO_DECIDE_KINGAKU, ")
            sb.AppendLine("T_JISSEKI.KANENDO_BIKOU ")
            sb.AppendLine("FROM ")
            sb.AppendLine("(")
            sb.AppendLine("T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            ' The derived table T_JISSEKI is left-joined to the base register. The outer WHERE
            ' then keeps only matched records, so the final rows are those found by the inner
            ' query.
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("(")
            sb.AppendLine("SELECT ")
            sb.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            sb.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            sb.AppendLine("T_JISSEIKIINFO.STUDENT_CNT, ")
            sb.AppendLine("T_JISSEIKIINFO.JISSEIKI_AMOUNT, ")
            sb.AppendLine("T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU AS KANENDO_DECIDE_KINGAKU, ")
            sb.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU ")
            sb.AppendLine("FROM ")
            ' The nested opening parentheses group each successive join pair. Every join added
            ' must close one of them, or the statement no longer parses.
            sb.AppendLine("((((")
            sb.AppendLine("T_STATE_MANAGE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO ")
            sb.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_KAKUTEIRECORD ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER))")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_JISSEIKIINFO ")
            sb.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            sb.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            sb.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            sb.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            sb.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            ' Only confirmation records whose APPLY_TIMES is '0' take part.
            sb.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_KOJINKOUFUINFO ")
            sb.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sb.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sb.AppendLine("INNER JOIN ")
            ' No column from this totals table is selected. Its inner join only drops records that
            ' lack a matching totals row for the same ID, year and application count.
            sb.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            sb.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sb.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            sb.AppendLine("LEFT JOIN ")
            ' Left join, so records with no prior-year payment row still appear, with null
            ' KANENDO_DECIDE_KINGAKU and KANENDO_BIKOU.
            sb.AppendLine("T_KANENDO_SIKYU_INFO ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sb.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sb.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sb.AppendLine("AND (T_KANENDO_SIKYU_INFO.APPLY_TIMES = 0) ")
            sb.AppendLine("WHERE ")
            ' param must hold the prefecture, school type, school ID and course at indexes 0 to 3.
            ' Single quotes are doubled so each value stays inside its string literal. The opening
            ' parenthesis of this condition is closed on the ") )" line below, together with the
            ' derived table's parenthesis.
            sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "')")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "')")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "')")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "')")
            ' The year comes from the shared processing year, not from param.
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(clsDefine._intShoriNendo) & "')")

            ' When bflg is True, param(4) must also exist and narrows the result to one serial
            ' number. Otherwise every serial number for the school and year is returned.
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString().Replace("'", "''") & "')")
            End If

            ' Only applications of kind '10' are included.
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            sb.AppendLine(")) AS T_JISSEKI ")
            sb.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("((")
            sb.AppendLine("(T_JISSEKI.CERTIFICATION_ID IS NOT NULL)")
            sb.AppendLine(")) ")
            sb.AppendLine("ORDER BY ")
            ' Rows come back grouped by serial number and, within it, by certification ID.
            ' makeTable keeps this order when it builds the report rows.
            sb.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception

            Throw ex

        End Try

        Return sb

    End Function

End Class
