' Prepares one report: getReportSyu picks a template file from a school-type code, getPrintSQL
' builds the SELECT that gathers the report rows, and makeTable reshapes those rows into string
' columns. makeTable reads its columns by name, and those names are exactly the aliases
' getPrintSQL selects. The query result must be loaded into the DataSet under the name
' REPORT_TABLE before makeTable is called. Both methods read the shared clsDefine._intShoriNendo,
' once as the TARGET_YEAR filter and once as the era-year heading, so the two agree only while
' that value is unchanged between calls.
Imports System.Text
Public Class clsRpt390

    ''' <summary>
    ''' 帳票Value1に入る値
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared REPORT_TYPE As Integer = 1

    ''' <summary>
    ''' データテーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>
    ''' 対象帳票かテンプレート名を返します。
    ''' </summary>
    ''' <param name="ReportSyu">[OUT]レポートタイプ</param>
    ''' <param name="SelectedReport">[OUT]選択されたテンプレート名称</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        Try

            ' ReportSyu is set for every school code. REPORT_TYPE is a public shared field, not a
            ' constant, so the caller receives whatever value it holds at call time.
            ReportSyu = REPORT_TYPE

            ' Codes "01" and "04" share one template. Any code outside "01" to "04", including an
            ' empty string, matches no branch and leaves SelectedReport as the caller passed it.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki39.rdlx"

            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki39.rdlx"

            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki39.rdlx"

            End If

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' データセットに読み込んだレコードを表示用のデータテーブルに読み替えます。
    ''' </summary>
    ''' <param name="dsReport">[IN]レポート用データセット</param>
    ''' <returns>帳票用データテーブル</returns>
    ''' <remarks></remarks>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable

        Dim dtbOutput As New DataTable
        Dim WK_DECIDE_SUM As String
        Dim r As DataRow
        Dim iCount As Integer
        Dim iEndCount As Integer
        Dim iCnt As Integer

        Try

            '-- テーブル名
            dtbOutput.TableName = C_REPORT_TABLE

            '-- 帳票出力用のカラムを追加
            dtbOutput.Columns.Add("WORD01", GetType(System.String))
            ' Rows.Add fills columns by position, not by name, so the order of these Columns.Add
            ' calls must match the order of the values in both Rows.Add calls.
            dtbOutput.Columns.Add("SCHOOL_NAME", GetType(System.String))
            dtbOutput.Columns.Add("CERTIFICATION_ID", GetType(System.String))
            dtbOutput.Columns.Add("NAME", GetType(System.String))
            dtbOutput.Columns.Add("ALL_TOTAL", GetType(System.String))
            dtbOutput.Columns.Add("TARGET_STUDENT_CNT", GetType(System.String))
            dtbOutput.Columns.Add("APPLY_KINGAKU", GetType(System.String))
            dtbOutput.Columns.Add("KANENDO_DECIDE_KINGAKU", GetType(System.String))
            dtbOutput.Columns.Add("APPLY_KINGAKU_GOUKEI", GetType(System.String))
            dtbOutput.Columns.Add("KANENDO_BIKOU", GetType(System.String))

            ' Each source row yields one output row, and WORD01 gets the same era-year text in
            ' every row. If the DataSet has no REPORT_TABLE, the indexer gives Nothing and reading
            ' Rows throws. The last amount is KANENDO_DECIDE_KINGAKU plus APPLY_KINGAKU, each
            ' passed through convNullToZero before CDec, because the LEFT JOIN in getPrintSQL can
            ' leave the first DBNull.
            For Each r In dsReport.Tables(C_REPORT_TABLE).Rows

                '-- 合計額(文字列)
                WK_DECIDE_SUM = clsReportcommon.convReportDispZeroAmountComma(r.Item("DECIDE_SUM"), False)

                '-- 帳票出力用テーブルへデータセットをセット
                dtbOutput.Rows.Add( _
                                    clsWarekiCommon.str2YyWareki(CStr(clsDefine._intShoriNendo), clsWarekiCommon.enYearType.e03GanYaerDo), _
                                    r.Item("SCHOOL_NAME").ToString, _
                                    r.Item("CERTIFICATION_ID").ToString, _
                                    r.Item("NAME").ToString, _
                                    WK_DECIDE_SUM, _
                                    r.Item("TARGET_STUDENT_CNT").ToString & "人", _
                                    clsReportcommon.convReportDispAmount(r.Item("APPLY_KINGAKU"), True), _
                                    clsReportcommon.convReportDispAmount(r.Item("KANENDO_DECIDE_KINGAKU"), True), _
                                    clsReportcommon.convReportDispAmount(CDec(clsCommon.convNullToZero(r.Item("KANENDO_DECIDE_KINGAKU"))) + CDec(clsCommon.convNullToZero(r.Item("APPLY_KINGAKU"))), True) _
                                    , clsCommon.GetSplitMultiLineText(r.Item("KANENDO_BIKOU").ToString, 85, 114, True, "") _
                                    )
            Next

            '-- 帳票に出力する行数が60の倍数でなければ補正を行う。
            If dtbOutput.Rows.Count > 0 Then
                ' Pads with blank rows up to the next multiple of 60. For 75 rows, / yields the
                ' Double 1.25, Ceiling gives 2, and 120 - 75 adds 45 rows. For 30 rows the first
                ' branch adds 30. An exact multiple adds nothing, and an empty table is returned
                ' without padding.
                iCount = dtbOutput.Rows.Count
                If (iCount Mod 60 <> 0) Then
                    iEndCount = 0
                    If iCount < 60 Then
                        iEndCount = 60 - iCount
                    Else
                        iEndCount = CInt(Math.Ceiling(iCount / 60) * 60 - iCount)
                    End If

                    ' Each blank row supplies only five empty strings, so the remaining five
                    ' columns stay DBNull.
                    For iCnt = 1 To iEndCount
                        dtbOutput.Rows.Add( _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty, _
                                            String.Empty _
                                            )

                    Next
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return dtbOutput

    End Function

    ''' <summary>
    ''' 帳票出力SQL作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        ' param is read by position: items 0 to 3 filter TDFK_ID, SCHOOL_SYU, SCHOOL_ID and
        ' COURSE, and item 4 filters SERIAL_NUMBER only when bflg is True. Each item is embedded
        ' as a quoted literal with its single quotes doubled.
        Dim sbSQL As New StringBuilder

        Try

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            sbSQL.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")
            sbSQL.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU AS KANENDO_DECIDE_KINGAKU, ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU ")
            sbSQL.AppendLine("FROM ")
            ' These six parentheses are closed one by one at the ends of the first six INNER
            ' JOINs. The M_SCHOOL join and the LEFT JOIN sit outside them, so adding or removing a
            ' nested join needs a matching change here.
            sbSQL.AppendLine("((((((")
            sbSQL.AppendLine("T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_STATE_MANAGE ")
            sbSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KAKUTEIRECORD ")
            sbSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOUFUINFO ")
            sbSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO ")
            sbSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            sbSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES)) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            ' The LEFT JOIN keeps rows with no matching T_KANENDO_SIKYU_INFO row, leaving both
            ' KANENDO columns null. A match requires all six key columns to be equal.
            sbSQL.AppendLine("LEFT JOIN ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES) ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "')")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "')")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "')")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "')")
            ' The year comes from the shared processing year rather than from param.
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
            ' With bflg False the SERIAL_NUMBER condition is omitted, so every serial number
            ' matches and param(4) is never read.
            If (bflg = True) Then
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")
            End If
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='08') ")
            sbSQL.AppendLine(") ")
            ' This order becomes the row order of makeTable's output, and so decides which rows
            ' fall in each block of 60.
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex

        End Try

        Return sbSQL

    End Function

End Class
