' Builds the data and header/footer text for one ActiveReports section report, the 38-1
' confirmation form. getReportSyu picks the .rpx layout from the school-type code. The two SQL
' builders produce a header query and a detail query, filtered by the same conditions.
' createHeader and createFooter write text from row 0 of the HEADER_TABLE and REPORT_TABLE tables
' into named controls of the shared clsReportcommon.srReport. That report must already hold a
' layout with those controls. editRecord reshapes each REPORT_TABLE row into display strings in a
' second table, REPORT_TABLE_CNV, whose column names follow the layout's month-by-slot grid.
Imports KSS3.clsCommon
Imports KSS3.clsReportcommon
Imports KSS3.clsDefine
Imports System.Text

Public Class clsRpt381

    ''' <summary>
    ''' Name of the display table that editRecord adds to the caller's DataSet; it sits beside the
    ''' source table REPORT_TABLE.
    ''' </summary>
    Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' Shared, so every call to getReportSyu hands back whatever value is stored here at that
    ''' moment (0 unless other code assigns it).
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0
    ' =====================================================================
    ' <summary>
    ' レポート帳票確定確認書
    ' </summary>
    ' 機能      : 学校種類によって帳票のテンプレートを取得する
    ' =====================================================================
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, _
                                   ByVal SchoolShu As String)
        ' Both outputs are ByRef. For a SchoolShu other than "01" to "04", SelectedReport keeps
        ' the value the caller passed in. Example: "05" leaves it unchanged, while ReportSyu is
        ' still overwritten.
        Try

            '// 都道府県が委譲ではない場合
            ReportSyu = REPORT_TYPE

            '// 種類が国立、公立の場合
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout. Exit Sub skips the remaining checks.
                SelectedReport = "KokusiYoshiki38-1.rpx"
                Exit Sub
            End If

            If SchoolShu = "02" Then

                SelectedReport = "KenrituYoshiki38-1.rpx"

            ElseIf SchoolShu = "03" Then

                SelectedReport = "ItirituYoshiki38-1.rpx"

            End If

        Catch ex As Exception
            Throw ex

        End Try
    End Sub



    ''' <summary>
    ''' レポート帳票出力用ヘッダー処理
    ''' </summary>
    ''' <param name="dsReportHeader"></param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)

        Try

            ' The values are collected in order 0 to 2 and written to the controls by index below,
            ' so the Add order must match the control assignments.
            Dim listInsert As New ArrayList

            ' Rows(0) throws when HEADER_TABLE is empty, and the Catch rethrows it. Only the first
            ' row is used even if the query returned several.
            listInsert.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SETTISYA_NAME").ToString)
            listInsert.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)
            ' The processing year is turned into a string and passed to
            ' clsWarekiCommon.str2YyWareki with the e03GanYaerDo year type. The result becomes the
            ' text of Label1.
            listInsert.Add(clsWarekiCommon.str2YyWareki(CStr(_intShoriNendo), clsWarekiCommon.enYearType.e03GanYaerDo))

            ' The ! lookups find the section and control by name in the loaded layout. A layout
            ' without PageHeader, TextBox1, TextBox2 or Label1 makes these lines fail.
            CType(clsReportcommon.srReport.Sections!PageHeader.Controls!TextBox1, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(0).ToString
            CType(clsReportcommon.srReport.Sections!PageHeader.Controls!TextBox2, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(1).ToString
            CType(clsReportcommon.srReport.Sections!PageHeader.Controls!Label1, GrapeCity.ActiveReports.SectionReportModel.Label).Text = listInsert(2).ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' 帳票データセット編集固有処理
    ''' </summary>
    ''' <param name="dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim dtRow As DataRow

        ' Tables.Add raises an error if the DataSet already holds a table named REPORT_TABLE_CNV.
        ' That means editRecord can run only once per DataSet.
        Try

            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            'テーブル項目作成処理
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            ' Every display column is a String, so formatted amounts and blanks can be stored as
            ' they are.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            '// 月別の支弁額(１け月  1～5ﾊﾞｰｼﾞｮﾝ)
            For i = 1 To 12
                ' Adds 60 columns named month number, "MONTH_", then slot number. Example: i = 4,
                ' j = 2 gives "4MONTH_2". Slots 1 to 5 line up with BASE, ADDA, ADDB, ADDC and SUM
                ' in the loop below.
                For j = 1 To 5
                    IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(i.ToString & "MONTH_" & j.ToString, GetType(String)))
                Next

            Next

            ' TOTAL1 to TOTAL4 hold the yearly sums of BASE, ADDA, ADDB and ADDC. GRANND_TOTAL
            ' holds DECIDE_SUM, and the layout must use that spelling.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL1", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL2", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL3", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL4", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("GRANND_TOTAL", GetType(String)))

            ' k is the index of the row just added to the new table. The table starts empty and
            ' gains exactly one row per source row, so k always equals Rows.Count - 1 after Add.
            k = 0

            With dsReport.Tables(C_REPORT_TABLE)
                ' Source rows come in the detail query's ORDER BY, serial number then
                ' certification id, and that order carries over to the display table.
                For Each dtRow In dsReport.Tables("REPORT_TABLE").Rows

                    .Rows.Add()
                    .Rows(k)("CERTIFICATION_ID") = dtRow("CERTIFICATION_ID").ToString
                    .Rows(k)("NAME") = dtRow("NAME").ToString
                    .Rows(k)("FEES_CNV") = convReportDispAmount(dtRow("FEES"), True)
                    .Rows(k)("REDUCE_AMOUNT_CNV") = convReportDispAmount(dtRow("REDUCE_AMOUNT"), True)
                    .Rows(k)("PLAN_PAY_AMOUNT_CNV") = convReportDispAmount(dtRow("PLAN_PAY_AMOUNT"), True)

                    ' Source fields are numbered by position j. The target column takes its month
                    ' number from funcGetMonth(j), so slot j lands in whichever month column that
                    ' call returns. Every cell passes JUKYU_STATE_j to ConvNullToZeroByJukyuStatus
                    ' together with the amount formatted by convReportDispZeroAmountComma(…,
                    ' True).
                    For j = 1 To 12
                        .Rows(k)(funcGetMonth(j).ToString & "MONTH_1") = ConvNullToZeroByJukyuStatus(dtRow("JUKYU_STATE_" & j.ToString).ToString, convReportDispZeroAmountComma(dtRow("BASE_" & j.ToString), True), "", "")
                        ' Slots 2 to 4 also pass that month's KASAN_KBN_j plus the literals "3",
                        ' "4" and "5" in turn, one per ADDA, ADDB and ADDC. Slots 1 and 5 pass
                        ' empty strings for both.
                        .Rows(k)(funcGetMonth(j).ToString & "MONTH_2") = ConvNullToZeroByJukyuStatus(dtRow("JUKYU_STATE_" & j.ToString).ToString, convReportDispZeroAmountComma(dtRow("ADDA_" & j.ToString), True), dtRow("KASAN_KBN_" & j.ToString).ToString, "3")
                        .Rows(k)(funcGetMonth(j).ToString & "MONTH_3") = ConvNullToZeroByJukyuStatus(dtRow("JUKYU_STATE_" & j.ToString).ToString, convReportDispZeroAmountComma(dtRow("ADDB_" & j.ToString), True), dtRow("KASAN_KBN_" & j.ToString).ToString, "4")
                        .Rows(k)(funcGetMonth(j).ToString & "MONTH_4") = ConvNullToZeroByJukyuStatus(dtRow("JUKYU_STATE_" & j.ToString).ToString, convReportDispZeroAmountComma(dtRow("ADDC_" & j.ToString), True), dtRow("KASAN_KBN_" & j.ToString).ToString, "5")
                        .Rows(k)(funcGetMonth(j).ToString & "MONTH_5") = ConvNullToZeroByJukyuStatus(dtRow("JUKYU_STATE_" & j.ToString).ToString, convReportDispZeroAmountComma(dtRow("SUM_" & j.ToString), True), "", "")
                    Next
                    ' The yearly totals call the same formatter with False instead of the True
                    ' used for the monthly cells, and ConvNullToZeroByJukyuStatus is not applied
                    ' to them.
                    .Rows(k)("TOTAL1") = convReportDispZeroAmountComma(dtRow("DECIDE_BASE_SUM"), False)
                    .Rows(k)("TOTAL2") = convReportDispZeroAmountComma(dtRow("DECIDE_ADDA_SUM"), False)
                    .Rows(k)("TOTAL3") = convReportDispZeroAmountComma(dtRow("DECIDE_ADDB_SUM"), False)
                    .Rows(k)("TOTAL4") = convReportDispZeroAmountComma(dtRow("DECIDE_ADDC_SUM"), False)
                    .Rows(k)("GRANND_TOTAL") = convReportDispZeroAmountComma(dtRow("DECIDE_SUM"), False)
                    .Rows(k)("BIKOU") = dtRow("BIKOU").ToString

                    k = k + 1

                Next
            End With

        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' レポート帳票出力用フッター処理
    ''' </summary>
    ''' <param name="p_dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub createFooter(ByVal p_dsReport As DataSet)

        ' Footer text comes only from row 0 of REPORT_TABLE, so an empty result makes Rows(0)
        ' throw. The footer values are taken as whatever the first detail row carries.
        Try

            Dim listInsert As New ArrayList
            Dim ConssupportTotal As Decimal = 0

            ' Each amount goes through convNullToZero before CDec, so a null in one column does
            ' not stop the sum. Example: 120000 and 30000 give 150000.
            ConssupportTotal = CDec(convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("APPLY_KINGAKU"))) _
                               + CDec(convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU")))

            ' The student count is concatenated with the counter suffix 人. A DBNull count
            ' concatenates as an empty string, giving just 人.
            listInsert.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("TARGET_STUDENT_CNT") & "人")
            listInsert.Add(convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("APPLY_KINGAKU"), True))
            listInsert.Add(convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU"), True))
            listInsert.Add(convReportDispAmount(ConssupportTotal, True))
            ' KANENDO_BIKOU is the alias set in getPrintSQL. The text is passed to
            ' GetSplitMultiLineText with the arguments 38, 130, True and "" before going into the
            ' footer box.
            listInsert.Add(GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_BIKOU").ToString, 38, 130, True, ""))


            ' Controls TextBox105 to TextBox109 receive list items 0 to 4, in the order they were
            ' added above.
            CType(clsReportcommon.srReport.Sections!ReportFooter1.Controls!TextBox105, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(0).ToString
            CType(clsReportcommon.srReport.Sections!ReportFooter1.Controls!TextBox106, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(1).ToString
            CType(clsReportcommon.srReport.Sections!ReportFooter1.Controls!TextBox107, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(2).ToString
            CType(clsReportcommon.srReport.Sections!ReportFooter1.Controls!TextBox108, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(3).ToString
            CType(clsReportcommon.srReport.Sections!ReportFooter1.Controls!TextBox109, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = listInsert(4).ToString

        Catch ex As Exception
            Throw ex

        End Try

    End Sub
    ''' <summary>
    ''' Returns the builder, not a string. The caller runs it and reads SCHOOL_NAME and
    ''' SETTISYA_NAME, which createHeader expects in HEADER_TABLE. When bflg is True, the result is
    ''' also limited to one serial number.
    ''' </summary>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        Try

            Dim sbSQL As New StringBuilder
            ' DISTINCT collapses the one-row-per-student join result to the school and settisya
            ' names, so the header normally gets one row.
            sbSQL.AppendLine("SELECT DISTINCT ")
            sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sbSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")

            sbSQL.AppendLine("FROM ")
            ' The opening parentheses match the closing ")" at the end of each join clause, so the
            ' joins nest strictly from left to right. Adding or removing a join means changing
            ' this count too.
            sbSQL.AppendLine("((((((((T_JKSDAITYO_BASE ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

            sbSQL.AppendLine("INNER JOIN ")
            ' The joins repeat those in getPrintSQL so both queries select from the same set of
            ' students.
            sbSQL.AppendLine("T_KAKUTEIRECORD ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOUFUINFO ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            ' T_KOUFUINFO must match on both the school keys from T_STATE_MANAGE and the year and
            ' apply-times of T_KAKUTEIRECORD.
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")


            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            ' SERIAL_NUMBER of T_KAKUTEIRECORD is compared with APPLY_TIMES of T_KOJINKOUFUINFO,
            ' not with a column of the same name.
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sbSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sbSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sbSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID) ")


            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("( ")
            ' Filter values are taken from param1 items 0 to 3, with each single quote doubled so
            ' it stays inside the SQL string literal. Example: O'Neil is written as 'O''Neil'.
            sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            ' The processing year _intShoriNendo is written in as a quoted literal and compared
            ' with TARGET_YEAR.
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")

            ' Item 4 of param1 is read only when bflg is True. With bflg False, all serial numbers
            ' of the school for the year are included.
            If (bflg) Then
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "')  ")
            End If

            ' Only applications with APPLY_KUBUN '08' and base rows with CREDIT_FLAG '0' are
            ' included. Both values are fixed in the query text.
            sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='08') ")
            sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            sbSQL.AppendLine(") ")

            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            Return sbSQL

        Catch ex As Exception
            Throw ex

        End Try
    End Function
    ''' <summary>
    ''' Builds the detail query whose column names editRecord and createFooter read from
    ''' REPORT_TABLE. Any column renamed here must be renamed there as well. On error, the exception
    ''' is rethrown before the Return is reached.
    ''' </summary>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        Dim sbSQL As New StringBuilder
        Try

            '委譲／非委譲により出力帳票が違うため、SQLは同じにする。


            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            ' Adds six columns per month for months 1 to 12, which is 72 columns. These supply the
            ' BASE_j, ADDA_j, ADDB_j, ADDC_j, KASAN_KBN_j and JUKYU_STATE_j fields read inside
            ' editRecord's month loop.
            For i As Integer = 1 To 12
                sbSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString & ", ")
                sbSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString & ", ")
                sbSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString & ", ")
                sbSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString & ", ")
                sbSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" & i.ToString & ", ")
                sbSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString & ", ")
            Next

            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")

            ' SUM_1 to SUM_12 come from the totals table and feed slot 5 of each month in
            ' editRecord.
            For i As Integer = 1 To 12
                sbSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next

            sbSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")

            sbSQL.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")
            sbSQL.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")
            ' The aliases keep these columns apart from T_KOUFUINFO.APPLY_KINGAKU and
            ' T_KOJINKOUFUINFO.BIKOU, which share the same names. createFooter reads them as
            ' KANENDO_APPLY_KINGAKU and KANENDO_BIKOU. No comma follows the last column, because
            ' FROM comes next.
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")
            sbSQL.AppendLine("FROM ")

            ' Two more opening parentheses than in the header query, because two LEFT JOINs below
            ' are also closed by ")".
            sbSQL.AppendLine("((((((((((T_JKSDAITYO_BASE ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KAKUTEIRECORD ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOUFUINFO ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            sbSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")


            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUINFO ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sbSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")

            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sbSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sbSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sbSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID) ")


            ' Closes the inner-join group before the LEFT JOINs, so both outer joins attach to the
            ' result of every inner join.
            sbSQL.AppendLine(") ")
            sbSQL.AppendLine("LEFT JOIN ")
            sbSQL.AppendLine("T_JKSDAITYO_KASAN AS T_JKSDAITYO_KASAN ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            ' The year condition sits in the ON clause rather than in WHERE, so a student with no
            ' T_JKSDAITYO_KASAN row for the year still appears, with null KASAN_KBN_ columns. The
            ' same holds for T_JKSDAITYO_STATE below.
            sbSQL.AppendLine("AND ((T_JKSDAITYO_KASAN.TARGET_YEAR)='" & _intShoriNendo & "') ")
            sbSQL.AppendLine(" ")
            sbSQL.AppendLine(") ")

            sbSQL.AppendLine("LEFT JOIN ")
            sbSQL.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            sbSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            sbSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & _intShoriNendo & "') ")
            sbSQL.AppendLine(" ")

            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("( ")
            ' Same filters as the header query, so both queries cover the same school, year and,
            ' when bflg is set, the same serial number.
            sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")

            If (bflg) Then
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "')  ")
            End If

            sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='08') ")
            sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            sbSQL.AppendLine(") ")

            ' The order by serial number then certification id sets the row order used by
            ' editRecord and which row becomes row 0 for createFooter.
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")


        Catch ex As Exception
            Throw ex

        End Try

        Return sbSQL

    End Function

End Class
