' Builds one section report. It picks a layout file name by school type, builds the two SQL
' queries that feed the report, and turns the detail rows into a table of display strings. It then
' writes header and footer text into named controls of the shared clsReportcommon.srReport.
' getPrintSQL_Header and getPrintSQL share one join chain and one set of WHERE filters, reading
' the filter values from clsReportcommon.param1 and the year from clsDefine._intShoriNendo; the
' class only builds the SQL text and never runs it. editRecord needs the detail rows under the
' table name REPORT_TABLE, sorted so that each certification's rows are adjacent, and appends a
' REPORT_TABLE_CNV table of formatted strings. createHeader reads the first HEADER_TABLE row and
' createFooter the first REPORT_TABLE row, so both need at least one row and a report whose layout
' is already loaded.
Imports System.Text
''' <summary>
''' Every member is Shared, so REPORT_TYPE is the only per-process state and every caller in the
''' process sees the same value.
''' </summary>
Public Class clsRpt382

    ''' <summary>
    ''' Initialising an Int32 to Nothing gives 0, so getReportSyu hands back 0 until some other code
    ''' assigns this field.
    ''' </summary>
    Public Shared REPORT_TYPE As System.Int32 = Nothing         '---2013/11/26 名称修正

#Region "定数"
    ''' <summary>
    ''' This is the name of the table editRecord adds to the caller's data set. DataSet.Tables.Add
    ''' rejects a second table with the same name, so editRecord can succeed only once per data set.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"   'レポート情報テーブル
#End Region

#Region "共通"

    ''' <summary>
    ''' 処理系共通
    ''' </summary>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        ' Both results go back through ByRef arguments. ReportSyu is copied from the shared
        ' REPORT_TYPE, and SelectedReport gets the layout file name chosen by SchoolShu.
        Try
            ReportSyu = REPORT_TYPE
            ' Codes "01" and "04" share one layout, while "02" and "03" each have their own. Any
            ' other code matches no branch, so SelectedReport keeps whatever the caller passed in,
            ' while ReportSyu has already been set.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki38-2.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki38-2.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki38-2.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "作成処理"

    ''' <summary>
    ''' ヘッダー作成
    ''' </summary>
    ''' <param name="dsReportHeader">データセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As System.Data.DataSet)
        ' Fills the page header from the first HEADER_TABLE row plus the processing year, then
        ' recolours borders of named controls. Rows(0) needs at least one row; an empty table
        ' raises an exception, which the Catch rethrows to the caller.
        Try
            'タイトル
            Dim items As System.Collections.ArrayList
            ' Values are added in a fixed order (0 owner name, 1 school name, 2 year) and read
            ' back by position below, so the Add order and the indexes must change together.
            items = New System.Collections.ArrayList
            '設置者名
            items.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SETTISYA_NAME").ToString())
            '学校名称
            items.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString())
            '年度
            items.Add(clsWarekiCommon.str2YyWareki(clsDefine._intShoriNendo, clsWarekiCommon.enYearType.e03GanYaerDo))

            ' Controls are looked up by section name and control name in the already loaded
            ' layout. A renamed control, or one of another type, makes this line throw instead of
            ' being skipped.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(0).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(1).ToString()
            ' The year goes into a Label, not a TextBox, so the cast target differs from the two
            ' lines above; changing the control type in the layout requires changing this CType.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("Label1"), GrapeCity.ActiveReports.SectionReportModel.Label).Text = items(2).ToString()

            'ヘッダーの分離
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            ' These lines set border edges of the listed Detail controls to White, so those lines
            ' print in white instead of the layout's own colour. TextBox5 and TextBox6 also get
            ' their bottom edges changed, while the others change only the top edge.
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("Detail").Controls("TextBox6"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.BottomColor = System.Drawing.Color.White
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
            ' The same top-edge recolouring is applied to controls in GroupFooter1; a missing
            ' section or control name stops the method at the failing line, leaving the earlier
            ' changes in place.
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox232"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox260"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("Label36"), GrapeCity.ActiveReports.SectionReportModel.Label).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox208"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox212"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox228"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox214"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox188"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox210"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox268"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox244"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox191"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox218"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox254"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox269"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White
            CType(clsReportcommon.srReport.Sections("GroupFooter1").Controls("TextBox175"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Border.TopColor = System.Drawing.Color.White

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#Region "レコード処理"
    ''' <summary>
    ''' データセットのレコード処理
    ''' </summary>
    ''' <param name="dsReport">レコード情報</param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        ' Adds REPORT_TABLE_CNV to dsReport and fills it with one output row per REPORT_TABLE row,
        ' in the same order. The columns are fixed identity columns, 12 months × (8 categories +
        ' month total), grand totals and registration columns, all typed String because every
        ' value is pre-formatted text.
        Try
            Dim lngCount As Integer = Nothing
            Dim sikyuuAmo As Decimal = Nothing
            ' Per-month flags and running limit sums live at index intMonth−1 for months 1 to 12.
            ' They persist across input rows and are cleared only when the certification ID
            ' changes, so they accumulate over all group rows of one certification.
            Dim bKeisitu(12) As Boolean
            Dim lngBaseSum(12) As Decimal
            Dim tmpCertificationID As String = ""
            Dim intTarget As Integer
            Dim intMonth As Integer
            ' Throws if dsReport already holds a table of this name, so a repeated call on the
            ' same data set fails before any column or row is written.
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            'レポート表作成 列名
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))   '認定ID
            ' Only the Columns.Add inside each IsDBNull call has an effect: it creates a String
            ' column. The Boolean that IsDBNull returns is thrown away.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))               '名称
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))       'クレジット等登録料（単価）
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_REDUCE_FEES_CNV", GetType(String)))       'クレジット等減免額（単価）
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("UNIT_GENDO_CNV", GetType(String)))       '（科目コード）上限単価
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))               '備考

            '１～１２月
            For intTarget = 1 To 12

                '１～８区分
                For intMonth = 1 To 8
                    ' Produces names "1MONTH_1" through "12MONTH_8". Here intTarget is the month
                    ' and intMonth the category, the reverse of the row loop below, where intMonth
                    ' is the month and categories are fixed suffixes.
                    IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(intTarget.ToString & "MONTH_" & intMonth.ToString, GetType(String)))  '１～１２月-１～８区分
                Next

                '月合計
                IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add(intTarget.ToString & "MONTH_TOTAL", GetType(String)))  '１～１２月-合計

            Next

            'グランド計　１～４あり
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL1", GetType(String)))  '計-１
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL2", GetType(String)))  '計-２
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL3", GetType(String)))  '計-３
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL4", GetType(String)))  '計-4
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("GRANND_TOTAL", GetType(String)))  'グランド計

            '登録データ
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_START_1", GetType(String)))  '学年始め
            ' The registration columns hold only the current row's values and are never
            ' accumulated across rows of one certification.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_KIKAN_1", GetType(String)))  '登録期間
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_UNIT_1", GetType(String)))  '登録単位


            'ループカウンタ
            lngCount = 0
            ' Both arrays start at 0 and False, so whether the first row triggers the reset below
            ' makes no difference to the output.
            tmpCertificationID = ""
            ' lngCount is the index of the row just added. The table starts empty here, so after n
            ' rows lngCount is n and .Rows(lngCount) is always the newest row.
            With dsReport.Tables(C_REPORT_TABLE)
                ' Reads the source table by its fixed name REPORT_TABLE, whose column names are
                ' those selected by getPrintSQL, including the GROUP_ aliases for group-level
                ' fees.
                For Each drRecord As DataRow In dsReport.Tables("REPORT_TABLE").Rows
                    '行追加
                    .Rows.Add()
                    '認定ID
                    .Rows(lngCount)("CERTIFICATION_ID") = drRecord("CERTIFICATION_ID")
                    '名称
                    .Rows(lngCount)("NAME") = drRecord("NAME")
                    'クレジット等登録料（単価）
                    .Rows(lngCount)("CREDIT_UNIT_FEES_CNV") = clsReportcommon.convReportDispAmount(drRecord("CREDIT_UNIT_FEES"), True)
                    'クレジット等減免額（単価）
                    .Rows(lngCount)("CREDIT_REDUCE_FEES_CNV") = clsReportcommon.convReportDispAmount(drRecord("CREDIT_REDUCE_FEES"), True)
                    '上限単価
                    .Rows(lngCount)("UNIT_GENDO_CNV") = clsReportcommon.convReportDispAmount(drRecord("UNIT_GENDO"), True)

                    '開始年月
                    If clsCommon.CheckSetValue(drRecord("START_YM")) Then
                        ' Only the month number of START_YM is kept, so a start date in April
                        ' prints 4; the stored value must be convertible by CDate, or the row
                        ' throws.
                        .Rows(lngCount)("REGISTER_START_1") = CDate(drRecord("START_YM")).Month
                    End If
                    '登録期間
                    .Rows(lngCount)("REGISTER_KIKAN_1") = drRecord("REGISTER_KIKAN")
                    '登録単位
                    .Rows(lngCount)("REGISTER_UNIT_1") = drRecord("UNITS")

                    '認定IDが変わったときに一旦すべての区分をクリア
                    If tmpCertificationID.Equals(drRecord("CERTIFICATION_ID").ToString) = False Then
                        For intMonth = 1 To 12
                            lngBaseSum(intMonth - 1) = Nothing
                            bKeisitu(intMonth - 1) = False
                        Next intMonth
                    End If
                    '現在の認定IDを保持する
                    tmpCertificationID = drRecord("CERTIFICATION_ID")

                    ' intMonth selects the source columns (…_1 to …_12) and array slot intMonth−1,
                    ' but the output column prefix comes from
                    ' clsReportcommon.funcGetMonth(intMonth), so source slot and printed month
                    ' column need not match. Categories 5 to 8 and the month total pass the
                    ' formatted amount, together with that month's JUKYU_STATE, to
                    ' clsCommon.ConvNullToZeroByJukyuStatus. AddA, AddB and AddC also pass
                    ' KASAN_KBN with codes "3", "4" and "5"; base and total pass empty strings.
                    For intMonth = 1 To 12

                        '基本額（単価/月）
                        If clsCommon.CheckSetValue(drRecord("GROUP_FEES_AMOUNT_" & intMonth.ToString)) Then
                            ' With a group fee present, category 1 shows fee minus reduction, e.g.
                            ' 9800 − 800 = 9000, formatted by the floor formatter. The reduction
                            ' column must then also convert with CDec, or this row throws. Without
                            ' a fee, the raw value goes to the formatter, which decides how an
                            ' empty amount appears.
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_1") _
                            = clsReportcommon.convReportDispFloorAmountComma(CDec(drRecord("GROUP_FEES_AMOUNT_" & intMonth.ToString)) - CDec(drRecord("GROUP_REDUCE_AMOUNT_" & intMonth.ToString)), True)
                        Else
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_1") _
                            = clsReportcommon.convReportDispFloorAmountComma(drRecord("GROUP_FEES_AMOUNT_" & intMonth.ToString), True)
                        End If

                        '基本額（単価/月)
                        If clsCommon.CheckSetValue(drRecord("FEES_AMOUNT_" & intMonth.ToString)) Then
                            ' Same net-amount rule for the certification's own fee from
                            ' T_JKSDAITYO_DETAIL, but through CInt. Both values must fit an
                            ' Integer, and any fraction is rounded by CInt before the subtraction,
                            ' e.g. 1000.6 − 0 prints 1001.
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_3") _
                            = clsReportcommon.convReportDispAmountComma(CInt(drRecord("FEES_AMOUNT_" & intMonth.ToString)) - CInt(drRecord("REDUCE_AMOUNT_" & intMonth.ToString)), True)
                        Else
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_3") _
                            = clsReportcommon.convReportDispAmountComma(drRecord("FEES_AMOUNT_" & intMonth.ToString), True)
                        End If

                        '上限単価未入力時、継続在籍欄限度単位が未入力または0の場合(空白)
                        If _
                            clsCommon.CheckSetValue(drRecord("UNIT_GENDO")) = False _
                        Or clsCommon.CheckSetValue(drRecord("REGISTER_KIKAN")) = False _
                        Or clsCommon.CheckSetValue(drRecord("CREDIT_REGISTER_UNITS")) = False Then

                        Else

                            '[基本額]限度額
                            sikyuuAmo = clsCalcCommon.funcGetSikyuGendogakuTsuki(drRecord("UNIT_GENDO"), drRecord("REGISTER_KIKAN"), drRecord("CREDIT_REGISTER_UNITS"))
                            ' Reached only when UNIT_GENDO, REGISTER_KIKAN and
                            ' CREDIT_REGISTER_UNITS are all set. sikyuuAmo depends only on those
                            ' three row values, so within one row it is the same for all twelve
                            ' months.
                            bKeisitu(intMonth - 1) = True
                            ' The limit is added to the running sum only in months where the group
                            ' has a fee, but the flag above is set either way. Example: two groups
                            ' of one ID, each yielding 5000 and both with a fee in a month; that
                            ' month's category 4 shows 5000 on the first row and 10000 on the
                            ' second.
                            If clsCommon.CheckSetValue(drRecord("GROUP_FEES_AMOUNT_" & intMonth.ToString)) Then
                                lngBaseSum(intMonth - 1) += sikyuuAmo
                            Else
                                '空白
                            End If
                        End If
                        ' Once set for a certification, a month's flag stays True for that
                        ' certification's later rows. Those rows show the sum carried so far even
                        ' when their own limit inputs are missing, while never-flagged months get
                        ' an empty string.
                        If bKeisitu(intMonth - 1) Then
                            '各月[基本額]限度額
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_4") _
                            = clsReportcommon.convReportDispAmountComma(lngBaseSum(intMonth - 1), True)
                        Else
                            .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_4") = ""
                        End If

                        '各月[基本額]受給対象額 - 空白 or [0]円 設定変更２０１３/１１/１２
                        .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_5") _
                        = clsCommon.ConvNullToZeroByJukyuStatus(drRecord("JUKYU_STATE_" & intMonth.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(drRecord("BASE_" & intMonth.ToString), True), "", "")
                        'AddA
                        .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_6") _
                        = clsCommon.ConvNullToZeroByJukyuStatus(drRecord("JUKYU_STATE_" & intMonth.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(drRecord("ADDA_" & intMonth.ToString), True), drRecord("KASAN_KBN_" & intMonth.ToString).ToString, "3")
                        'AddB
                        .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_7") _
                        = clsCommon.ConvNullToZeroByJukyuStatus(drRecord("JUKYU_STATE_" & intMonth.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(drRecord("ADDB_" & intMonth.ToString), True), drRecord("KASAN_KBN_" & intMonth.ToString).ToString, "4")
                        'AddC
                        .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_8") _
                        = clsCommon.ConvNullToZeroByJukyuStatus(drRecord("JUKYU_STATE_" & intMonth.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(drRecord("ADDC_" & intMonth.ToString), True), drRecord("KASAN_KBN_" & intMonth.ToString).ToString, "5")
                        '各月 月合計
                        .Rows(lngCount)(clsReportcommon.funcGetMonth(intMonth).ToString & "MONTH_TOTAL") _
                        = clsCommon.ConvNullToZeroByJukyuStatus(drRecord("JUKYU_STATE_" & intMonth.ToString).ToString, clsReportcommon.convReportDispZeroAmountComma(drRecord("SUM_" & intMonth.ToString), True), "", "")

                    Next

                    '計　１～４合計 - 空白 or [0]円 設定変更２０１３/１１/１２
                    .Rows(lngCount)("TOTAL1") = clsReportcommon.convReportDispZeroAmountComma(drRecord("DECIDE_BASE_SUM"), False)
                    ' TOTAL1 to TOTAL4 and GRANND_TOTAL come straight from the DECIDE_ columns,
                    ' not from the month cells above, so editing month cells never changes them.
                    ' They are formatted with False as the second argument, where the month cells
                    ' pass True.
                    .Rows(lngCount)("TOTAL2") = clsReportcommon.convReportDispZeroAmountComma(drRecord("DECIDE_ADDA_SUM"), False)
                    .Rows(lngCount)("TOTAL3") = clsReportcommon.convReportDispZeroAmountComma(drRecord("DECIDE_ADDB_SUM"), False)
                    .Rows(lngCount)("TOTAL4") = clsReportcommon.convReportDispZeroAmountComma(drRecord("DECIDE_ADDC_SUM"), False)
                    '合計 - 空白 or [0]円 設定変更２０１３/１１/１２
                    .Rows(lngCount)("GRANND_TOTAL") = clsReportcommon.convReportDispZeroAmountComma(drRecord("DECIDE_SUM"), False)

                    '備考
                    .Rows(lngCount)("BIKOU") = drRecord("BIKOU")


                    ' 結果件数加算
                    lngCount += 1
                Next

            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' フッター作成
    ''' </summary>
    ''' <param name="p_dsReport">データセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createFooter(ByVal p_dsReport As DataSet)
        ' Fills ReportFooter1 from the first REPORT_TABLE row only, so the table must have at
        ' least one row. Besides the amounts, it writes the student count with "人" appended and
        ' KANENDO_BIKOU split into lines by clsCommon.GetSplitMultiLineText with the arguments
        ' given below.
        Try
            '項目
            Dim items As System.Collections.ArrayList
            ' Items are stored as 0 student count, 1 APPLY_KINGAKU, 2 KANENDO_APPLY_KINGAKU, 3
            ' combined total, 4 remarks, and read back by those indexes into TextBox105 to
            ' TextBox109.
            items = New System.Collections.ArrayList
            Dim lngTotal As Decimal = Nothing

            ' Each amount passes through clsCommon.convNullToZero before CDec and the sum, e.g.
            ' 120000 + 30000 = 150000. Items 1 and 2 format the raw column values instead, so the
            ' three printed amounts are not produced the same way.
            lngTotal = CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"))) + CDec(clsCommon.convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU")))

            '対象生徒数
            items.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0)("TARGET_STUDENT_CNT") & "人")
            '交付申請額
            items.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("APPLY_KINGAKU"), True))
            '交付申請額 上限単価含む
            items.Add(clsReportcommon.convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_APPLY_KINGAKU"), True))
            '合計 上限単価含む
            items.Add(clsReportcommon.convReportDispAmount(lngTotal, True))
            '備考
            items.Add(clsCommon.GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0)("KANENDO_BIKOU").ToString, 38, 130, True, ""))

            '対象生徒数
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox105"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(0).ToString()
            '交付申請額
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox106"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(1).ToString()
            '交付申請額 上限単価含む
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox107"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(2).ToString()
            '合計額
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox108"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(3).ToString()
            '備考
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox109"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = items(4).ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "SQL"

    ''' <summary>
    ''' SQL作成時（印刷）ヘッダー
    ''' </summary>
    ''' <param name="param">パラメタ</param>
    ''' <param name="bflg">処理フラグ</param>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As System.Collections.ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' Builds the header query from the same joins and filters as getPrintSQL but selects only
        ' the school and owner names with DISTINCT, so the many per-certification rows collapse to
        ' one row per name pair. createHeader reads columns of exactly these two names.
        Try
            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")
            strSQL.AppendLine("FROM ")
            ' Each join closes with its own ")" further down, so the number of opening brackets
            ' here must equal the joins that close with one; adding or removing a join means
            ' changing both.
            strSQL.AppendLine("((((((((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOUFUINFO ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            ' Master tables are read with the MASTERDB prefix and aliased to their bare names, so
            ' every ON clause and select column refers to M_SCHOOL, M_SCL_SETTISYA and M_GENDO.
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
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            ' The year condition sits in the LEFT JOIN's ON clause, not in WHERE, so a
            ' certification without a detail row for the year is still returned, with null detail
            ' columns.
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")
            ' Emits FEES_AMOUNT_1 … _12 and REDUCE_AMOUNT_1 … _12, each followed by a comma. The
            ' column after the loop has no comma and must therefore stay last in this inner list.
            For intMonth As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & intMonth.ToString & ", ")
            Next
            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") AS T_GROUP ")
            ' Each group row joins to its certification, so a certification with three groups
            ' yields three result rows and one with none yields a single row with null group
            ' columns.
            strSQL.AppendLine("ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' Filter values come from clsReportcommon.param1 positions 0 to 3, and position 4
            ' below, each passed through toSqlLiteral so any quote inside is doubled before it is
            ' placed between quotes.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & toSqlLiteral(clsReportcommon.param1(0)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & toSqlLiteral(clsReportcommon.param1(1)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & toSqlLiteral(clsReportcommon.param1(2)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & toSqlLiteral(clsReportcommon.param1(3)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg True the result is narrowed to the single T_STATE_MANAGE serial number in
            ' param1(4); with False, every serial number matching the other filters is included.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & toSqlLiteral(clsReportcommon.param1(4)) & "')  ")
            End If
            ' The '08' and '1' conditions are repeated exactly in getPrintSQL, so the header and
            ' detail queries select the same records only while both copies stay identical.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='08') ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine(") ")

            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID,")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")

            Return strSQL

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' SQL作成時（印刷）
    ''' </summary>
    ''' <param name="param">パラメタ</param>
    ''' <param name="bflg">処理フラグ</param>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As System.Collections.ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' Builds the detail query whose columns editRecord and createFooter read by name. Besides
        ' per-certification data it selects the school-level amounts from T_KOUFUINFO and
        ' T_KANENDO_SIKYU_INFO, so every result row carries the footer values as well.
        Dim strSQL As New System.Text.StringBuilder
        Try
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_REDUCE_FEES, ")
            strSQL.AppendLine("M_GENDO.UNIT_GENDO, ")
            ' Emits six columns per month; month 3, for example, gives BASE_3, ADDA_3, ADDB_3,
            ' ADDC_3, KASAN_KBN_3 and JUKYU_STATE_3, the names editRecord builds from its own
            ' intMonth.
            For intMonth As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & intMonth.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")

            ' FEES_AMOUNT_n and REDUCE_AMOUNT_n here come from T_JKSDAITYO_DETAIL and feed
            ' category 3 in editRecord; SUM_n feeds the month total.
            For intMonth As Integer = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.FEES_AMOUNT_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.REDUCE_AMOUNT_" & intMonth.ToString & ", ")
            Next

            strSQL.AppendLine("T_GROUP.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP.START_YM, ")
            strSQL.AppendLine("T_GROUP.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP.UNITS, ")
            strSQL.AppendLine("T_GROUP.CREDIT_REGISTER_UNITS, ")
            ' The group fee columns have the same names as the detail ones above, so they are
            ' renamed with a GROUP_ prefix. Without the aliases the result would hold duplicate
            ' names, and editRecord's GROUP_FEES_AMOUNT_n lookups would find nothing.
            For intMonth As Integer = 1 To 12
                strSQL.AppendLine("T_GROUP.FEES_AMOUNT_" & intMonth.ToString & " AS GROUP_FEES_AMOUNT_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_GROUP.REDUCE_AMOUNT_" & intMonth.ToString & " AS GROUP_REDUCE_AMOUNT_" & intMonth.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")
            ' Both KANENDO columns are aliased because T_KOUFUINFO.APPLY_KINGAKU and
            ' T_KOJINKOUFUINFO.BIKOU already use the bare names; createFooter reads APPLY_KINGAKU,
            ' KANENDO_APPLY_KINGAKU and KANENDO_BIKOU.
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            ' No trailing comma, so this must remain the last column of the SELECT list.
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")
            strSQL.AppendLine("FROM ")
            ' Two more opening brackets than the header query, matching the extra ")" lines that
            ' close the T_GROUP join and the T_JKSDAITYO_KASAN join below.
            strSQL.AppendLine("((((((((((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOUFUINFO ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES)) ")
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
            strSQL.AppendLine("T_JKSDAITYO_DETAIL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            strSQL.AppendLine("T_GROUP_INFO.START_YM, ")
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")
            For intMonth As Integer = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & intMonth.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & intMonth.ToString & ", ")
            Next
            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_GROUP_INFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_UNITS ")
            strSQL.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") AS T_GROUP ")
            strSQL.AppendLine("ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID) ")
            strSQL.AppendLine(") ")

            ' KASAN and STATE rows are joined by certification and year. When none exist,
            ' KASAN_KBN_n and JUKYU_STATE_n come back null, and editRecord passes their ToString,
            ' an empty string, to ConvNullToZeroByJukyuStatus.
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
            ' Same filters, param1 positions and toSqlLiteral quoting as the header query; a
            ' change here must be mirrored there.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & toSqlLiteral(clsReportcommon.param1(0)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & toSqlLiteral(clsReportcommon.param1(1)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & toSqlLiteral(clsReportcommon.param1(2)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & toSqlLiteral(clsReportcommon.param1(3)) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg True, only the serial number in param1(4) is kept, the same rule as in the
            ' header query.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & toSqlLiteral(clsReportcommon.param1(4)) & "')  ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='08') ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            strSQL.AppendLine(") ")

            ' This ordering keeps all group rows of a certification adjacent, which editRecord's
            ' reset and running limit sums depend on.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID,")
            strSQL.AppendLine("T_GROUP.GROUP_ID; ")

        Catch ex As Exception
            Throw ex
        End Try
        ' Returns the StringBuilder itself rather than a string, as getPrintSQL_Header does.
        Return strSQL
    End Function

    ''' <summary>
    ''' SQL文字列リテラル内の値を編集
    ''' </summary>
    ''' <param name="value">値</param>
    ''' <remarks></remarks>
    Private Shared Function toSqlLiteral(ByVal value As Object) As String
        ' Doubles each single quote so the value stays inside the surrounding quotes, e.g. a'b
        ' becomes a''b. A value of Nothing raises NullReferenceException at ToString.
        Return value.ToString().Replace("'", "''")
    End Function

#End Region



End Class
