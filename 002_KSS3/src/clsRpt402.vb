''' <summary>
''' All members are Shared. The class builds the report's data table, header, footer and query text,
''' and writes to the report held in clsReportcommon.srReport.
''' </summary>
Public Class clsRpt402

    Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' This value is shared across the whole process. getReportSyu copies whatever it holds at the
    ''' time of the call.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer

    ''' <summary>
    ''' レポートファイル選択処理
    ''' </summary>
    ''' <param name="ReportSyu">レポートタイプ</param>
    ''' <param name="SelectedReport">選択したレポート</param>
    ''' <param name="SchoolShu">学校種別</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, _
               ByVal SchoolShu As String)
        ' ReportSyu is always overwritten with REPORT_TYPE. SelectedReport changes only for the
        ' four codes below and otherwise keeps the caller's value.
        Try
            ReportSyu = REPORT_TYPE
            ' Codes 01 and 04 share one template.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki40-2.rpx" ''国立
            ElseIf SchoolShu = "02" Then ''県立
                SelectedReport = "KenrituYoshiki40-2.rpx"
            ElseIf SchoolShu = "03" Then ''市立
                SelectedReport = "ItirituYoshiki40-2.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダ作成
    ''' </summary>
    ''' <param name="dsReportHeader">ヘッダデータセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            Dim arrHeader As New ArrayList
            ' Indexes 0 to 2 are read back below in this order, so the Add order must stay
            ' operator name, school name, year. Only row 0 of HEADER_TABLE is used, and an empty
            ' table throws.
            arrHeader.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SETTISYA_NAME").ToString())
            arrHeader.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString())
            ' The year comes from the processing year in clsDefine, not from the dataset.
            arrHeader.Add(clsWarekiCommon.str2YyWareki(clsDefine._intShoriNendo, clsWarekiCommon.enYearType.e03GanYaerDo))

            ''コントロールへの値設定
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(0).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(1).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("Label1"), GrapeCity.ActiveReports.SectionReportModel.Label).Text = arrHeader(2).ToString

            ''罫線
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            ' These names are looked up in whichever template getReportSyu picked. Each of the
            ' three templates must contain every control listed here and below, whose top and
            ' bottom borders are drawn in white.
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label19"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label20"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label10"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox55"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox50"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox33"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox51"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox34"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox52"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox35"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox53"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox36"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox54"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox40"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox159"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox167"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White

            ''GroupFooter1部分
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox241"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            ' The same rule applies to the controls in the GroupFooter1 section.
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox251"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("Label33"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = Color.White

            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox289"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox199"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox176"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox224"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox272"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox177"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox245"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox200"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox229"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox253"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox179"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox233"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox225"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox283"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox284"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = Color.White

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' レコード編集
    ''' </summary>
    ''' <param name="dsReport">印刷対象レコード</param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        ' This builds REPORT_TABLE_CNV inside dsReport from REPORT_TABLE, one output row per input
        ' row, with every value stored as display text. Calling it twice on the same DataSet fails
        ' because a table with that name already exists.
        Try
            Dim intRecCnt As Integer
            Dim decKagetsu As Decimal
            ' The arrays are declared with upper bound 12, so each has 13 elements. Months 1 to 12
            ' use indexes 0 to 11.
            Dim bflgKagetsuSet(12) As Boolean
            Dim decKagetsuSum(12) As Decimal
            Dim intGoukeiSetumeiBase As Integer = 0
            Dim intGoukeiSetumeiAddA As Integer = 0
            Dim intGoukeiSetumeiAddB As Integer = 0
            Dim intGoukeiSetumeiAddC As Integer = 0
            Dim intGoukeiSetumeiSum As Integer = 0
            Dim intGoukeiBase As Integer = 0
            Dim intGoukeiAddA As Integer = 0
            Dim intGoukeiAddB As Integer = 0
            Dim intGoukeiAddC As Integer = 0
            Dim intGoukeiSum As Integer = 0
            decKagetsu = 0

            ''データセット定義
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            ''受給者証番号
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CERTIFICATION_ID", GetType(String)))
            ''氏名
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("NAME", GetType(String)))
            ''加算単位数/F/J
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))
            ''支給単位数/F/J
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CREDIT_REDUCE_FEES_CNV", GetType(String)))
            ''上限管理事業所単位数/F/J
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("UNIT_GENDO_CNV", GetType(String)))
            ''備考
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("BIKOU", GetType(String)))
            ''提供開始月
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("REGISTER_START_1", GetType(String)))
            ''提供期間
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("REGISTER_KIKAN_1", GetType(String)))
            ''提供単位数
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("REGISTER_UNIT_1", GetType(String)))

            ''月ごとの設定
            For kagetsu As Integer = 1 To 12
                ''金額
                ''利用日数
                ''サービス提供実施日数
                For cnt As Integer = 1 To 8
                    ' Column names combine the month number and the slot, for example 4MONTH_3 for
                    ' kagetsu 4 and cnt 3. Twelve months of eight slots plus a total give 108
                    ' columns.
                    IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(kagetsu.ToString() + "MONTH_" + cnt.ToString(), GetType(String)))
                Next

                ''合計
                IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(kagetsu.ToString() + "MONTH_TOTAL", GetType(String)))

            Next

            ''保護者ごと
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("TOTAL1", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("TOTAL2", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("TOTAL3", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("TOTAL4", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("GRANND_TOTAL", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CHENGE_TOTAL1", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CHENGE_TOTAL2", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CHENGE_TOTAL3", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CHENGE_TOTAL4", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("CHENGE_GRANND_TOTAL", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("DIFF_TOTAL1", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("DIFF_TOTAL2", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("DIFF_TOTAL3", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("DIFF_TOTAL4", GetType(String)))
            IsDBNull((dsReport.Tables(C_REPORT_TABLE)).Columns.Add("DIFF_GRANND_TOTAL", GetType(String)))

            Dim intIdx As Integer = 0
            Dim strCurid As String = ""
            With dsReport.Tables(C_REPORT_TABLE)
                ' Output rows are added in input order, so intIdx always points at the row just
                ' added.
                For Each rowData As DataRow In dsReport.Tables("REPORT_TABLE").Rows
                    .Rows.Add()
                    .Rows(intIdx)("CERTIFICATION_ID") = rowData("CERTIFICATION_ID") ''INDEX
                    .Rows(intIdx)("NAME") = rowData("NAME") ''氏名
                    .Rows(intIdx)("CREDIT_UNIT_FEES_CNV") = clsReportcommon.convReportDispAmount(rowData("CREDIT_UNIT_FEES"), True)
                    .Rows(intIdx)("CREDIT_REDUCE_FEES_CNV") = clsReportcommon.convReportDispAmount(rowData("CREDIT_REDUCE_FEES"), True)
                    .Rows(intIdx)("UNIT_GENDO_CNV") = clsReportcommon.convReportDispAmount(rowData("UNIT_GENDO"), True)
                    If clsCommon.CheckSetValue(rowData("START_YM")) Then
                        ' Only the month number of START_YM is kept, and the value must convert
                        ' with CDate. When START_YM is not set, the column stays null.
                        .Rows(intIdx)("REGISTER_START_1") = CDate(rowData("START_YM")).Month ''提供開始月
                    End If
                    .Rows(intIdx)("REGISTER_KIKAN_1") = rowData("REGISTER_KIKAN") ''提供期間
                    .Rows(intIdx)("REGISTER_UNIT_1") = rowData("UNITS") ''提供単位数

                    ' Monthly sums and flags are reset only when the certification ID differs from
                    ' the previous row's. This depends on the query's ORDER BY keeping each
                    ' student's rows together. If one student's rows were separated, each run
                    ' would start again from zero and print partial totals.
                    If Not strCurid.Equals(rowData("CERTIFICATION_ID").ToString) Then
                        For setsumeiCnt As Integer = 1 To 12
                            decKagetsuSum(setsumeiCnt - 1) = 0
                            bflgKagetsuSet(setsumeiCnt - 1) = False
                        Next
                    End If
                    strCurid = rowData("CERTIFICATION_ID")


                    ''月ごとの設定
                    For i As Integer = 1 To 12
                        ''単位数を算定
                        If clsCommon.CheckSetValue(rowData("GROUP_FEES_AMOUNT_" + i.ToString)) Then
                            ' The source columns are indexed by i, while the target column's month
                            ' comes from funcGetMonth(i). The value is group fees minus reduction,
                            ' for example 12000 minus 3000 gives 9000. When the fees are set, the
                            ' reduction must also convert to a number.
                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_1") = clsReportcommon.convReportDispFloorAmountComma(CDec(rowData("GROUP_FEES_AMOUNT_" + i.ToString)) - CDec(rowData("GROUP_REDUCE_AMOUNT_" + i.ToString)), True)
                        Else
                            ' When the fees are not set, the raw value goes to the formatter
                            ' unchanged and the reduction is not read.
                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_1") = clsReportcommon.convReportDispFloorAmountComma(rowData("GROUP_FEES_AMOUNT_" + i.ToString), True)
                        End If
                        If clsCommon.CheckSetValue(rowData("FEES_AMOUNT_" + i.ToString)) Then
                            ' MONTH_3 comes from the student's detail amounts, not the group's.
                            ' CInt rounds each side to a whole number first, with halves going to
                            ' the even number, so 1500.5 minus 0 gives 1500.
                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_3") = clsReportcommon.convReportDispAmountComma(CInt(rowData("FEES_AMOUNT_" + i.ToString)) - CInt(rowData("REDUCE_AMOUNT_" + i.ToString)), True)
                        Else

                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_3") = clsReportcommon.convReportDispAmountComma(rowData("FEES_AMOUNT_" + i.ToString), True)
                        End If

                        ''加月計算
                        If clsCommon.CheckSetValue(rowData("UNIT_GENDO")) = False Or _
                            clsCommon.CheckSetValue(rowData("REGISTER_KIKAN")) = False Or _
                            clsCommon.CheckSetValue(rowData("CREDIT_REGISTER_UNITS")) = False Then
                        Else
                            ''上限管理事業所単位/提供期間/登録単位
                            decKagetsu = clsCalcCommon.funcGetSikyuGendogakuTsuki(rowData("UNIT_GENDO"), rowData("REGISTER_KIKAN"), rowData("CREDIT_REGISTER_UNITS"))

                            ' The three limit inputs belong to the row, not the month. A row that
                            ' has all three flags all twelve months and adds the same decKagetsu
                            ' to every month that has group fees. A flagged month stays flagged
                            ' for the student's later rows, so it still prints the running sum
                            ' when those rows lack the inputs.
                            bflgKagetsuSet(i - 1) = True
                            If clsCommon.CheckSetValue(rowData("GROUP_FEES_AMOUNT_" + i.ToString)) Then
                                ' Sums carry over between consecutive rows of the same student,
                                ' one row per group. They are cleared only when the certification
                                ' ID changes. If two groups give 2 and 3 for a month, the first
                                ' row prints 2 and the second prints 5, so the student's last row
                                ' holds the full total.
                                decKagetsuSum(i - 1) += decKagetsu
                            End If
                        End If

                        If bflgKagetsuSet(i - 1) = True Then
                            ' The cell is empty only when no row of this student so far had all
                            ' three limit inputs. A flagged month with no group fees prints the
                            ' sum so far, which may be 0.
                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_4") = clsReportcommon.convReportDispAmountComma(decKagetsuSum(i - 1), True)
                        Else
                            .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_4") = ""
                        End If

                        ''加算内容か計画外サービスの場合は0を入れない
                        .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_5") = clsCommon.ConvNullToZeroByJukyuStatus(rowData("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispZeroAmountComma(rowData("BASE_" + i.ToString), True), "", "")
                        ''加月計算算定
                        .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_6") = clsCommon.ConvNullToZeroByJukyuStatus(rowData("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispZeroAmountComma(rowData("ADDA_" + i.ToString), True), rowData("KASAN_KBN_" + i.ToString()).ToString(), "3")
                        ''加算内容か計画外サービスの場合は0を入れない
                        .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_7") = clsCommon.ConvNullToZeroByJukyuStatus(rowData("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispZeroAmountComma(rowData("ADDB_" + i.ToString), True), rowData("KASAN_KBN_" + i.ToString()).ToString(), "4")
                        ''加算内容か計画外サービスの場合は0を入れない
                        .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_8") = clsCommon.ConvNullToZeroByJukyuStatus(rowData("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispZeroAmountComma(rowData("ADDC_" + i.ToString), True), rowData("KASAN_KBN_" + i.ToString()).ToString(), "5")
                        ''合計
                        .Rows(intIdx)(clsReportcommon.funcGetMonth(i).ToString() + "MONTH_TOTAL") = clsCommon.ConvNullToZeroByJukyuStatus(rowData("JUKYU_STATE_" + i.ToString).ToString(), clsReportcommon.convReportDispZeroAmountComma(rowData("SUM_" + i.ToString), True), "", "")

                    Next

                    ''保護者ごとの設定
                    .Rows(intIdx)("CHENGE_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(rowData("CHENGE_DECIDE_BASE_SUM"), False)
                    .Rows(intIdx)("CHENGE_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(rowData("CHENGE_DECIDE_ADDA_SUM"), False)
                    .Rows(intIdx)("CHENGE_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(rowData("CHENGE_DECIDE_ADDB_SUM"), False)
                    .Rows(intIdx)("CHENGE_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(rowData("CHENGE_DECIDE_ADDC_SUM"), False)
                    .Rows(intIdx)("CHENGE_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(rowData("CHENGE_DECIDE_SUM"), False)
                    ' The plain TOTAL columns show the previous application's sums. The CHENGE_
                    ' columns above show the current application's sums.
                    .Rows(intIdx)("TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(rowData("DECIDE_BASE_SUM"), False)
                    .Rows(intIdx)("TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(rowData("DECIDE_ADDA_SUM"), False)
                    .Rows(intIdx)("TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(rowData("DECIDE_ADDB_SUM"), False)
                    .Rows(intIdx)("TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(rowData("DECIDE_ADDC_SUM"), False)
                    .Rows(intIdx)("GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(rowData("DECIDE_SUM"), False)

                    ' These are cleared for every row. The If statements below assign only when a
                    ' value is set, so without the reset the previous row's amounts would leak
                    ' into this row's differences.
                    intGoukeiSetumeiBase = 0
                    intGoukeiSetumeiAddA = 0
                    intGoukeiSetumeiAddB = 0
                    intGoukeiSetumeiAddC = 0
                    intGoukeiSetumeiSum = 0
                    intGoukeiBase = 0
                    intGoukeiAddA = 0
                    intGoukeiAddB = 0
                    intGoukeiAddC = 0
                    intGoukeiSum = 0

                    ' Each sum is copied only when set and otherwise stays 0. A missing side
                    ' therefore makes the difference equal to the other side: a current 50000 with
                    ' no previous application gives 50000, and the reverse gives -50000. The
                    ' assignment converts to Integer, so fractions are rounded with halves going
                    ' to the even number before subtracting. A value outside the Integer range
                    ' throws.
                    If clsCommon.CheckSetValue(rowData("CHENGE_DECIDE_BASE_SUM")) Then intGoukeiSetumeiBase = rowData("CHENGE_DECIDE_BASE_SUM")
                    If clsCommon.CheckSetValue(rowData("CHENGE_DECIDE_ADDA_SUM")) Then intGoukeiSetumeiAddA = rowData("CHENGE_DECIDE_ADDA_SUM")
                    If clsCommon.CheckSetValue(rowData("CHENGE_DECIDE_ADDB_SUM")) Then intGoukeiSetumeiAddB = rowData("CHENGE_DECIDE_ADDB_SUM")
                    If clsCommon.CheckSetValue(rowData("CHENGE_DECIDE_ADDC_SUM")) Then intGoukeiSetumeiAddC = rowData("CHENGE_DECIDE_ADDC_SUM")
                    If clsCommon.CheckSetValue(rowData("CHENGE_DECIDE_SUM")) Then intGoukeiSetumeiSum = rowData("CHENGE_DECIDE_SUM")
                    If clsCommon.CheckSetValue(rowData("DECIDE_BASE_SUM")) Then intGoukeiBase = rowData("DECIDE_BASE_SUM")
                    If clsCommon.CheckSetValue(rowData("DECIDE_ADDA_SUM")) Then intGoukeiAddA = rowData("DECIDE_ADDA_SUM")
                    If clsCommon.CheckSetValue(rowData("DECIDE_ADDB_SUM")) Then intGoukeiAddB = rowData("DECIDE_ADDB_SUM")
                    If clsCommon.CheckSetValue(rowData("DECIDE_ADDC_SUM")) Then intGoukeiAddC = rowData("DECIDE_ADDC_SUM")
                    If clsCommon.CheckSetValue(rowData("DECIDE_SUM")) Then intGoukeiSum = rowData("DECIDE_SUM")
                    ''差額・基本
                    .Rows(intIdx)("DIFF_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(intGoukeiSetumeiBase - intGoukeiBase, False)
                    ''差額・加算A
                    .Rows(intIdx)("DIFF_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(intGoukeiSetumeiAddA - intGoukeiAddA, False)
                    ''差額・加算B
                    .Rows(intIdx)("DIFF_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(intGoukeiSetumeiAddB - intGoukeiAddB, False)
                    ''差額・加算C
                    .Rows(intIdx)("DIFF_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(intGoukeiSetumeiAddC - intGoukeiAddC, False)
                    ''差額　合計
                    .Rows(intIdx)("DIFF_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(intGoukeiSetumeiSum - intGoukeiSum, False)
                    ''備考
                    .Rows(intIdx)("BIKOU") = rowData("BIKOU") ''備考

                    ''データテーブルの行インデックス加算
                    intIdx += 1

                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' フッダ作成
    ''' </summary>
    ''' <param name="p_dsReport">印刷データセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createFooter(ByVal p_dsReport As DataSet)
        ' Footer values are read from the first row only, and an empty REPORT_TABLE throws.
        Try
            Dim arrHeader As New ArrayList
            Dim decApply_Summary As Decimal
            decApply_Summary = 0

            ' Nulls count as zero. For example, 120000 this month plus 30000 from prior years
            ' gives 150000, and a missing prior-year amount leaves 120000.
            decApply_Summary = CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"))) _
                             + CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU")))

            ''1行目
            ''対象者数
            arrHeader.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0)("TARGET_STUDENT_CNT") & "人")
            ' arrHeader indexes 0 to 4 are written to TextBox105 to TextBox109 in that order.
            ' Inserting an item shifts every later box.
            arrHeader.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"), True))           ''　当月支給額
            arrHeader.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU"), True))   ''　過年度請求額
            arrHeader.Add(clsReportcommon.convReportDispAmount(decApply_Summary, True))                                                     ''　請求額合計

            ''備考
            arrHeader.Add(clsCommon.GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_BIKOU").ToString, 38, 130, True, ""))

            ''コントロールへの値設定　
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox105"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(0).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox106"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(1).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox107"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(2).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox108"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(3).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox109"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arrHeader(4).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' 印刷SQL取得（ヘッダー）
    ''' </summary>
    ''' <param name="param">検索条件リスト</param>
    ''' <param name="bflg">出力モード</param>
    ''' <returns>印刷SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' This uses the same joins and filters as getPrintSQL but selects only the names for the
        ' header. Any change to which students are selected has to be made in both queries.
        Try
            Dim strSQL As New System.Text.StringBuilder
            ''SELECT
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")
            ''FROM
            strSQL.AppendLine("FROM ")
            ' There are six opening parentheses, one closed after each join to the three masters,
            ' T_KOUFU, T_KOUFU_LAST and T_JKSDAITYO_DETAIL. T_GROUP, the last join, needs none, so
            ' adding a join means adding one here.
            strSQL.AppendLine("(((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            strSQL.AppendLine("ON (M_SCHOOL.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (M_SCHOOL.COURSE = M_GENDO.COURSE)) ")
            strSQL.AppendLine("LEFT JOIN ")
            ''T_KOU内副
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU ")
            ''FROM-1
            strSQL.AppendLine("FROM ")
            ' There are five parentheses, one closed after each of the first five joins. The last
            ' join, to T_KOJINKOUFUGOKEIINFO, needs none. The WHERE group and the subquery are
            ' closed together on the line that names T_KOUFU.
            strSQL.AppendLine("((((( ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            ' The state record's SERIAL_NUMBER is matched to the application's
            ' SCHOOL_SERIAL_NUMBER. The application's own SERIAL_NUMBER is used in the next join
            ' to T_KAKUTEIRECORD.
            strSQL.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            ' The decision record's SERIAL_NUMBER is matched to the per-student APPLY_TIMES.
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            ''WHERE
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' Parameters 0 to 3 are written as quoted literals with any single quotes doubled. The
            ' year comes from clsDefine._intShoriNendo, not from param.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" + param(0).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + param(1).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + param(2).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + param(3).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' When bflg is set, the current application is narrowed to the SERIAL_NUMBER in
            ' param(4). param(4) is read only in that case, so a four-item list is enough
            ' otherwise.
            If bflg Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" + param(4).ToString.Replace("'", "''") + "')  ")
            End If

            ' Only applications with this APPLY_KUBUN feed T_KOUFU. The T_KOUFU_LAST subquery has
            ' no such filter.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='09') ")
            strSQL.AppendLine(")) AS T_KOUFU ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU.CERTIFICATION_ID) ")
            strSQL.AppendLine("LEFT JOIN ")

            ''T_KOU内副
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            ''FROM
            strSQL.AppendLine("FROM ")
            ' This subquery does not restrict the school or year on its own. It is narrowed only
            ' by the ON conditions that follow it.
            strSQL.AppendLine("(T_KOUFUINFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine(") AS T_KOUFU_LAST ")
            ''ON
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.TDFK_ID = T_KOUFU_LAST.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.SCHOOL_SYU = T_KOUFU_LAST.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFU.SCHOOL_ID = T_KOUFU_LAST.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.COURSE = T_KOUFU_LAST.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFU.TARGET_YEAR = T_KOUFU_LAST.TARGET_YEAR) ")
            ' The previous application is the one whose APPLY_TIMES is one less than the current
            ' row's, so round 3 pairs with round 2. These conditions compare against T_KOUFU's
            ' columns, so T_KOUFU_LAST is filled only on rows where T_KOUFU is filled.
            strSQL.AppendLine("AND (((T_KOUFU.APPLY_TIMES) - 1) = T_KOUFU_LAST.APPLY_TIMES)) ")

            strSQL.AppendLine("LEFT JOIN ")

            ''T_JKSDAITYO_DETAIL
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            ' The year filter is in the ON clause rather than WHERE. Students without a detail row
            ' for the year are therefore kept, with null detail columns.
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")

            strSQL.AppendLine("LEFT JOIN ")
            ''グループデータ
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" + i.ToString + ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            strSQL.AppendLine("WHERE ")
            ' This yields one row per group of the student. A student with three groups gets three
            ' report rows, each repeating the student's application amounts and totals.
            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) AS T_GROUP ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            ' Only students with CREDIT_FLAG '1' are listed, and only those with a current or
            ' previous application row.
            strSQL.AppendLine("(((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine("AND ( ")
            strSQL.AppendLine("(T_KOUFU.CERTIFICATION_ID IS NOT NULL) OR (T_KOUFU_LAST.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine(")) ")
            ''ORDER BY
            strSQL.AppendLine("ORDER BY ")
            ' Sorting by CERTIFICATION_ID after SERIAL_NUMBER keeps each student's rows adjacent,
            ' which editRecord needs for its per-student sums. GROUP_ID sets the order in which
            ' the groups add up.
            strSQL.AppendLine("T_KOUFU.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")


            getPrintSQL_Header = strSQL

        Catch ex As Exception
            Throw ex
        End Try
        Return getPrintSQL_Header
    End Function

    ''' <summary>
    ''' 印刷SQL取得
    ''' </summary>
    ''' <param name="param">検索条件リスト</param>
    ''' <param name="bflg">出力モード</param>
    ''' <returns>印刷SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' Every column that editRecord and createFooter read from REPORT_TABLE must appear in this
        ' select list under the exact name used there.
        Dim strSQL As New System.Text.StringBuilder
        Try
            ''SELECT
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_REDUCE_FEES, ")
            strSQL.AppendLine("M_GENDO.UNIT_GENDO, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOUFU.BASE_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOUFU.ADDA_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOUFU.ADDB_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOUFU.ADDC_" + i.ToString + ", ")
                strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" + i.ToString + ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" + i.ToString + ", ")
            Next

            ' The current application's sums get the CHENGE_ prefix because the previous
            ' application's sums below share the same column names. editRecord reads both sets by
            ' these exact names.
            strSQL.AppendLine("T_KOUFU.DECIDE_BASE_SUM AS CHENGE_DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOUFU.DECIDE_ADDA_SUM AS CHENGE_DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOUFU.DECIDE_ADDB_SUM AS CHENGE_DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOUFU.DECIDE_ADDC_SUM AS CHENGE_DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOUFU.DECIDE_SUM AS CHENGE_DECIDE_SUM, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOUFU.SUM_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_KOUFU.BIKOU, ")
            ' These stay unaliased and come back as DECIDE_BASE_SUM and so on. editRecord reads
            ' those names for TOTAL1 to GRANND_TOTAL and for the previous side of each difference.
            strSQL.AppendLine("T_KOUFU_LAST.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOUFU_LAST.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOUFU_LAST.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOUFU_LAST.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOUFU_LAST.DECIDE_SUM, ")

            'グループ情報
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.FEES_AMOUNT_" + i.ToString + ", ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.REDUCE_AMOUNT_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_GROUP.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP.START_YM, ")
            strSQL.AppendLine("T_GROUP.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP.UNITS, ")

            For i As Integer = 1 To 12
                ' Group-level amounts get the GROUP_ prefix so they do not clash with
                ' T_JKSDAITYO_DETAIL's FEES_AMOUNT_ and REDUCE_AMOUNT_ columns selected above.
                ' editRecord fills MONTH_1 from the GROUP_ columns and MONTH_3 from the plain
                ' ones.
                strSQL.AppendLine("T_GROUP.FEES_AMOUNT_" + i.ToString + " AS GROUP_FEES_AMOUNT_" + i.ToString + ", ")
                strSQL.AppendLine("T_GROUP.REDUCE_AMOUNT_" + i.ToString + " AS GROUP_REDUCE_AMOUNT_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_GROUP.CREDIT_REGISTER_UNITS, ")

            ' These school-level values repeat on every row that has a current application.
            ' createFooter reads them from the first row.
            strSQL.AppendLine("T_KOUFU.TARGET_STUDENT_CNT, ")
            strSQL.AppendLine("T_KOUFU.APPLY_KINGAKU, ")
            strSQL.AppendLine("T_KOUFU.KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_KOUFU.KANENDO_BIKOU")

            ''FROM
            strSQL.AppendLine("FROM ")
            ' There are eight opening parentheses, one for each join closed below: the three
            ' masters, T_KOUFU, T_KOUFU_LAST, T_JKSDAITYO_DETAIL, T_GROUP and T_JKSDAITYO_KASAN.
            ' Adding or removing a join means changing this count.
            strSQL.AppendLine("(((((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            strSQL.AppendLine("ON (M_SCHOOL.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (M_SCHOOL.COURSE = M_GENDO.COURSE)) ")
            strSQL.AppendLine("LEFT JOIN ")
            ''T_KOU内副
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" + i.ToString + ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")
            ' These are renamed so they do not clash with T_KOUFUINFO.APPLY_KINGAKU and
            ' T_KOJINKOUFUINFO.BIKOU. createFooter reads them as KANENDO_APPLY_KINGAKU and
            ' KANENDO_BIKOU.
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")

            ''FROM-1
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("((((( ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            ''WHERE-1
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" + param(0).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + param(1).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + param(2).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + param(3).ToString.Replace("'", "''") + "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            If bflg Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" + param(4).ToString.Replace("'", "''") + "')  ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='09') ")
            strSQL.AppendLine(")) AS T_KOUFU ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU.CERTIFICATION_ID) ")
            strSQL.AppendLine("LEFT JOIN ")
            ''T_KOU内副
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            ''FROM
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(T_KOUFUINFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine(") AS T_KOUFU_LAST ")
            ''ON
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.TDFK_ID = T_KOUFU_LAST.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.SCHOOL_SYU = T_KOUFU_LAST.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFU.SCHOOL_ID = T_KOUFU_LAST.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFU.COURSE = T_KOUFU_LAST.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFU.TARGET_YEAR = T_KOUFU_LAST.TARGET_YEAR) ")
            ' Same pairing as the header query: APPLY_TIMES 3 joins 2, and a row with a null
            ' T_KOUFU also gets a null T_KOUFU_LAST.
            strSQL.AppendLine("AND (((T_KOUFU.APPLY_TIMES) - 1) = T_KOUFU_LAST.APPLY_TIMES)) ")
            strSQL.AppendLine("LEFT JOIN ")
            ''T_JKSDAITYO_DETAIL
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")
            strSQL.AppendLine("LEFT JOIN ")
            ''グループデータ
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" + i.ToString + ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" + i.ToString + ", ")
            Next
            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            ''WHERE-2
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) AS T_GROUP ")
            ''ON-1
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID ")
            strSQL.AppendLine(") ")
            ''LEFT JOIN-1
            ''T_JKSDAITYO_KASAN
            strSQL.AppendLine("LEFT JOIN ")
            ' The year condition sits in the ON clause, so students without an addition row for
            ' the year are kept and their KASAN_KBN columns are null.
            strSQL.AppendLine("T_JKSDAITYO_KASAN AS T_JKSDAITYO_KASAN ")
            ''ON-1
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            ''AND-1-1
            strSQL.AppendLine("AND ((T_JKSDAITYO_KASAN.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(" ")
            ''T_JKSDAITYO_STATE
            ''LEFT JOIN-2
            strSQL.AppendLine(") ")
            strSQL.AppendLine("LEFT JOIN ")
            ' As with the addition table, students without a state row for the year are kept and
            ' their JUKYU_STATE columns are null.
            strSQL.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            ''ON-2
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            ''AND-2-1
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(" ")
            ''WHERE
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine("AND ( ")
            strSQL.AppendLine("(T_KOUFU.CERTIFICATION_ID IS NOT NULL) OR (T_KOUFU_LAST.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine(")) ")
            ''ORDER BY
            strSQL.AppendLine("ORDER BY ")
            ' Keep this order in step with the header query and with editRecord's per-student
            ' accumulation.
            strSQL.AppendLine("T_KOUFU.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")
            getPrintSQL = strSQL
        Catch ex As Exception
            Throw ex
        End Try
    End Function


End Class
