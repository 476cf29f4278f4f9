' Builds a list report for a school. Two SQL builders produce a header query and a detail query
' that share the same school, year, status and optional month filters. getReportSyu picks the
' layout file from the school type code. createHeader fills the page header from the first header
' row. editRecord turns the detail rows into display rows in a new REPORT_TABLE_CNV table and
' stores the count and amount totals on that table's first row, and createfooter prints those
' totals. The header and footer steps write to the shared report in clsReportcommon.srReport, so
' that report must be loaded first, and createfooter depends on editRecord having run on the same
' DataSet.
Imports System.Text

Public Class clsRpt270
    ''' <summary>
    ''' This is the display table that editRecord adds to the caller's DataSet and createfooter
    ''' reads back; table names in a DataSet must be unique, so it can be added only once per
    ''' DataSet.
    ''' </summary>
    Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' The field is public and shared, so any code can change the value that getReportSyu hands
    ''' back; it starts at 0.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the report kind and layout file through ByRef parameters. School type codes 01 and
    ''' 04 share one layout, and 02 and 03 each have their own; any other code leaves SelectedReport
    ''' as the caller passed it.
    ''' </summary>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, SchoolShu As String)

        Try

            ReportSyu = REPORT_TYPE

            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki27.rpx"

            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki27.rpx"

            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki27.rpx"

            End If
        Catch ex As Exception
            Throw ex

        End Try


    End Sub


    ''' <summary>
    ''' レポートタイトルにヘッダー情報を設定
    '''   (レポート作成時に実行：１度のみ)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(dsReportHeader As DataSet)

        Try

            Dim aryHedder As New ArrayList

            ' All four values come from row 0 of HEADER_TABLE, so an empty header result throws
            ' here.
            aryHedder.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString())
            aryHedder.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString())
            ' The header query selects CODE_NAME twice, once for the school type and once for the
            ' course; the second arrives as CODE_NAME1, the name a data adapter gives a repeated
            ' column. Substring(1) drops the first character, so a one-character value becomes
            ' empty and an empty value throws.
            aryHedder.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1))
            ' START_YM goes through CDate, so it must parse as a date in the current culture
            ' before str2Wareki formats it as a Japanese era year and month.
            aryHedder.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' Both the prefectural and the municipal school type names are shown as 公立.
            If aryHedder(0).ToString = "都道府県立" Or aryHedder(0).ToString = "市町村立" Then
                aryHedder(0) = "公立"
            End If


            ' TextBox1 to TextBox4 of PageHeader receive the four values in list order; a control
            ' name missing from the loaded layout gives Nothing and an exception on .Text.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = aryHedder(0).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = aryHedder(1).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = aryHedder(2).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = aryHedder(3).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Copies each REPORT_TABLE row into REPORT_TABLE_CNV with its amounts formatted for display,
    ''' the KASAN category name for the start month and the income period, while summing the three
    ''' plan amounts. The row count and the totals are stored only on row 0.
    ''' </summary>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        Dim intSouRecord As Integer 'レコード総件数
        Dim intBaseTotal As Integer '計画貸与合計
        Dim intAddTotal As Integer '計画加算合計
        Dim intPayTotal As Integer '計画支払額
        Try

            intSouRecord = dsReport.Tables("REPORT_TABLE").Rows.Count

            intBaseTotal = 0
            intAddTotal = 0
            intPayTotal = 0

            ' Tables.Add throws if the DataSet already holds a table with this name, so editRecord
            ' runs once per DataSet.
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            ' Each Columns.Add sits inside an If with an empty body, so only the column creation
            ' has an effect; the display columns are strings.
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(String))) Then
            End If


            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String))) Then
            End If

            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(String))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String))) Then
            End If

            ' The four Integer columns are filled only on row 0, after the loop.
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(Integer))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(Integer))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(Integer))) Then
            End If
            If IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(Integer))) Then
            End If

            Dim RowCnt As Integer = 0
            Dim datStart As DateTime
            With dsReport.Tables(C_REPORT_TABLE)

                ' Rows.Add() on the initially empty table appends at index RowCnt, so RowCnt
                ' always names the row just added.
                For Each dsrRow As DataRow In dsReport.Tables("REPORT_TABLE").Rows

                    .Rows.Add()

                    .Rows(RowCnt).Item("CERTIFICATION_ID") = dsrRow.Item("CERTIFICATION_ID").ToString
                    .Rows(RowCnt).Item("NAME") = dsrRow.Item("NAME").ToString

                    ' The raw amounts stay in the source row for the totals, and the new row
                    ' receives the strings from convReportDispAmount.
                    .Rows(RowCnt).Item("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dsrRow.Item("PLAN_BASE_AMOUNT"), True)
                    .Rows(RowCnt).Item("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dsrRow.Item("PLAN_ADD_AMOUNT"), True)
                    .Rows(RowCnt).Item("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dsrRow.Item("PLAN_PAY_AMOUNT"), True)

                    .Rows(RowCnt).Item("BIKOU") = dsrRow.Item("BIKOU").ToString

                    ' The start date comes from the shared header DataSet in clsReportcommon, not
                    ' from this row, so every row gets the same datStart and income period; the
                    ' header data must already be loaded.
                    datStart = clsCommon.funcStartKikan(CDate(clsReportcommon.dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString))
                    ' The value from funcGetMonth is appended to KASAN_KBN_ to choose one of the
                    ' twelve columns that getPrintSQL selects; for example, a value of 4 reads
                    ' KASAN_KBN_4. With no joined KASAN row the value is DBNull, which ToString
                    ' turns into an empty string.
                    .Rows(RowCnt).Item("KASAN_KBN_NAME") = clsCommon.ConvSyotokuGendoName(dsrRow.Item("KASAN_KBN_" & clsReportcommon.funcGetMonth(datStart)).ToString, clsDefine._strSchoolShu, clsDefine._strSchoolCource)
                    .Rows(RowCnt).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(datStart)

                    ' Each raw amount is passed with its running total to calcTotalData; the
                    ' totals written below depend on that call adding into the variable passed.
                    clsReportcommon.calcTotalData(dsrRow.Item("PLAN_BASE_AMOUNT"), intBaseTotal)

                    clsReportcommon.calcTotalData(dsrRow.Item("PLAN_ADD_AMOUNT"), intAddTotal)

                    clsReportcommon.calcTotalData(dsrRow.Item("PLAN_PAY_AMOUNT"), intPayTotal)


                    RowCnt += 1

                Next

                ' With no source rows, no row exists here, so Rows(0) throws and the exception is
                ' rethrown; an empty result must be handled before this call.
                .Rows(0).Item("TOTAL") = intSouRecord
                .Rows(0).Item("BASETOTAL") = intBaseTotal
                .Rows(0).Item("ADDTOTAL") = intAddTotal

                .Rows(0).Item("PAYTOTAL") = intPayTotal

            End With

        Catch ex As Exception
            Throw ex

        End Try

    End Sub


    ''' <summary>
    ''' Copies the totals that editRecord left on row 0 of REPORT_TABLE_CNV into the report footer.
    ''' The count gets the suffix 名 (12 shows as 12名), and the three sums are formatted like the
    ''' detail amounts.
    ''' </summary>
    Public Shared Sub createfooter(ByRef dsReport As DataSet)

        Try

            With dsReport.Tables(C_REPORT_TABLE)
                CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = .Rows(0).Item("TOTAL") & "名"

                CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("BASETOTAL"), True)
                CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("ADDTOTAL"), True)
                CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("PAYTOTAL"), True)

            End With

        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so that a value stays inside its SQL string literal: a'b becomes
    ''' a''b. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeSql(value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds the header query text. Items 0 to 3 of param are matched in order against TDFK_ID,
    ''' SCHOOL_SYU, SCHOOL_ID and COURSE of T_STATE_MANAGE, so at least four items are required,
    ''' plus a fifth when bflg is True. DISTINCT collapses the repeated rows that the per-student
    ''' joins produce.
    ''' </summary>
    Public Shared Function getPrintSQL_Header(param As ArrayList, bflg As Boolean, Optional strKey As String = "") As StringBuilder

        Try
            Dim sbSQL As New StringBuilder


            sbSQL.AppendLine("SELECT DISTINCT ")
            sbSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            sbSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sbSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("((((T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_STATE_MANAGE ")
            sbSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sbSQL.AppendLine("INNER JOIN ")
            ' M_CODE is joined twice, once by school type and once by course; the category codes
            ' 0007 and 0005 in the WHERE clause select the code list each alias reads.
            sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            sbSQL.AppendLine("LEFT JOIN ") '2014/04/21追加
            sbSQL.AppendLine("T_JKSDAITYO_KASAN ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            ' The processing year limits the joined T_JKSDAITYO_KASAN rows here and T_STATE_MANAGE
            ' in the WHERE clause.
            sbSQL.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")

            sbSQL.AppendLine("WHERE ")
            ' This opens the parenthesis that wraps every condition; it is closed just before
            ' ORDER BY, so new conditions must go before that line.
            sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSql(param.Item(0).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSql(param.Item(1).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSql(param.Item(2).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSql(param.Item(3).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sbSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sbSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            ' With bflg set, the query is narrowed to the single T_STATE_MANAGE serial number in
            ' param item 4; otherwise every matching serial number is included.
            If bflg Then
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSql(param.Item(4).ToString) & "') ")
            End If
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")
            If Not String.IsNullOrEmpty(strKey) Then
                ' Sets a half-open month range: the lower bound is strKey as given, and the upper
                ' bound is strKey plus one month through CDate in yyyy-MM-dd. So strKey must parse
                ' as a date in the current culture; the first of a month gives a range up to, but
                ' not including, the first of the next month.
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & EscapeSql(strKey) & "') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            sbSQL.AppendLine(") ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            getPrintSQL_Header = sbSQL

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Builds the detail query with the same joins to T_SHINSEIINFO, T_STATE_MANAGE and M_SCHOOL
    ''' and the same filters as getPrintSQL_Header, minus the two code lookups. Both builders must
    ''' keep their filters in step so that the header matches the detail rows.
    ''' </summary>
    Public Shared Function getPrintSQL(param As ArrayList, bflg As Boolean, Optional strKey As String = "") As StringBuilder
        Dim sbSQL As New StringBuilder

        Try

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")

            ' All twelve KASAN_KBN columns are fetched because editRecord picks one by month at
            ' run time.
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_1, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_2, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_3, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_4, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_5, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_6, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_7, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_8, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_9, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_10, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_11, ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_12, ")

            sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            sbSQL.AppendLine("T_SHINSEIINFO.BIKOU ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("(((T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_STATE_MANAGE ")
            sbSQL.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            ' The LEFT JOIN keeps students who have no T_JKSDAITYO_KASAN row for the processing
            ' year.
            sbSQL.AppendLine("LEFT JOIN ") '2014/04/21追加
            sbSQL.AppendLine("T_JKSDAITYO_KASAN ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")

            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSql(param.Item(0).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSql(param.Item(1).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSql(param.Item(2).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSql(param.Item(3).ToString) & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg Then
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSql(param.Item(4).ToString) & "') ")
            End If
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")
            ' This applies the same one-month START_YM window as the header query.
            If Not String.IsNullOrEmpty(strKey) Then
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & EscapeSql(strKey) & "') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            sbSQL.AppendLine(") ")
            sbSQL.AppendLine("ORDER BY ")
            ' Ordering by serial number, then certification id, sets the row order that editRecord
            ' copies into the report.
            sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")


            getPrintSQL = sbSQL

        Catch ex As Exception
            Throw ex

        End Try

    End Function
End Class
