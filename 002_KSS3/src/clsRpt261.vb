' Builds the per-person payment-amount report: getPrintSQL_Header and getPrintSQL produce header
' and detail queries with identical filters, and getReportSyu picks the layout file from the
' school type code. editRecord copies detail rows into a new REPORT_TABLE_CNV table as display
' strings and writes the person count and three amount totals into its first row. createHeader and
' createfooter then write into text boxes of the shared clsReportcommon.srReport. editRecord reads
' the header date from clsReportcommon.dsReportHeader, so that dataset must be loaded first, and
' createfooter must run after editRecord because it reads the totals from row 0.
Option Explicit On

Imports System.Data.SqlClient
Imports GrapeCity.ActiveReports.Export.Pdf
Imports System.Text

''' <summary>
''' 納付金額の状況（対象者）
''' </summary>
''' <remarks></remarks>
Public Class clsRpt261
#Region "クラス変数定義"
    ''' <summary>
    ''' 帳票出力用テーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' 帳票出力区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared REPORT_TYPE As Integer = 0
#End Region

    ''' <summary>
    ''' 所属選択による出力帳票の判定
    ''' </summary>
    ''' <param name="ReportSyu"></param>
    ''' <param name="SelectedReport"></param>
    ''' <param name="SchoolShu"></param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer _
                                , ByRef SelectedReport As String _
                                , ByVal SchoolShu As String)
        Try
            ' ReportSyu always receives the shared REPORT_TYPE value, whatever the school type.
            ' For codes other than 01 to 04, SelectedReport is ByRef and is not assigned, so the
            ' caller keeps whatever value it passed in.
            ReportSyu = REPORT_TYPE

            '国立・国立（３年課程）
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout file.
                SelectedReport = "KokusiYoshiki26-1.rpx"

                '県立
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki26-1.rpx"

                '市立
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki26-1.rpx"

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダー生成
    ''' </summary>
    ''' <param name="dsReportHeader"></param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        ' Reads only row 0 of HEADER_TABLE, so an empty result throws on Rows(0). CODE_NAME and
        ' CODE_NAME1 are the two CODE_NAME columns of the header query: school type first, then
        ' course, because the data adapter renames the duplicate column. Substring(1) drops the
        ' first character of the course name and throws if that name is empty.
        Try
            'ヘッダー項目用ArrayList
            Dim alHeaderParam As New ArrayList
            'ヘッダー値(設置者区分)設定
            alHeaderParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString)
            'ヘッダー値(学校名)設定
            alHeaderParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString)
            'ヘッダー値(学科名)設定
            alHeaderParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString.Substring(1))
            '申請年月日取得
            alHeaderParam.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))
            '２行目,3行目の校名セット
            If alHeaderParam(0).ToString = "都道府県立" Or alHeaderParam(0).ToString = "市町村立" Then
                ' Both the prefectural and the municipal owner names print as "公立". Any other
                ' owner name prints unchanged.
                alHeaderParam(0) = "公立"
            End If
            ' Index 0 to 3 go to TextBox1 to TextBox4 in order. The last one is the start month
            ' converted to the wareki form, even though its variable is named t8.
            Dim t1 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
            t1.Text = alHeaderParam(0).ToString
            Dim t2 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
            t2.Text = alHeaderParam(1).ToString
            Dim t3 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
            t3.Text = alHeaderParam(2).ToString
            Dim t8 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
            t8.Text = alHeaderParam(3).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レコードの編集
    ''' </summary>
    ''' <param name="dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        Try

            ' The person count is the number of detail rows, taken before the loop, and later
            ' becomes the footer figure.
            Dim intCntTotal As Integer = dsReport.Tables("REPORT_TABLE").Rows.Count
            ' These three accumulators are handed to calcTotalData once per row. After the loop
            ' they are written into row 0 of the new table.
            Dim intPlan_base_amount As Integer = 0
            Dim intPlan_add_amount As Integer = 0
            Dim intPlan_pay_amount As Integer = 0

            ' The table is added under a fixed name, so a second editRecord call on the same
            ' DataSet would fail with a duplicate-name error from the DataTableCollection.
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            ' Amount columns hold already-formatted strings rather than numbers, so the report
            ' layout prints them as given.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))
            ' The four Integer total columns are filled only on row 0. Every later row leaves them
            ' as DBNull.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(Integer)))

            Dim intRow As Integer = 0
            With dsReport.Tables(C_REPORT_TABLE)
                ' Rows.Add() appends an empty row whose index matches intRow. intRow must
                ' therefore advance once per source row to keep the writes on the new row.
                For Each dtRow As DataRow In dsReport.Tables("REPORT_TABLE").Rows

                    .Rows.Add()
                    .Rows(intRow).Item("CERTIFICATION_ID") = dtRow.Item("CERTIFICATION_ID").ToString
                    .Rows(intRow).Item("NAME") = dtRow.Item("NAME").ToString
                    .Rows(intRow).Item("FEES_CNV") = clsReportcommon.convReportDispAmount(dtRow.Item("FEES"), True)
                    .Rows(intRow).Item("REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dtRow.Item("REDUCE_AMOUNT"), True)
                    .Rows(intRow).Item("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dtRow.Item("PLAN_BASE_AMOUNT"), True)
                    .Rows(intRow).Item("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dtRow.Item("PLAN_ADD_AMOUNT"), True)
                    .Rows(intRow).Item("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dtRow.Item("PLAN_PAY_AMOUNT"), True)
                    .Rows(intRow).Item("BIKOU") = dtRow.Item("BIKOU").ToString


                    ' The start date comes from the header dataset, not from the detail row, so
                    ' every person uses the same month. funcGetMonth selects which of the twelve
                    ' KASAN_KBN columns to read: a result of 4 reads KASAN_KBN_4. A value outside
                    ' 1 to 12 names a column the detail query does not return, and the lookup
                    ' fails.
                    Dim dtStartYmd As Date = CDate(clsCommon.funcStartKikan(CDate(clsReportcommon.dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString)))
                    ' KASAN columns come from a LEFT JOIN and can be DBNull. ToString turns them
                    ' into an empty string before the name conversion.
                    .Rows(intRow).Item("KASAN_KBN_NAME") = clsCommon.ConvSyotokuGendoName(dtRow.Item("KASAN_KBN_" & CStr(clsReportcommon.funcGetMonth(dtStartYmd))).ToString _
                                                                                , clsDefine._strSchoolShu, clsDefine._strSchoolCource)

                    ' The income period is derived from the same shared start date, so it is
                    ' identical on every row.
                    .Rows(intRow).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtStartYmd)

                    clsReportcommon.calcTotalData(dtRow.Item("PLAN_BASE_AMOUNT"), intPlan_base_amount)
                    clsReportcommon.calcTotalData(dtRow.Item("PLAN_ADD_AMOUNT"), intPlan_add_amount)
                    clsReportcommon.calcTotalData(dtRow.Item("PLAN_PAY_AMOUNT"), intPlan_pay_amount)

                    intRow += 1

                Next

                ' Totals are stored on row 0 only, so createfooter reads them from there. With
                ' zero detail rows, Rows(0) throws and the exception is rethrown, so a caller must
                ' supply at least one row.
                .Rows(0).Item("TOTAL") = intCntTotal
                .Rows(0).Item("BASETOTAL") = intPlan_base_amount
                .Rows(0).Item("ADDTOTAL") = intPlan_add_amount
                .Rows(0).Item("PAYTOTAL") = intPlan_pay_amount
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' フッター
    ''' </summary>
    ''' <param name="dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub createfooter(ByRef dsReport As DataSet)
        Try

            ' Depends on editRecord having created REPORT_TABLE_CNV and filled row 0. A count of
            ' 12 prints as "12名", and the three sums are formatted the same way as the detail
            ' amounts.
            With dsReport.Tables(C_REPORT_TABLE)
                Dim t2 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
                t2.Text = CStr(.Rows(0).Item("TOTAL") & "名")
                Dim t4 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
                t4.Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("BASETOTAL"), True)
                Dim t9 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
                t9.Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("ADDTOTAL"), True)
                Dim t10 As GrapeCity.ActiveReports.SectionReportModel.TextBox = CType(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox)
                t10.Text = clsReportcommon.convReportDispAmount(.Rows(0).Item("PAYTOTAL"), True)

            End With


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダーパラメーターの設定
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="bflg"></param>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder
        ' param(0) to param(3) are compared with prefecture id, school type, school id and course,
        ' each with single quotes doubled before concatenation. The processing year from clsDefine
        ' is inserted as is. The result is only text; executing it is left to the caller.
        Try
            Dim sql As New StringBuilder


            ' DISTINCT collapses the per-person join result to the distinct header value
            ' combinations. createHeader uses only the first of these.
            sql.AppendLine("SELECT DISTINCT ")
            sql.AppendLine("M_CODE_1.CODE_NAME, ")
            sql.AppendLine("M_CODE_2.CODE_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("T_SHINSEIINFO.START_YM ")
            sql.AppendLine("FROM ")

            ' Each opening parenthesis closes after one join, so the four here must match the four
            ' closing parentheses on the join lines.
            sql.AppendLine("((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            ' M_CODE is joined twice, once for the school-type name and once for the course name.
            ' The category filters in the WHERE clause stop each code value from matching codes of
            ' other categories.
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")

            'ＬＥＦＴ ＪＯＩＮ
            sql.AppendLine("LEFT JOIN ")
            ' The LEFT JOIN keeps persons without a KASAN row for the processing year instead of
            ' dropping them.
            sql.AppendLine("T_JKSDAITYO_KASAN ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")

            sql.AppendLine("WHERE ")
            ' The WHERE clause opens three parentheses and this line closes two. The one left open
            ' is closed by the lone ") " appended before ORDER BY, so every inserted condition
            ' must keep its own parentheses balanced.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sql.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

            If bflg = True Then
                ' When bflg is True, param must have a fifth element that can be indexed by the
                ' key "03". That value limits the query to one state-management serial number.
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("03").ToString.Replace("'", "''") & "') ")
            End If

            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")
            sql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")


            ' With a key, the range covers one month: START_YM is at least strKey and below strKey
            ' plus one month. The upper bound is reformatted as yyyy-MM-dd, while the lower bound
            ' is used exactly as passed, so strKey must be text that CDate can parse.
            If Not String.IsNullOrEmpty(strKey) Then
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            ' Closes the parenthesis left open at the start of the WHERE clause.
            sql.AppendLine(") ")
            sql.AppendLine("ORDER BY ")
            ' Rows are ordered by serial number, then by certification id.
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            Return sql
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フッターパラメーターの設定
    ''' </summary>
    ''' <param name="param"></param>
    ''' <param name="bflg"></param>
    ''' <param name="strKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder

        ' The builder is declared outside Try so that it can be returned after the Try block.
        Dim sql As New StringBuilder

        Try

            ' Returns one row per matching person, with all twelve monthly KASAN_KBN columns, so
            ' editRecord can choose the month at run time.
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            sql.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_1, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_2, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_3, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_4, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_5, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_6, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_7, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_8, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_9, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_10, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_11, ")
            sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_12, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            sql.AppendLine("T_SHINSEIINFO.BIKOU ")
            sql.AppendLine("FROM ")

            ' Three opening parentheses pair with the three inner joins. This query has no M_CODE
            ' joins, so it also has no code-category filters.
            sql.AppendLine("(((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")

            'ＬＥＦＴ ＪＯＩＮ
            sql.AppendLine("LEFT JOIN ")
            ' Without a KASAN row for the processing year, the twelve KASAN_KBN columns come back
            ' as DBNull.
            sql.AppendLine("T_JKSDAITYO_KASAN ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "') ")

            sql.AppendLine("WHERE ")
            ' The filters match the header query line for line. Calling both builders with the
            ' same param, bflg and strKey keeps the header and detail on the same set of persons.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("03").ToString.Replace("'", "''") & "') ")
            End If

            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")
            sql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")

            ' Uses the same one-month window as the header query: at least strKey and below strKey
            ' plus one month.
            If Not String.IsNullOrEmpty(strKey) Then
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            sql.AppendLine(") ")
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' Returns the finished query text. On an exception the method rethrows and never reaches
        ' this line.
        Return sql
    End Function

End Class
