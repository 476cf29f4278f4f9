' Builds one report from the database: it picks the layout file for a school type and builds the
' SQL for the header and detail rows. It then reshapes the detail rows into a display table and
' writes header and footer text straight into the shared report object clsReportcommon.srReport.
' Both SQL builders take their filter values from the shared clsReportcommon.param1 and
' clsDefine._intShoriNendo, so those must be set before either query is built. editRecord expects
' the query result in a DataSet table named REPORT_TABLE and adds REPORT_TABLE_CNV beside it, and
' createFooter reads the first row of that same REPORT_TABLE. createHeader and createFooter only
' work once srReport holds a layout that contains every section and control name they address.
Imports GrapeCity.ActiveReports
Imports System.Text

''' <summary>
''' Every member is Shared, so the class keeps no per-instance state; what it reads and writes lives
''' in REPORT_TYPE and in the shared members of clsReportcommon and clsDefine.
''' </summary>
Public Class clsRpt432

#Region "定数"
    ''' <summary>
    ''' Name of the table editRecord adds to the caller's DataSet; calling editRecord a second time
    ''' on the same DataSet would add a second table with this name, which the DataTableCollection
    ''' rejects with an exception.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Report kind handed back by getReportSyu; it starts at 0, and because it is Public Shared any
    ''' code can change it for every later call.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0
#End Region
#Region "プロシージャ"
    ''' <summary>
    ''' 帳票種別取得
    ''' </summary>
    ''' <param name="ReportSyu"></param>
    ''' <param name="SelectedReport"></param>
    ''' <param name="SchoolShu"></param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        ' Copies REPORT_TYPE out and chooses the layout file from SchoolShu: "01" and "04" share
        ' one file, while "02" and "03" each have their own. Any other code, including Nothing or
        ' an empty string, matches no branch and leaves SelectedReport holding whatever the caller
        ' passed in.
        Try
            ReportSyu = REPORT_TYPE

            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki43-2.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki43-2.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki43-2.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' 帳票ヘッダデータ作成
    ''' </summary>
    ''' <param name="dsReportHeader"></param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As Data.DataSet)
        'ByRefにした帳票データ、データセットに格納
        Try
            ' Collects the three header strings in the order the assignments below read back by
            ' index: 0 is SETTISYA_NAME, 1 is SCHOOL_NAME, 2 is the year text. Only row 0 of
            ' HEADER_TABLE is read, so that table must hold at least one row; an empty table makes
            ' Rows(0) throw, and the Catch rethrows it.
            Dim lstAd As New ArrayList

            lstAd.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SETTISYA_NAME").ToString())
            lstAd.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString())
            ' The year does not come from the header row but from the shared processing year
            ' clsDefine._intShoriNendo, turned into text by clsWarekiCommon.str2YyWareki in the
            ' e03GanYaerDo format.
            lstAd.Add(clsWarekiCommon.str2YyWareki(clsDefine._intShoriNendo, clsWarekiCommon.enYearType.e03GanYaerDo))

            ''県担県市立表示
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstAd.Item(0).ToString
            ''学校名表示
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstAd.Item(1).ToString
            ''年度表示
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("Label1"), GrapeCity.ActiveReports.SectionReportModel.Label).Text = lstAd.Item(2).ToString

            ' From here on no text changes: the top border, and for TextBox5 and TextBox6 also the
            ' bottom border, of each listed control is drawn in white so the line does not show on
            ' a white page. Each name must exist in the given section of the loaded layout, and
            ' the cast must match the control's real type, TextBox or Label, or the line fails.
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = System.Drawing.Color.White

            ' Label19 and Label20 are Label controls, so they are cast to Label rather than
            ' TextBox before their top border is whitened.
            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label19"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label20"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("Label10"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox55"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox50"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox33"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox51"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox34"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox52"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox35"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox53"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox36"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox54"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox40"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox159"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox167"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            ' Same border whitening for the GroupFooter1 section; Sections and Controls look items
            ' up by name, so a renamed section or control in the layout breaks these lines.
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox241"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox251"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("Label33"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox289"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox199"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox176"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox224"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox272"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox177"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox245"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox200"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox229"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox253"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox179"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox233"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox225"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White


            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox283"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox284"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' データ編集
    ''' </summary>
    ''' <param name="dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As Data.DataSet)
        'ByRefにした帳票データを展開し、必要に応じデータを加工し、帳票データに格納する。
        Try
            ' decATeate holds the per-month value computed for the current row; the two arrays are
            ' indexed by month loop index i - 1, so slots 0 to 11 are used, and they carry running
            ' values across consecutive rows that share one CERTIFICATION_ID.
            Dim decATeate As Decimal
            Dim bMonth_Flg(12) As Boolean
            Dim decMonth_total(12) As Decimal

            ' Per-row sums read from the query, kept as Integer so the differences below are whole
            ' numbers; they are zeroed again for every row before use.
            Dim intChenge_Base As Integer = 0
            Dim intChenge_Adda As Integer = 0
            Dim intChenge_Addb As Integer = 0
            Dim intChenge_Addc As Integer = 0
            Dim intChenge_Total As Integer = 0

            Dim intGokei_Base As Integer = 0
            Dim intGokei_Adda As Integer = 0
            Dim intGokei_Addb As Integer = 0
            Dim intGokei_Addc As Integer = 0
            Dim intGokei_Total As Integer = 0

            ' Adds the output table to the same DataSet that holds the source REPORT_TABLE. Every
            ' column is typed String, so amounts are stored here already turned into display text.
            dsReport.Tables.Add(New Data.DataTable(C_REPORT_TABLE))

            'テーブル項目の定義
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            ' IsDBNull only receives the DataColumn returned by Columns.Add, and Call throws its
            ' result away; the Add itself is what defines each column.
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_REDUCE_FEES_CNV", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("UNIT_GENDO_CNV", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_START_1", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_KIKAN_1", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_UNIT_1", GetType(String)))

            ' Creates the month block: for each prefix 1 to 12 there are eight cells MONTH_1 to
            ' MONTH_8 plus one MONTH_TOTAL, 108 columns in all, for example 4MONTH_1 to 4MONTH_8
            ' and 4MONTH_TOTAL. The loop below addresses them through funcGetMonth(i), so that
            ' call must yield a prefix from 1 to 12 or the Item lookup fails.
            For i As Integer = 1 To 12
                For j As Integer = 1 To 8
                    Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(i.ToString & "MONTH_" & j.ToString, GetType(String)))
                Next
                Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(i.ToString & "MONTH_TOTAL", GetType(String)))
            Next

            ' Three groups of five sums: TOTAL and GRANND_TOTAL hold the T_KOUFU_MAX values,
            ' CHENGE_ the T_JISSEKI values, and DIFF_ the CHENGE value minus the TOTAL value.
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL1", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL2", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL3", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL4", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("GRANND_TOTAL", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL1", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL2", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL3", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL4", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_GRANND_TOTAL", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL1", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL2", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL3", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL4", GetType(String)))
            Call IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_GRANND_TOTAL", GetType(String)))

            ' rowGakusei is the index of the output row being filled and advances once per source
            ' row, so output rows match source rows one for one and in the same order;
            ' strCURRENT_ID remembers the previous row's CERTIFICATION_ID to find where one
            ' certification's run of group rows ends.
            Dim rowGakusei As Integer = 0
            Dim strCURRENT_ID As String = ""

            With dsReport.Tables(C_REPORT_TABLE)
                ' The source table must be named REPORT_TABLE and contain every column the loop
                ' reads, which the select list of getPrintSQL provides, including its GROUP_ and
                ' CHENGE_ aliases.
                For Each currentRow As Data.DataRow In dsReport.Tables("REPORT_TABLE").Rows
                    ' Rows.Add with no arguments appends a row of nulls; any column not assigned
                    ' below, such as REGISTER_START_1 when START_YM is unset, stays null.
                    .Rows.Add()

                    .Rows(rowGakusei).Item("CERTIFICATION_ID") = currentRow("CERTIFICATION_ID")
                    .Rows(rowGakusei).Item("NAME") = currentRow("NAME")
                    ' The fee, reduction and limit go through convReportDispAmount, the same
                    ' formatter createFooter uses for its amounts.
                    .Rows(rowGakusei).Item("CREDIT_UNIT_FEES_CNV") = clsReportcommon.convReportDispAmount(currentRow("CREDIT_UNIT_FEES"), True)
                    .Rows(rowGakusei).Item("CREDIT_REDUCE_FEES_CNV") = clsReportcommon.convReportDispAmount(currentRow("CREDIT_REDUCE_FEES"), True)
                    .Rows(rowGakusei).Item("UNIT_GENDO_CNV") = clsReportcommon.convReportDispAmount(currentRow("UNIT_GENDO"), True)

                    ' START_YM is read only when CheckSetValue accepts it; it must then be a
                    ' DateTime, and only its month number is kept, so a start in April is stored
                    ' as the text 4.
                    If clsCommon.CheckSetValue(currentRow("START_YM")) Then
                        .Rows(rowGakusei).Item("REGISTER_START_1") = CType(currentRow("START_YM"), DateTime).Month
                    End If
                    ' Period and units are copied as they are, nulls included.
                    .Rows(rowGakusei).Item("REGISTER_KIKAN_1") = currentRow("REGISTER_KIKAN")
                    .Rows(rowGakusei).Item("REGISTER_UNIT_1") = currentRow("UNITS")

                    ' A new CERTIFICATION_ID clears the running month totals and flags, while rows
                    ' of the same ID keep adding to them. This depends on the ORDER BY of
                    ' getPrintSQL placing one ID's group rows next to each other; if they were
                    ' interleaved, the totals would restart part-way.
                    If Not strCURRENT_ID.Equals(currentRow("CERTIFICATION_ID").ToString()) Then
                        For i As Integer = 1 To 12
                            decMonth_total(i - 1) = 0
                            bMonth_Flg(i - 1) = False
                        Next
                    End If
                    strCURRENT_ID = currentRow("CERTIFICATION_ID")

                    ' Month loop: i is the suffix of the source columns (GROUP_FEES_AMOUNT_i,
                    ' BASE_i and so on), while the output column prefix comes from
                    ' funcGetMonth(i), not from i directly.
                    For i As Integer = 1 To 12
                        If clsCommon.CheckSetValue(currentRow("GROUP_FEES_AMOUNT_" & i.ToString())) Then
                            ' MONTH_1 shows the group's fee minus its reduction for month i, both
                            ' converted with CDec; for example 30000 and 5000 give 25000 before
                            ' formatting. When the group fee is set, the reduction must also
                            ' convert to Decimal, because a null reduction alongside a set fee
                            ' makes CDec throw.
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_1") = clsReportcommon.convReportDispFloorAmountComma(CDec(currentRow("GROUP_FEES_AMOUNT_" & i.ToString())) - CDec(currentRow("GROUP_REDUCE_AMOUNT_" & i.ToString())), True)
                        Else
                            ' An unset fee is passed through unchanged, so the formatter decides
                            ' what an empty month shows.
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_1") = clsReportcommon.convReportDispFloorAmountComma(currentRow("GROUP_FEES_AMOUNT_" & i.ToString()), True)
                        End If

                        If clsCommon.CheckSetValue(currentRow("FEES_AMOUNT_" & i.ToString())) Then
                            ' MONTH_3 uses the certification-level FEES_AMOUNT_i and
                            ' REDUCE_AMOUNT_i, which getPrintSQL selects from T_JKSDAITYO_DETAIL,
                            ' and subtracts them as Integer; fractional values are rounded on
                            ' conversion and values beyond the Integer range throw.
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_3") = clsReportcommon.convReportDispAmountComma(CType(currentRow("FEES_AMOUNT_" & i.ToString()), Integer) - CType(currentRow("REDUCE_AMOUNT_" & i.ToString()), Integer), True)
                        Else
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_3") = clsReportcommon.convReportDispAmountComma(currentRow("FEES_AMOUNT_" & i.ToString()), True)
                        End If


                        '6月を超える場合計はなし
                        If Not clsCommon.CheckSetValue(currentRow("UNIT_GENDO")) Or
                            Not clsCommon.CheckSetValue(currentRow("REGISTER_KIKAN")) Or
                            Not clsCommon.CheckSetValue(currentRow("CREDIT_REGISTER_UNITS")) Then
                        Else
                            '░░　月単位計算処理　░░
                            decATeate = clsCalcCommon.funcGetSikyuGendogakuTsuki(CType(currentRow("UNIT_GENDO"), Decimal), CType(currentRow("REGISTER_KIKAN"), Integer), CType(currentRow("CREDIT_REGISTER_UNITS"), Integer))

                            ' Reached only when UNIT_GENDO, REGISTER_KIKAN and
                            ' CREDIT_REGISTER_UNITS are all set. The value from
                            ' funcGetSikyuGendogakuTsuki depends only on those three, so it is the
                            ' same for all twelve months of one row. The month's flag is raised
                            ' even when the group has no fee that month, so MONTH_4 then shows the
                            ' running total rather than a blank.
                            bMonth_Flg(i - 1) = True


                            If clsCommon.CheckSetValue(currentRow("GROUP_FEES_AMOUNT_" & i.ToString())) Then
                                ' Only months with a group fee add the value. Example: one ID has
                                ' two group rows, the first giving 1000 and the second 1500, both
                                ' with a fee in month i; the first row's MONTH_4 shows 1000 and
                                ' the second row's shows 2500.
                                decMonth_total(i - 1) += decATeate
                            End If
                        End If

                        '頭文字グループの指導総額がない場合は行単位で合計をブランクにする
                        If bMonth_Flg(i - 1) Then
                            ' The flag survives across rows of one ID, so once an earlier group
                            ' row qualified, later rows keep showing the running total even when
                            ' their own three inputs are unset.
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_4") = clsReportcommon.convReportDispAmountComma(decMonth_total(i - 1), True)
                        Else
                            .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_4") = ""
                        End If

                        'ADD DEL Start 2019/07/09
                        .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_5") = clsCommon.ConvNullToZeroByJukyuStatus(currentRow("JUKYU_STATE_" & i.ToString()).ToString, clsReportcommon.convReportDispZeroAmountComma(currentRow("BASE_" & i.ToString()), True), String.Empty, String.Empty)
                        ' MONTH_5 (just above) to MONTH_8 and MONTH_TOTAL all route the month's
                        ' amount, formatted by convReportDispZeroAmountComma, through
                        ' ConvNullToZeroByJukyuStatus together with JUKYU_STATE_i. BASE and SUM
                        ' pass two empty strings, while ADDA, ADDB and ADDC pass that month's
                        ' KASAN_KBN_i with the codes "3", "4" and "5" in turn, so that helper
                        ' judges each addition column against its own code.
                        .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_6") = clsCommon.ConvNullToZeroByJukyuStatus(currentRow("JUKYU_STATE_" & i.ToString()).ToString, clsReportcommon.convReportDispZeroAmountComma(currentRow("ADDA_" & i.ToString()), True), currentRow("KASAN_KBN_" & i.ToString()).ToString, "3")
                        .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_7") = clsCommon.ConvNullToZeroByJukyuStatus(currentRow("JUKYU_STATE_" & i.ToString()).ToString, clsReportcommon.convReportDispZeroAmountComma(currentRow("ADDB_" & i.ToString()), True), currentRow("KASAN_KBN_" & i.ToString()).ToString, "4")
                        .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_8") = clsCommon.ConvNullToZeroByJukyuStatus(currentRow("JUKYU_STATE_" & i.ToString()).ToString, clsReportcommon.convReportDispZeroAmountComma(currentRow("ADDC_" & i.ToString()), True), currentRow("KASAN_KBN_" & i.ToString()).ToString, "5")
                        .Rows(rowGakusei).Item(clsReportcommon.funcGetMonth(i).ToString & "MONTH_TOTAL") = clsCommon.ConvNullToZeroByJukyuStatus(currentRow("JUKYU_STATE_" & i.ToString()).ToString, clsReportcommon.convReportDispZeroAmountComma(currentRow("SUM_" & i.ToString()), True), String.Empty, String.Empty)
                        'ADD DEL End 2019/07/09

                    Next

                    ' Per-certification sums: the CHENGE_ inputs are the T_JISSEKI sums aliased in
                    ' getPrintSQL, and the plain DECIDE_ inputs come from T_KOUFU_MAX. They are
                    ' formatted with False as the second argument, unlike the month cells, which
                    ' pass True.
                    .Rows(rowGakusei).Item("CHENGE_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(currentRow("CHENGE_DECIDE_BASE_SUM"), False)
                    .Rows(rowGakusei).Item("CHENGE_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(currentRow("CHENGE_DECIDE_ADDA_SUM"), False)
                    .Rows(rowGakusei).Item("CHENGE_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(currentRow("CHENGE_DECIDE_ADDB_SUM"), False)
                    .Rows(rowGakusei).Item("CHENGE_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(currentRow("CHENGE_DECIDE_ADDC_SUM"), False)
                    .Rows(rowGakusei).Item("CHENGE_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(currentRow("CHENGE_DECIDE_SUM"), False)
                    .Rows(rowGakusei).Item("TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(currentRow("DECIDE_BASE_SUM"), False)
                    .Rows(rowGakusei).Item("TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(currentRow("DECIDE_ADDA_SUM"), False)
                    .Rows(rowGakusei).Item("TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(currentRow("DECIDE_ADDB_SUM"), False)
                    .Rows(rowGakusei).Item("TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(currentRow("DECIDE_ADDC_SUM"), False)
                    .Rows(rowGakusei).Item("GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(currentRow("DECIDE_SUM"), False)

                    ' Reset for each row so that a missing value in this row counts as 0 instead
                    ' of keeping the previous row's number.
                    intChenge_Base = 0
                    intChenge_Adda = 0
                    intChenge_Addb = 0
                    intChenge_Addc = 0
                    intChenge_Total = 0

                    intGokei_Base = 0
                    intGokei_Adda = 0
                    intGokei_Addb = 0
                    intGokei_Addc = 0
                    intGokei_Total = 0

                    '小計差異
                    If clsCommon.CheckSetValue(currentRow("CHENGE_DECIDE_BASE_SUM")) Then
                        intChenge_Base = CType(currentRow("CHENGE_DECIDE_BASE_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("CHENGE_DECIDE_ADDA_SUM")) Then
                        intChenge_Adda = CType(currentRow("CHENGE_DECIDE_ADDA_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("CHENGE_DECIDE_ADDB_SUM")) Then
                        intChenge_Addb = CType(currentRow("CHENGE_DECIDE_ADDB_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("CHENGE_DECIDE_ADDC_SUM")) Then
                        intChenge_Addc = CType(currentRow("CHENGE_DECIDE_ADDC_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("CHENGE_DECIDE_SUM")) Then
                        intChenge_Total = CType(currentRow("CHENGE_DECIDE_SUM"), Integer)
                    End If

                    If clsCommon.CheckSetValue(currentRow("DECIDE_BASE_SUM")) Then
                        intGokei_Base = CType(currentRow("DECIDE_BASE_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("DECIDE_ADDA_SUM")) Then
                        intGokei_Adda = CType(currentRow("DECIDE_ADDA_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("DECIDE_ADDB_SUM")) Then
                        intGokei_Addb = CType(currentRow("DECIDE_ADDB_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("DECIDE_ADDC_SUM")) Then
                        intGokei_Addc = CType(currentRow("DECIDE_ADDC_SUM"), Integer)
                    End If
                    If clsCommon.CheckSetValue(currentRow("DECIDE_SUM")) Then
                        intGokei_Total = CType(currentRow("DECIDE_SUM"), Integer)
                    End If

                    ' Each difference is the CHENGE value minus the DECIDE value; for example
                    ' 50000 from T_JISSEKI and 48000 from T_KOUFU_MAX give 2000. When the
                    ' T_KOUFU_MAX join found nothing, every DECIDE_ value is null and counts as 0,
                    ' so each difference equals the CHENGE sum itself.
                    .Rows(rowGakusei).Item("DIFF_TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(intChenge_Base - intGokei_Base, False)
                    .Rows(rowGakusei).Item("DIFF_TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(intChenge_Adda - intGokei_Adda, False)
                    .Rows(rowGakusei).Item("DIFF_TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(intChenge_Addb - intGokei_Addb, False)
                    .Rows(rowGakusei).Item("DIFF_TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(intChenge_Addc - intGokei_Addc, False)
                    .Rows(rowGakusei).Item("DIFF_GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(intChenge_Total - intGokei_Total, False)

                    ' The remark is copied without formatting; it is the BIKOU that getPrintSQL
                    ' selects from T_JISSEKI.
                    .Rows(rowGakusei).Item("BIKOU") = currentRow("BIKOU")

                    rowGakusei = rowGakusei + 1
                Next

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' 帳票フッタデータ作成
    ''' </summary>
    ''' <param name="p_dsReport"></param>
    ''' <remarks></remarks>
    Public Shared Sub createFooter(ByVal p_dsReport As Data.DataSet)
        'ByRefにした帳票データを展開し、帳票データに格納する。
        Try
            ' Everything here comes from row 0 of REPORT_TABLE, whose footer columns STUDENT_CNT,
            ' JISSEIKI_AMOUNT, KANENDO_APPLY_KINGAKU and KANENDO_BIKOU are attached to each
            ' certification by the T_JISSEKI subquery. An empty table makes Rows(0) throw, and the
            ' Catch rethrows it.
            Dim lstFt As New ArrayList
            Dim decZenhanSUM As Decimal

            decZenhanSUM = 0
            ' Both amounts pass through convNullToZero before being added, so a null on either
            ' side counts as 0: 300000 and 50000 give 350000, and a null JISSEIKI_AMOUNT with
            ' 50000 gives 50000.
            decZenhanSUM = CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("JISSEIKI_AMOUNT"))) + CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU")))

            ' The order of lstFt is the order the TextBox115 to TextBox119 assignments read back:
            ' student count with 人 appended, JISSEIKI_AMOUNT, KANENDO_APPLY_KINGAKU, the sum of
            ' the two, then the remark.
            lstFt.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("STUDENT_CNT") & "人")
            lstFt.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("JISSEIKI_AMOUNT"), True))
            lstFt.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU"), True))
            lstFt.Add(clsReportcommon.convReportDispAmount(decZenhanSUM, True))
            ' The remark passes through GetSplitMultiLineText with the limits given here before
            ' display; that helper decides how the text is broken into lines.
            lstFt.Add(clsCommon.GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_BIKOU").ToString, 38, 130, True, ""))

            ' ReportFooter1 must contain TextBox115 to TextBox119 as TextBox controls, or the
            ' lookups and casts fail.
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox115"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstFt.Item(0).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox116"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstFt.Item(1).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox117"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstFt.Item(2).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox118"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstFt.Item(3).ToString
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox119"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = lstFt.Item(4).ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' SQL文字列値のエスケープ
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function escapeSqlValue(ByVal value As String) As String
        ' Doubles each single quote so the value can sit between the single quotes the SQL
        ' builders wrap around it, for example ab'c becomes ab''c; Nothing is returned unchanged,
        ' and no character other than the quote is touched.
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' 帳票表示SQL作成
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        ' Builds the header query on the join structure of getPrintSQL without its last two joins,
        ' selecting only SCHOOL_NAME and SETTISYA_NAME with DISTINCT, so all matching detail rows
        ' collapse to one row per name pair. Filter values come from clsReportcommon.param1 and
        ' clsDefine._intShoriNendo, and bflg adds a SERIAL_NUMBER filter.
        Try
            '抽出用SQLの作成
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")

            strSQL.AppendLine("FROM ")
            ' Six opening parentheses for seven joins: every join except the last closes one of
            ' them with its trailing parenthesis, so adding or removing a join means changing this
            ' count to match, or the statement no longer parses.
            strSQL.AppendLine("(((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")

            strSQL.AppendLine("INNER JOIN ")
            ' Master tables are read through the MASTERDB prefix. Because these are INNER JOINs, a
            ' certification with no matching school, SETTISYA or M_GENDO row is dropped from the
            ' result.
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

            ' T_JISSEKI gathers, per certification, the monthly amounts and DECIDE sums of
            ' T_KOJINKOUFUINFO plus the monthly SUM_ columns of T_KOJINKOUFUGOKEIINFO, limited to
            ' the filtered school, course and year. It is LEFT JOINed so base rows survive without
            ' a match, and the final WHERE decides which of them stay.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TDFK_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.COURSE, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU ")

            strSQL.AppendLine("FROM ")
            ' Five opening parentheses for the six tables of this subquery, again one per join
            ' except the last.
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
            strSQL.AppendLine("T_JISSEIKIINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            ' Only T_KAKUTEIRECORD rows whose APPLY_TIMES is '0' take part here, and the next join
            ' keeps only T_KANENDO_SIKYU_INFO rows whose APPLY_TIMES is '0'; both compare against
            ' text literals.
            strSQL.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND ((T_KANENDO_SIKYU_INFO.APPLY_TIMES)='0')) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            ' T_KOJINKOUFUINFO is matched by its APPLY_TIMES against the SERIAL_NUMBER of
            ' T_KAKUTEIRECORD, not against T_KAKUTEIRECORD.APPLY_TIMES.
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' param1 positions: 0 is TDFK_ID, 1 SCHOOL_SYU, 2 SCHOOL_ID, 3 COURSE, and 4
            ' SERIAL_NUMBER when bflg is True. Each is escaped and quoted, while the year is
            ' inserted as the text of clsDefine._intShoriNendo without escaping; param1 must hold
            ' at least four entries, or five when bflg is True.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(clsReportcommon.param1(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(clsReportcommon.param1(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(clsReportcommon.param1(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(clsReportcommon.param1(3).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg False the subquery covers every SERIAL_NUMBER of the school for the year,
            ' so if several exist, one certification can appear once for each of them.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(clsReportcommon.param1(4).ToString()) & "')  ")
            End If
            ' Only applications whose APPLY_KUBUN is '10' are included.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine(")")
            strSQL.AppendLine(") AS T_JISSEKI ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID ")
            strSQL.AppendLine(") ")

            ' T_KOUFU_MAX supplies the DECIDE sums from the T_KOUFUINFO round with the highest
            ' APPLY_TIMES for the school, course and year. Its outer ON also requires the
            ' T_JISSEKI school columns to match, so it attaches only to rows where T_JISSEKI
            ' matched as well.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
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
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_KOUFUINFO ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")

            strSQL.AppendLine("WHERE ")
            ' The scalar subquery groups by exactly the columns it filters on, so it returns one
            ' maximum or no row at all. With no T_KOUFUINFO rows for the school, the comparison
            ' matches nothing and every T_KOUFU_MAX column is null, which editRecord then counts
            ' as 0 in its differences.
            strSQL.AppendLine("((T_KOUFUINFO.APPLY_TIMES) = ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("MAX(T_KOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_KOUFUINFO.TDFK_ID)='" & escapeSqlValue(clsReportcommon.param1(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_SYU)='" & escapeSqlValue(clsReportcommon.param1(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_ID)='" & escapeSqlValue(clsReportcommon.param1(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.COURSE)='" & escapeSqlValue(clsReportcommon.param1(3).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR ")
            strSQL.AppendLine(")) ")
            strSQL.AppendLine(") AS T_KOUFU_MAX ")

            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_MAX.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.TDFK_ID = T_KOUFU_MAX.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_SYU = T_KOUFU_MAX.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_ID = T_KOUFU_MAX.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.COURSE = T_KOUFU_MAX.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEKI.TARGET_YEAR = T_KOUFU_MAX.TARGET_YEAR)) ")

            ' T_JKSDAITYO_DETAIL is joined only for the processing year; getPrintSQL reads its
            ' FEES_AMOUNT_ and REDUCE_AMOUNT_ columns, which editRecord turns into the MONTH_3
            ' cells.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")

            ' T_GROUP yields one row per group of a certification for the processing year, so a
            ' certification with several groups produces several result rows, while one without
            ' groups still yields a single row with null group columns.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("On (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            strSQL.AppendLine("WHERE ")

            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") AS T_GROUP ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")

            ' Final filter: only base rows with CREDIT_FLAG '1' and a match in T_JISSEKI or
            ' T_KOUFU_MAX are kept.
            strSQL.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("((T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine("OR (T_KOUFU_MAX.CERTIFICATION_ID IS NOT NULL)) ")
            strSQL.AppendLine(") ")

            ' Sorting by SERIAL_NUMBER, then CERTIFICATION_ID, then GROUP_ID puts one
            ' certification's group rows next to each other, which editRecord's per-ID running
            ' totals depend on.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")

            Return strSQL
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 帳票表示SQL作成
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        '抽出用SQLの作成
        Dim strSQL As New StringBuilder

        Try

            ' Builds the detail query that editRecord and createFooter read. Its FROM clause
            ' repeats the header query's joins and adds T_JKSDAITYO_KASAN and T_JKSDAITYO_STATE,
            ' and its select list renames columns so that same-named columns from different
            ' sources stay apart in the result.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_REDUCE_FEES, ")
            strSQL.AppendLine("M_GENDO.UNIT_GENDO, ")

            ' For each month i: the four amounts from T_JISSEKI, plus KASAN_KBN_i and
            ' JUKYU_STATE_i, which editRecord passes to ConvNullToZeroByJukyuStatus.
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JISSEKI.BASE_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDA_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDB_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDC_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString() & ", ")
            Next
            ' T_JISSEKI's DECIDE sums are renamed CHENGE_, leaving the bare DECIDE_ names to
            ' T_KOUFU_MAX below; editRecord reads exactly these names for its CHENGE, TOTAL and
            ' DIFF columns.
            strSQL.AppendLine("T_JISSEKI.DECIDE_BASE_SUM AS CHENGE_DECIDE_BASE_SUM,")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDA_SUM AS CHENGE_DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDB_SUM AS CHENGE_DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDC_SUM AS CHENGE_DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_SUM AS CHENGE_DECIDE_SUM, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JISSEKI.SUM_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_JISSEKI.BIKOU, ")

            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_SUM, ")

            ' The unaliased FEES_AMOUNT_i and REDUCE_AMOUNT_i in the result come from
            ' T_JKSDAITYO_DETAIL.
            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.FEES_AMOUNT_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.REDUCE_AMOUNT_" & i.ToString() & ", ")
            Next
            strSQL.AppendLine("T_GROUP.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP.START_YM, ")
            strSQL.AppendLine("T_GROUP.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP.UNITS, ")

            For i As Integer = 1 To 12
                ' T_GROUP's columns of the same names are renamed GROUP_FEES_AMOUNT_i and
                ' GROUP_REDUCE_AMOUNT_i so they stay apart from the DETAIL ones; editRecord uses
                ' the GROUP_ pair for MONTH_1, and whether the group fee is set decides if the
                ' MONTH_4 running total grows.
                strSQL.AppendLine("T_GROUP.FEES_AMOUNT_" & i.ToString() & " AS GROUP_FEES_AMOUNT_" & i.ToString() & ", ")
                strSQL.AppendLine("T_GROUP.REDUCE_AMOUNT_" & i.ToString() & " AS GROUP_REDUCE_AMOUNT_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_GROUP.CREDIT_REGISTER_UNITS, ")
            ' School-level values for the footer, which createFooter reads from row 0 only.
            strSQL.AppendLine("T_JISSEKI.STUDENT_CNT, ")
            strSQL.AppendLine("T_JISSEKI.JISSEIKI_AMOUNT, ")
            strSQL.AppendLine("T_JISSEKI.KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_JISSEKI.KANENDO_BIKOU")
            strSQL.AppendLine("FROM ")
            ' Eight opening parentheses for nine joins; each join except the last closes one, the
            ' last one closed being the T_JKSDAITYO_KASAN join.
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
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TDFK_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.COURSE, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString() & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")

            '学生数、実施機関内訳書.指導総額、確認申請書.交付申請額、確認申請書.備考

            strSQL.AppendLine("T_JISSEIKIINFO.STUDENT_CNT, ")
            ' The T_KANENDO_SIKYU_INFO columns get a KANENDO_ prefix, the names createFooter
            ' reads, and the alias keeps its BIKOU apart from T_KOJINKOUFUINFO.BIKOU in this
            ' subquery.
            strSQL.AppendLine("T_JISSEIKIINFO.JISSEIKI_AMOUNT, ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")
            strSQL.AppendLine("FROM ")
            ' Same five-parenthesis chain and join conditions as the T_JISSEKI subquery of
            ' getPrintSQL_Header.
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
            strSQL.AppendLine("T_JISSEIKIINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND ((T_KANENDO_SIKYU_INFO.APPLY_TIMES)='0')) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' Same param1 positions, escaping and bflg handling as in getPrintSQL_Header; the two
            ' filters need to stay alike so that header and detail describe the same rows.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(clsReportcommon.param1(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(clsReportcommon.param1(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(clsReportcommon.param1(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(clsReportcommon.param1(3).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(clsReportcommon.param1(4).ToString()) & "')  ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine(")")
            strSQL.AppendLine(") AS T_JISSEKI ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID ")
            strSQL.AppendLine(") ")

            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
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
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_KOUFUINFO ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_KOUFUINFO.APPLY_TIMES) = ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("MAX(T_KOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_KOUFUINFO.TDFK_ID)='" & escapeSqlValue(clsReportcommon.param1(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_SYU)='" & escapeSqlValue(clsReportcommon.param1(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_ID)='" & escapeSqlValue(clsReportcommon.param1(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.COURSE)='" & escapeSqlValue(clsReportcommon.param1(3).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR ")
            strSQL.AppendLine(")) ")
            strSQL.AppendLine(") AS T_KOUFU_MAX ")

            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_MAX.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.TDFK_ID = T_KOUFU_MAX.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_SYU = T_KOUFU_MAX.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_ID = T_KOUFU_MAX.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.COURSE = T_KOUFU_MAX.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEKI.TARGET_YEAR = T_KOUFU_MAX.TARGET_YEAR)) ")

            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")

            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")

            For i As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & i.ToString() & ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & i.ToString() & ", ")
            Next

            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")

            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")

            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("On (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            strSQL.AppendLine("WHERE ")

            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") AS T_GROUP ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID ")
            strSQL.AppendLine(") ")
            ' T_JKSDAITYO_KASAN and T_JKSDAITYO_STATE are left-joined by certification for the
            ' processing year only; a missing row leaves KASAN_KBN_i or JUKYU_STATE_i null, and
            ' ToString in editRecord turns that into an empty string.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_KASAN AS T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_KASAN.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")

            strSQL.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("((T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine("OR (T_KOUFU_MAX.CERTIFICATION_ID IS NOT NULL)) ")
            strSQL.AppendLine(") ")

            ' Same ordering as the header query; editRecord's per-ID running totals depend on it.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")
        Catch ex As Exception
            Throw ex
        End Try

        ' Reached only when no exception occurred, since the Catch rethrows.
        Return strSQL

    End Function
#End Region

End Class
