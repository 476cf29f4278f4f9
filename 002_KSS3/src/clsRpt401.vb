Imports System.Text

''' <summary>
''' Builds form 40-1 for every school type. All members are shared and write into
''' clsReportcommon.srReport, so the layout must be loaded before createHeader and createFooter run.
''' </summary>
Public Class clsRpt401

    ''' <summary>
    ''' Name of the work table that editRecord adds to the caller's DataSet. DataTableCollection
    ''' rejects a second table with the same name, so running editRecord twice on one DataSet throws
    ''' DuplicateNameException at its Tables.Add call.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' Public and shared, so a value set anywhere applies to every later getReportSyu call.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

    '''-----------------------------------------------------------------------
    ''' <summary>
    '''     getReportSyu
    ''' </summary>
    ''' <remarks>
    '''     学校種別ごとの帳票Indexを返す
    ''' </remarks>
    ''' <param name="ReportSyu">ref:帳票Index</param>
    ''' <param name="SelectedReport">ref:帳票ファイル名</param>
    ''' <param name="SchoolShu">in:学校種別</param>
    '''-----------------------------------------------------------------------
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        ' Both results come back only through the ByRef arguments, so a caller must read them from
        ' its own variables after the call.
        Try
            ' ReportSyu is always REPORT_TYPE whatever the school type; only the layout file
            ' varies.
            ReportSyu = REPORT_TYPE
            ' Types "01" and "04" share one layout. For any other code, SelectedReport keeps the
            ' value the caller passed in.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes are compared as exact strings. A value such as "1" or "01 " with a
                ' trailing space matches none of these branches.
                SelectedReport = "KokusiYoshiki40-1.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki40-1.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki40-1.rpx"
            End If

        Catch ex As Exception
            ' The Catch only rethrows, so the failure reaches the caller. No method in this class
            ' handles or logs an exception; each one uses this same Catch-and-rethrow form.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダー部つかみ項目をセットする
    ''' </summary>
    ''' <param name="dsReportHeader">帳票用データ</param>
    ''' <remarks>ヘッダー部分のつかみ項目をセットする</remarks>
    Public Shared Sub createHeader(dsReportHeader As DataSet)
        Try
            ' The three values are gathered before any control is touched, so a missing data
            ' column throws before any header text changes. Index 0 is the settisya name, 1 the
            ' school name and 2 the year label; the assignments below rely on that order.
            Dim ArrPrintHead As New ArrayList

            ' If the DataSet has no HEADER_TABLE, Tables returns Nothing and the first .Rows
            ' access throws NullReferenceException. The two columns read here are exactly the two
            ' that getPrintSQL_Header selects.
            With dsReportHeader

                ' HEADER_TABLE needs at least one row, or Rows(0) throws IndexOutOfRangeException.
                ArrPrintHead.Add(.Tables("HEADER_TABLE").Rows(0)("SETTISYA_NAME").ToString)      '設置者
                ' ToString turns a DBNull name into an empty string, so a school or settisya
                ' without a name prints blank instead of failing.
                ArrPrintHead.Add(.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString)        '学校名
                ' The year shown comes from the processing year, not from the data.
                ArrPrintHead.Add(clsWarekiCommon.str2YyWareki(clsDefine._intShoriNendo, clsWarekiCommon.enYearType.e03GanYaerDo))    '対象年度

            End With

            '-->各パーツにセット
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintHead(0).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintHead(1).ToString
            ' Label1 is cast to Label, not TextBox. If the layout defines that control as any
            ' other type, CType throws InvalidCastException.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("Label1"), GrapeCity.ActiveReports.SectionReportModel.Label).Text = ArrPrintHead(2).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レポート用データレコード編集関数
    ''' </summary>
    ''' <param name="dsReport">レポート用データ</param>
    ''' <remarks>明細部の編集処理を行う</remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        ' dr walks the rows of the query result in REPORT_TABLE. Each one is copied, formatted,
        ' into a new row of the work table.
        Dim dr As DataRow
        Dim j As Integer
        Dim intTotalResult_H As Integer = 0
        Dim intTotalResult_H_1 As Integer = 0
        Dim intTotalResult_H_2 As Integer = 0
        Dim intTotalResult_H_3 As Integer = 0
        Dim intTotalResult_H_T As Integer = 0
        Dim intTotalResult_L As Integer = 0
        Dim intTotalResult_L_1 As Integer = 0
        Dim intTotalResult_L_2 As Integer = 0
        Dim intTotalResult_L_3 As Integer = 0
        Dim intTotalResult_L_T As Integer = 0

        ' If a step fails partway, the work table already added to dsReport stays there with the
        ' rows written so far. Nothing removes it before the rethrow.
        Try
            '-->計算用履修pivot作成
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            'key
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(System.String)))
            ' Every column is typed String because each cell receives display text from the
            ' formatting helpers, not a number. Arithmetic is done on local Integers below, never
            ' on these cells.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL1", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL2", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL3", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL4", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_GRANND_TOTAL", GetType(System.String)))
            ' DIFF_* cells hold the current application's totals minus the previous application's
            ' totals, computed as Integers further down and stored as formatted text.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL1", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL2", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL3", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL4", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_GRANND_TOTAL", GetType(System.String)))
            ' This creates 60 columns, "1MONTH_1" to "12MONTH_5". Slot 1 is base, slots 2 to 4 are
            ' ADDA, ADDB and ADDC, and slot 5 is the monthly sum.
            For i = 1 To 12
                ' j is the variable declared at the top of the method; i is declared by the For
                ' statement itself.
                For j = 1 To 5
                    ' Names are built as month plus "MONTH_" plus slot. For example, i = 4 and j =
                    ' 2 gives "4MONTH_2", and the last pass, i = 12 and j = 5, gives "12MONTH_5",
                    ' the 60th of the 12 × 5 columns.
                    IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(i.ToString & "MONTH_" & j.ToString, GetType(System.String)))
                Next
            Next

            ' TOTAL1 to TOTAL4 and GRANND_TOTAL receive the previous application's totals, which
            ' reach REPORT_TABLE under the unaliased DECIDE_* names.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL1", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL2", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL3", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL4", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("GRANND_TOTAL", GetType(System.String)))


            ' The new table starts empty, so index always matches the row that Rows.Add() has just
            ' appended.
            Dim index As Integer = 0
            ' Inside this With block, .Rows means the work table's rows, while dr still refers to
            ' the source row in REPORT_TABLE.
            With dsReport.Tables(C_REPORT_TABLE)
                ' REPORT_TABLE must already be in the DataSet. If it is absent, Tables returns
                ' Nothing and the loop throws NullReferenceException. If it has no rows, the work
                ' table stays empty.
                For Each dr In dsReport.Tables("REPORT_TABLE").Rows
                    ' Rows.Add() with no values appends a row whose fields are all DBNull. Each
                    ' field is then filled through Rows(index).
                    .Rows.Add()
                    .Rows(index)("CERTIFICATION_ID") = dr("CERTIFICATION_ID")
                    ' NAME goes through ToString, so DBNull becomes an empty string.
                    ' CERTIFICATION_ID above is copied as an object, so a DBNull ID stays DBNull.
                    .Rows(index)("NAME") = dr("NAME").ToString
                    ' The three fee columns use convReportDispAmount, while the monthly and total
                    ' cells below use convReportDispZeroAmountComma. Changing a column to the
                    ' other helper changes how it displays.
                    .Rows(index)("FEES_CNV") = clsReportcommon.convReportDispAmount(dr("FEES"), True)
                    .Rows(index)("REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr("REDUCE_AMOUNT"), True)
                    .Rows(index)("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr("PLAN_PAY_AMOUNT"), True)
                    ' Each pass reads BASE_i, ADDA_i, ADDB_i, ADDC_i, SUM_i, JUKYU_STATE_i and
                    ' KASAN_KBN_i from the source row. getPrintSQL selects all seven for i = 1 to
                    ' 12; a missing name makes the DataRow indexer throw ArgumentException.
                    For i = 1 To 12
                        ' Source position i is written to the column named by funcGetMonth(i), so
                        ' source order and report month order need not match. funcGetMonth must
                        ' return 1 to 12 for every i, or the column lookup throws. Slots 2 to 4
                        ' pair ADDA, ADDB and ADDC with the codes "3", "4" and "5", which are
                        ' checked against KASAN_KBN. Base and sum pass empty codes.
                        .Rows(index)(clsReportcommon.funcGetMonth(i).ToString & "MONTH_1") = clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(dr("BASE_" & i.ToString), True), "", "")
                        .Rows(index)(clsReportcommon.funcGetMonth(i).ToString & "MONTH_2") = clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(dr("ADDA_" & i.ToString), True), dr("KASAN_KBN_" & i.ToString).ToString, "3")
                        .Rows(index)(clsReportcommon.funcGetMonth(i).ToString & "MONTH_3") = clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(dr("ADDB_" & i.ToString), True), dr("KASAN_KBN_" & i.ToString).ToString, "4")
                        .Rows(index)(clsReportcommon.funcGetMonth(i).ToString & "MONTH_4") = clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(dr("ADDC_" & i.ToString), True), dr("KASAN_KBN_" & i.ToString).ToString, "5")
                        ' The monthly sum is taken as stored in SUM_i. It is not added up here
                        ' from slots 1 to 4, so it can show a figure that differs from their
                        ' total.
                        .Rows(index)(clsReportcommon.funcGetMonth(i).ToString & "MONTH_5") = clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(dr("SUM_" & i.ToString), True), "", "")
                    Next

                    '異動後計セット
                    .Rows(index)("CHENGE_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(dr("CHENGE_DECIDE_BASE_SUM"), False)
                    ' CHENGE_* holds the current application's totals under the aliases that
                    ' getPrintSQL gives them. These cells are formatted with False as the second
                    ' argument, while the monthly cells above pass True.
                    .Rows(index)("CHENGE_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDA_SUM"), False)
                    .Rows(index)("CHENGE_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDB_SUM"), False)
                    .Rows(index)("CHENGE_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDC_SUM"), False)
                    .Rows(index)("CHENGE_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(dr("CHENGE_DECIDE_SUM"), False)

                    '異動区分確定額
                    .Rows(index)("TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_BASE_SUM"), False)
                    ' DECIDE_* here are T_KOUFU_LAST's columns, so these cells show the previous
                    ' application's totals. When no previous round matched, the values are DBNull
                    ' and go to the helper as DBNull.
                    .Rows(index)("TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_ADDA_SUM"), False)
                    .Rows(index)("TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_ADDB_SUM"), False)
                    .Rows(index)("TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_ADDC_SUM"), False)
                    .Rows(index)("GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(dr("DECIDE_SUM"), False)

                    '金額計算変数設定（異動後）
                    Dim i1_Chenge_ADD_1 As Integer = 0
                    Dim i1_Chenge_ADD_2 As Integer = 0
                    Dim i1_Chenge_ADD_3 As Integer = 0
                    Dim i1_Chenge_ADD_4 As Integer = 0
                    Dim i1_Chenge_ADD_T As Integer = 0

                    '金額計算変数設定（異動区分確定額）
                    Dim i2_ADD_1 As Integer = 0
                    Dim i2_ADD_2 As Integer = 0
                    Dim i2_ADD_3 As Integer = 0
                    Dim i2_ADD_4 As Integer = 0
                    Dim i2_ADD_T As Integer = 0

                    ' Totals that CheckSetValue rejects stay 0. A missing previous application
                    ' therefore makes the difference equal the full current amount, e.g. 118,800 -
                    ' 0 = 118,800. CInt throws OverflowException for values outside the Integer
                    ' range.
                    If clsCommon.CheckSetValue(dr("CHENGE_DECIDE_BASE_SUM")) = True Then
                        i1_Chenge_ADD_1 = CInt(dr("CHENGE_DECIDE_BASE_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("CHENGE_DECIDE_ADDA_SUM")) = True Then
                        i1_Chenge_ADD_2 = CInt(dr("CHENGE_DECIDE_ADDA_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("CHENGE_DECIDE_ADDB_SUM")) = True Then
                        i1_Chenge_ADD_3 = CInt(dr("CHENGE_DECIDE_ADDB_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("CHENGE_DECIDE_ADDC_SUM")) = True Then
                        i1_Chenge_ADD_4 = CInt(dr("CHENGE_DECIDE_ADDC_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("CHENGE_DECIDE_SUM")) = True Then
                        ' The grand total is read from its own column rather than added up from
                        ' the four parts. Each side's grand total therefore depends only on what
                        ' the query returned for it.
                        i1_Chenge_ADD_T = CInt(dr("CHENGE_DECIDE_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("DECIDE_BASE_SUM")) = True Then
                        i2_ADD_1 = CInt(dr("DECIDE_BASE_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("DECIDE_ADDA_SUM")) = True Then
                        i2_ADD_2 = CInt(dr("DECIDE_ADDA_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("DECIDE_ADDB_SUM")) = True Then
                        i2_ADD_3 = CInt(dr("DECIDE_ADDB_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("DECIDE_ADDC_SUM")) = True Then
                        i2_ADD_4 = CInt(dr("DECIDE_ADDC_SUM"))
                    End If
                    If clsCommon.CheckSetValue(dr("DECIDE_SUM")) = True Then
                        i2_ADD_T = CInt(dr("DECIDE_SUM"))
                    End If

                    '差額
                    .Rows(index)("DIFF_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(i1_Chenge_ADD_1 - i2_ADD_1, False)
                    .Rows(index)("DIFF_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(i1_Chenge_ADD_2 - i2_ADD_2, False)
                    .Rows(index)("DIFF_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(i1_Chenge_ADD_3 - i2_ADD_3, False)
                    .Rows(index)("DIFF_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(i1_Chenge_ADD_4 - i2_ADD_4, False)
                    ' The grand difference comes from the two stored grand totals, not from adding
                    ' DIFF_TOTAL1 to DIFF_TOTAL4. It equals their sum only when each stored grand
                    ' total equals its four parts.
                    .Rows(index)("DIFF_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(i1_Chenge_ADD_T - i2_ADD_T, False)

                    ' BIKOU is copied as the raw object, so a DBNull stays DBNull.
                    .Rows(index)("BIKOU") = dr("BIKOU")

                    index = index + 1
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' フッター部つかみ項目をセットする
    ''' </summary>
    ''' <param name="p_dsReport">帳票用データ</param>
    ''' <remarks>フッター部分のつかみ項目をセットする</remarks>
    Public Shared Sub createFooter(p_dsReport As DataSet)
        ' REPORT_TABLE must hold at least one row. With none, the first Rows(0) access throws
        ' IndexOutOfRangeException before any footer text is set.
        Try
            ' The five entries are added in a fixed order, 0 to 4. They go to TextBox115 to
            ' TextBox119 in that same order below.
            Dim ArrPrintFoot As New ArrayList
            ' The sum is kept as a Decimal, whose range is far wider than Integer, so the two
            ' amounts can be added without an Integer overflow.
            Dim KanendoTotalGankin As Decimal = 0

            ' Footer figures come from the first row only, which relies on the query repeating the
            ' school-level amounts on every row. Nulls count as zero in this sum, e.g. 1,200,000 +
            ' 300,000 = 1,500,000.
            KanendoTotalGankin = CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"))) + CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU")))

            ' The raw count is joined to the 人 suffix with &, with no number formatting. A count
            ' of 25 prints as "25人".
            ArrPrintFoot.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0)("TARGET_STUDENT_CNT") & "人")
            ' This is the same APPLY_KINGAKU that enters the sum above, shown unmodified.
            ArrPrintFoot.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"), True))
            ' KANENDO_APPLY_KINGAKU is the past-year amount, which getPrintSQL renames from
            ' T_KANENDO_SIKYU_INFO.APPLY_KINGAKU so that it does not clash with the current
            ' APPLY_KINGAKU.
            ArrPrintFoot.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU"), True))
            ArrPrintFoot.Add(clsReportcommon.convReportDispAmount(KanendoTotalGankin, True))
            ' KANENDO_BIKOU goes through ToString first, so DBNull reaches the splitting helper as
            ' an empty string. The helper's result is what TextBox119 shows.
            ArrPrintFoot.Add(clsCommon.GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_BIKOU").ToString, 38, 130, True, ""))

            '-->各パーツにセット
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox115"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintFoot(0).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox116"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintFoot(1).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox117"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintFoot(2).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox118"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintFoot(3).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox119"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrPrintFoot(4).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダー部に必要なデータ取得用SQL取得処理
    ''' </summary>
    ''' <param name="param">printSQL取得用パラメータ</param>
    ''' <remarks>ヘッダー部分の印刷に必要なデータを取得する</remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        Try
            ' Only the SQL text is built and returned; nothing is executed here. The caller runs
            ' the query and supplies the result that createHeader reads.
            Dim sql As New StringBuilder

            ' DISTINCT collapses the per-student join rows into one row per school and settisya
            ' name pair. createHeader reads only Rows(0), so if more than one pair came back, only
            ' the first would be printed.
            sql.AppendLine("SELECT DISTINCT ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")
            sql.AppendLine("FROM ")
            ' These three opening parentheses close one per following join. Adding or removing a
            ' join must change this count.
            sql.AppendLine("((( ")
            ' T_JKSDAITYO_BASE is the driving table. It is not filtered by the param values
            ' itself, so which students appear depends on matches in the two LEFT JOINed
            ' subqueries and on the WHERE below.
            sql.AppendLine("T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            ' MASTERDB must be attached to the connection under this name before the query runs.
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            ' The school master row must match on school ID, school type and course together.
            ' Students with no such master row are dropped by this INNER JOIN.
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU)")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            ' The settisya row is found through the school master's prefecture, settisya class and
            ' settisya ID. A school without a matching settisya row removes its students from the
            ' result.
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            ''''''-->当初
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            ' T_KOUFU exposes CERTIFICATION_ID plus the prefecture, school, course, year and
            ' APPLY_TIMES keys. The outer query uses these to join it to the student and to
            ' T_KOUFU_LAST.
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            sql.AppendLine("T_KOUFUINFO.COURSE, ")
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i = 1 To 12
                sql.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString & ", ")
            Next
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            For i = 1 To 12
                sql.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next
            sql.AppendLine("T_KOJINKOUFUINFO.BIKOU ")
            sql.AppendLine("FROM ")
            ' These five parentheses close one per join inside the subquery, after each of the
            ' first five joins. The last join, to T_KOJINKOUFUGOKEIINFO, has none.
            sql.AppendLine("(((((")
            sql.AppendLine("T_STATE_MANAGE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ")
            ' Each application row is tied to the school-level management record through
            ' SCHOOL_SERIAL_NUMBER, which is what the param filters below act on.
            sql.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")
            ' The confirmation record must match the application on both certification ID and
            ' serial number. Applications without one drop out of T_KOUFU.
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOUFUINFO ")
            ' T_KOUFUINFO must agree with the management record on all five school and year keys,
            ' and with the confirmation record on year and APPLY_TIMES. This pins the school-level
            ' data to one application round.
            sql.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            sql.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            ' This is an INNER JOIN, so a school round with no T_KANENDO_SIKYU_INFO row for the
            ' same keys removes every one of its students from T_KOUFU.
            sql.AppendLine("T_KANENDO_SIKYU_INFO ")
            sql.AppendLine("ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")
            ' The individual amounts are matched by certification, year, and the confirmation
            ' record's SERIAL_NUMBER against APPLY_TIMES. T_KOUFU_LAST uses the same three-key
            ' match, so both sides read T_KOJINKOUFUINFO the same way.
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            ' The monthly sums must exist for the same certification, year and APPLY_TIMES as the
            ' individual amounts. A student without them is not in T_KOUFU.
            sql.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            ' param holds TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE at indexes 0 to 3. Each is
            ' embedded as a quoted literal with single quotes doubled.
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            ' The processing year is compared as a quoted text literal, so stored TARGET_YEAR
            ' values must match its text form.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' When bflg is True, results narrow to one SERIAL_NUMBER. param must then hold a fifth
            ' element, or indexing throws ArgumentOutOfRangeException.
            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')  ")
            End If
            ' Only applications with APPLY_KUBUN '09' form the current side.
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='09') ")
            ' The first parenthesis closes the WHERE group opened above, and the second closes the
            ' derived table opened by "(SELECT".
            sql.AppendLine(")) AS T_KOUFU ")
            ' This ON clause closes the third of the three parentheses opened after FROM.
            sql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU.CERTIFICATION_ID) ")
            ' This subquery covers every year, school and application. Only the ON clause below
            ' narrows it to the one preceding application.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            sql.AppendLine("T_KOUFUINFO.COURSE, ")
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            sql.AppendLine("FROM ")
            ' The subquery joins T_KOUFUINFO to T_KAKUTEIRECORD on year and APPLY_TIMES only, with
            ' no school keys. The school restriction comes only from the outer ON clause comparing
            ' against T_KOUFU.
            sql.AppendLine("(T_KOUFUINFO ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")
            sql.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            sql.AppendLine(") AS T_KOUFU_LAST ")
            ' Every condition after the first compares with a T_KOUFU column, so the previous
            ' round must share the current round's prefecture, school type, school, course and
            ' year.
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFU.TDFK_ID = T_KOUFU_LAST.TDFK_ID) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_SYU = T_KOUFU_LAST.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_ID = T_KOUFU_LAST.SCHOOL_ID) ")
            sql.AppendLine("AND (T_KOUFU.COURSE = T_KOUFU_LAST.COURSE) ")
            sql.AppendLine("AND (T_KOUFU.TARGET_YEAR = T_KOUFU_LAST.TARGET_YEAR) ")
            sql.AppendLine("AND (((T_KOUFU.APPLY_TIMES) - 1) = T_KOUFU_LAST.APPLY_TIMES) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("(")
            ' A student is listed only with CREDIT_FLAG '0' and a row on the current or previous
            ' side.
            sql.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            sql.AppendLine("AND ")
            ' A student needs a match on at least one side to be listed. Rows where both
            ' subqueries failed to match are removed here.
            sql.AppendLine("((T_KOUFU.CERTIFICATION_ID IS NOT NULL) OR (T_KOUFU_LAST.CERTIFICATION_ID IS NOT NULL)) ")
            sql.AppendLine(")")
            sql.AppendLine("ORDER BY ")
            ' Rows are ordered by the school serial number, then by student ID.
            sql.AppendLine("T_KOUFU.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")


            ' The builder is returned unexecuted; the caller owns running it.
            Return sql
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' printSQL取得処理
    ''' </summary>
    ''' <param name="param">printSQL取得用パラメータ</param>
    ''' <remarks>明細に必要なデータを取得する</remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        ' sql is declared outside the Try so that the Return after End Try can see it.
        Dim sql As New StringBuilder
        Try
            ' This query has no DISTINCT, so each joined student and application combination
            ' becomes its own detail row in REPORT_TABLE.
            sql.AppendLine("SELECT ")
            sql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            sql.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            For i = 1 To 12
                sql.AppendLine("T_KOUFU.BASE_" & i.ToString & ", ")
                sql.AppendLine("T_KOUFU.ADDA_" & i.ToString & ", ")
                sql.AppendLine("T_KOUFU.ADDB_" & i.ToString & ", ")
                sql.AppendLine("T_KOUFU.ADDC_" & i.ToString & ", ")
                ' KASAN_KBN_i and JUKYU_STATE_i come from the two LEFT JOINed per-year tables at
                ' the end of the FROM clause. They are NULL when a student has no row there for
                ' the processing year.
                sql.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" & i.ToString & ", ")
                sql.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString & ", ")
            Next

            ' The CHENGE_ aliases keep the current application's totals apart from T_KOUFU_LAST's
            ' DECIDE_* columns, which have the same names. editRecord reads both sets by these
            ' exact names, so renaming either side breaks the difference columns.
            sql.AppendLine("T_KOUFU.DECIDE_BASE_SUM AS CHENGE_DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOUFU.DECIDE_ADDA_SUM AS CHENGE_DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOUFU.DECIDE_ADDB_SUM AS CHENGE_DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOUFU.DECIDE_ADDC_SUM AS CHENGE_DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOUFU.DECIDE_SUM AS CHENGE_DECIDE_SUM, ")
            For i = 1 To 12
                sql.AppendLine("T_KOUFU.SUM_" & i.ToString & ", ")
            Next
            sql.AppendLine("T_KOUFU.BIKOU, ")
            ' The previous round's totals are left unaliased, so they reach REPORT_TABLE as
            ' DECIDE_BASE_SUM and the other DECIDE_* names, which editRecord writes to TOTAL1 to
            ' GRANND_TOTAL.
            sql.AppendLine("T_KOUFU_LAST.DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOUFU_LAST.DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOUFU_LAST.DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOUFU_LAST.DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOUFU_LAST.DECIDE_SUM, ")
            ' These school-level values repeat on every student row, and createFooter reads only
            ' Rows(0).
            sql.AppendLine("T_KOUFU.TARGET_STUDENT_CNT, ")
            sql.AppendLine("T_KOUFU.APPLY_KINGAKU, ")
            sql.AppendLine("T_KOUFU.KANENDO_APPLY_KINGAKU, ")
            ' KANENDO_BIKOU is the last select item and carries no trailing comma. Any column
            ' added after it needs a comma added here.
            sql.AppendLine("T_KOUFU.KANENDO_BIKOU")
            sql.AppendLine("FROM ")
            ' These five opening parentheses close one per following join, after the master joins
            ' and each LEFT JOIN. Adding or removing a join must change this count.
            sql.AppendLine("((((( ")
            ' The driving table and the master joins are the same as in the header query. This
            ' query adds two more LEFT JOINs for the per-year KASAN and status tables.
            sql.AppendLine("T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            ' Same attached MASTERDB database as in the header query.
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU)")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            ''''''-->当初
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            sql.AppendLine("T_KOUFUINFO.COURSE, ")
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            ' SERIAL_NUMBER is exposed so that the outer ORDER BY can sort by
            ' T_KOUFU.SERIAL_NUMBER.
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i = 1 To 12
                sql.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString & ", ")
                sql.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString & ", ")
            Next
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            For i = 1 To 12
                sql.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next
            sql.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")
            ' TARGET_STUDENT_CNT and APPLY_KINGAKU are school-level values from T_KOUFUINFO, so
            ' every student in the same round carries the same figures.
            sql.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")
            sql.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")
            ' These aliases are needed because T_KOUFUINFO.APPLY_KINGAKU and
            ' T_KOJINKOUFUINFO.BIKOU are already selected under those names. Without the aliases
            ' the outer query could not tell them apart.
            sql.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            sql.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")
            sql.AppendLine("FROM ")
            sql.AppendLine("(((((")
            sql.AppendLine("T_STATE_MANAGE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOUFUINFO ")
            sql.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            sql.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            ' This join supplies the past-year amount and remarks that createFooter prints as
            ' KANENDO_APPLY_KINGAKU and KANENDO_BIKOU.
            sql.AppendLine("T_KANENDO_SIKYU_INFO ")
            sql.AppendLine("ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            sql.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            ' The param positions are the same as in getPrintSQL_Header: TDFK_ID, SCHOOL_SYU,
            ' SCHOOL_ID and COURSE at indexes 0 to 3.
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' Same rule as in the header query: param(4) must exist whenever bflg is True.
            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')  ")
            End If
            ' Keep this filter identical to the header query, or header and detail can describe
            ' different sets.
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='09') ")
            ' The first parenthesis closes the WHERE group and the second closes the T_KOUFU
            ' derived table.
            sql.AppendLine(")) AS T_KOUFU ")
            sql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU.CERTIFICATION_ID) ")

            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            sql.AppendLine("T_KOUFUINFO.COURSE, ")
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            sql.AppendLine("FROM ")
            ' This T_KOUFU_LAST subquery has the same shape as in the header query, so the header
            ' and detail pair the same previous round.
            sql.AppendLine("(T_KOUFUINFO ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")
            sql.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            sql.AppendLine(") AS T_KOUFU_LAST ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFU.TDFK_ID = T_KOUFU_LAST.TDFK_ID) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_SYU = T_KOUFU_LAST.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_ID = T_KOUFU_LAST.SCHOOL_ID) ")
            sql.AppendLine("AND (T_KOUFU.COURSE = T_KOUFU_LAST.COURSE) ")
            sql.AppendLine("AND (T_KOUFU.TARGET_YEAR = T_KOUFU_LAST.TARGET_YEAR) ")
            ' T_KOUFU_LAST is the application one round earlier for the same prefecture, school
            ' type, school, course and year. For example, a current APPLY_TIMES of 3 pairs with 2.
            ' A first application looks for 0, and when nothing matches, its totals come back
            ' NULL.
            sql.AppendLine("AND (((T_KOUFU.APPLY_TIMES) - 1) = T_KOUFU_LAST.APPLY_TIMES) ")
            ' This parenthesis closes the fourth of the five opened after FROM, wrapping the joins
            ' so far before the KASAN join.
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN ")
            ' This is a LEFT JOIN, so a missing KASAN row keeps the student and gives NULL
            ' KASAN_KBN_1 to KASAN_KBN_12. editRecord then passes those to the conversion helper
            ' as empty strings.
            sql.AppendLine("T_JKSDAITYO_KASAN AS T_JKSDAITYO_KASAN ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            ' The year filter sits in the ON clause rather than WHERE. Students without a row for
            ' the processing year still appear, with NULL KASAN_KBN values.
            sql.AppendLine("AND ((T_JKSDAITYO_KASAN.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(" ")
            ' This parenthesis closes the fifth and last of the opening parentheses.
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN ")
            ' The status table is the last join, so no closing parenthesis follows it.
            sql.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            ' Same placement as above. A student with no status row for the year keeps a NULL
            ' JUKYU_STATE instead of being dropped.
            sql.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(" ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("(")
            ' CREDIT_FLAG is compared with the text '0'. Students with any other value, or NULL,
            ' are excluded.
            sql.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            sql.AppendLine("AND ")
            sql.AppendLine("((T_KOUFU.CERTIFICATION_ID IS NOT NULL) OR (T_KOUFU_LAST.CERTIFICATION_ID IS NOT NULL)) ")
            sql.AppendLine(")")
            sql.AppendLine("ORDER BY ")
            ' This order fixes the detail row order that editRecord copies. It also decides which
            ' row createFooter reads as Rows(0).
            sql.AppendLine("T_KOUFU.SERIAL_NUMBER,")
            ' Within one serial number, rows follow the student's certification ID, which gives a
            ' repeatable order for the detail lines.
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try
        ' This line is reached only when no exception was thrown, so the caller never receives a
        ' partly built query.
        Return sql
    End Function

End Class
