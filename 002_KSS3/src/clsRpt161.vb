' Builds one section report from two SQL queries and a shared report object. getReportSyu picks
' the layout file name from a school-kind code. getPrintSQL_Header and getPrintSQL build a header
' query and a detail query with the same joins and filters. createHeader writes header values into
' clsReportcommon.srReport. editRecord turns detail rows into a formatted display table, with
' totals stored on its first row, and createfooter reads those totals back. So srReport must
' already hold the chosen layout before createHeader and createfooter run, and editRecord must run
' on the same DataSet before createfooter.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.SectionReportModel


Imports System.Text

Public Class clsRpt161
    ''-- para 09 start
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''-- para 09 end

    '-- para 11 start
    Public Shared REPORT_TYPE As Integer = 0
    '-- para 11 end

    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String,
                                     ByVal SchoolShu As String)
        ' ReportSyu always receives the shared REPORT_TYPE value. SelectedReport is set only for
        ' codes "01" to "04"; any other code leaves the caller's value unchanged.
        Try
            '-- para 11 start
            ReportSyu = REPORT_TYPE
            '-- para 11 end

            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout file.
                SelectedReport = "KokusiYoshiki16-1.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki16-1.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki16-1.rpx"
            End If
        Catch ex As Exception
            ' Every method here rethrows whatever it catches, so failures reach the caller.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only the first row of HEADER_TABLE is read, so the table needs at least one row. The four
    ''' values go into TextBox1 to TextBox4 of the PageHeader section, in that order.
    ''' </summary>
    Public Shared Sub createHeader(ByVal dsReportHeader As System.Data.DataSet)
        Try
            Dim strwork As New ArrayList

            '得たデータをテキストボックスに
            strwork.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString)                 '設置区分
            strwork.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString)              '学校名
            ' Substring(1) drops the first character of CODE_NAME1 and throws when that value is
            ' empty.
            strwork.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString.Substring(1))  '学部名
            ' START_YM must parse as a date under CDate, or this line throws. The date is then
            ' passed to clsWarekiCommon.str2Wareki with the e12RyGgYyMm type.
            strwork.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' Both of these setting names are printed as the single label "公立". Any other value
            ' prints as stored.
            If strwork(0).ToString = "都道府県立" Or strwork(0).ToString = "市町村立" Then
                strwork(0) = "公立"
            End If

            ' Controls are found by section and control name, which must match the loaded layout.
            ' DirectCast throws if the named control is not a TextBox.
            DirectCast(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strwork(0).ToString
            DirectCast(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strwork(1).ToString
            DirectCast(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strwork(2).ToString
            DirectCast(clsReportcommon.srReport.Sections.Item("PageHeader").Controls.Item("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strwork(3).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Creates REPORT_TABLE_CNV inside the caller's DataSet and fills one row per REPORT_TABLE row.
    ''' Running this twice on the same DataSet fails, because DataTable names in a DataSet must be
    ''' unique.
    ''' </summary>
    Public Shared Sub editRecord(ByRef dsReport As System.Data.DataSet)
        Try
            ' After the loop, these three buffers become BASETOTAL, ADDTOTAL and PAYTOTAL on the
            ' first output row.
            Dim srcFukusouBuf As Integer
            Dim srcKasanBuf As Integer
            Dim srcKyusokuBuf As Integer

            Dim drRow As DataRow
            Dim rowCnt As Integer

            '-- para 09 start
            Dim dtbReport As DataTable
            '-- para 09 end

            rowCnt = dsReport.Tables("REPORT_TABLE").Rows.Count

            ' Each buffer starts at zero and is only changed through calcTotalData in the loop.
            srcFukusouBuf = 0       '認定額合計
            srcKasanBuf = 0         '加算額合計
            srcKyusokuBuf = 0       '支給可能額合計

            '-- para 09 start
            '帳票用のデータテーブルを新規作成して、設定する
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            '作成したデータテーブルに対して列属性の設定
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(System.String)))

            ' Amount columns hold strings already formatted by convReportDispAmount, so the layout
            ' binds to display text rather than numbers.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(System.String)))
            '-- 備考
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(System.String)))

            ' TOTAL holds the number of source rows, which createfooter prints as a head count.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(System.Int32)))

            '-- 合計値
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(System.Int32)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(System.Int32)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(System.Int32)))

            ' Because the table is new and empty, lngPos always equals the index of the row just
            ' added by Rows.Add().
            Dim lngPos As Integer
            lngPos = 0
            With dsReport.Tables(C_REPORT_TABLE)
                ' Output rows follow the source rows one to one and in the same order.
                For Each drRow In dsReport.Tables("REPORT_TABLE").Rows
                    '空レコード追加
                    .Rows.Add()

                    '申請ID
                    .Rows(lngPos).Item("CERTIFICATION_ID") = drRow.Item("CERTIFICATION_ID").ToString
                    '生徒名
                    .Rows(lngPos).Item("NAME") = drRow.Item("NAME").ToString

                    '授業料
                    .Rows(lngPos).Item("FEES_CNV") = clsReportcommon.convReportDispAmount(drRow.Item("FEES"), True)
                    '授業料減免額
                    .Rows(lngPos).Item("REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow.Item("REDUCE_AMOUNT"), True)
                    '加算種別
                    .Rows(lngPos).Item("KASAN_KBN_NAME") = clsReportcommon.convReportDispNon(drRow.Item("KASAN_KBN_NAME").ToString)
                    '認定額
                    .Rows(lngPos).Item("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow.Item("PLAN_BASE_AMOUNT"), True)
                    '加算額
                    .Rows(lngPos).Item("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow.Item("PLAN_ADD_AMOUNT"), True)
                    '支給可能額
                    .Rows(lngPos).Item("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow.Item("PLAN_PAY_AMOUNT"), True)
                    '所得基準月
                    .Rows(lngPos).Item("INCOME_KIKAN") = clsReportcommon.convReportDispNon(drRow.Item("INCOME_KIKAN").ToString)
                    '備考 H30
                    .Rows(lngPos).Item("BIKOU") = drRow.Item("BIKOU").ToString

                    ' Totals are built from the raw source values, not the formatted strings
                    ' written above.
                    clsReportcommon.calcTotalData(drRow.Item("PLAN_BASE_AMOUNT"), srcFukusouBuf)
                    clsReportcommon.calcTotalData(drRow.Item("PLAN_ADD_AMOUNT"), srcKasanBuf)
                    clsReportcommon.calcTotalData(drRow.Item("PLAN_PAY_AMOUNT"), srcKyusokuBuf)

                    lngPos = lngPos + 1
                Next

                dtbReport = dsReport.Tables(C_REPORT_TABLE)

                '-- 合計金額セット用
                dtbReport.Rows(0).Item("TOTAL") = rowCnt
                ' The four total columns are set only on row 0, and other rows leave them DBNull.
                ' For example, three source rows give TOTAL = 3 on row 0 only. With an empty
                ' source table there is no row 0, so this throws.
                dtbReport.Rows(0).Item("BASETOTAL") = srcFukusouBuf
                dtbReport.Rows(0).Item("ADDTOTAL") = srcKasanBuf
                dtbReport.Rows(0).Item("PAYTOTAL") = srcKyusokuBuf

            End With

            dtbReport = Nothing
            '-- para 09 end


        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Reads the totals that editRecord stored on row 0 of REPORT_TABLE_CNV and writes them into
    ''' ReportFooter1.
    ''' </summary>
    Public Shared Sub createfooter(ByRef dsReport As System.Data.DataSet)
        'EditDataSetで用意されたDataSetをもとに，フッター部の入力を行うコード
        'フッターの入力などをするときに記述してください．
        Try
            Dim dtbReport As DataTable
            dtbReport = dsReport.Tables(C_REPORT_TABLE)
            ' The head count gets "名" appended, so TOTAL = 3 prints as "3名".
            DirectCast(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dtbReport.Rows(0).Item("TOTAL") & "名"

            ' The text box numbers are not in column order: TextBox28 gets BASETOTAL, TextBox25
            ' gets ADDTOTAL and TextBox19 gets PAYTOTAL. Amounts are formatted the same way as
            ' detail rows.
            DirectCast(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtbReport.Rows(0).Item("BASETOTAL"), True)
            DirectCast(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtbReport.Rows(0).Item("ADDTOTAL"), True)
            DirectCast(clsReportcommon.srReport.Sections.Item("ReportFooter1").Controls.Item("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtbReport.Rows(0).Item("PAYTOTAL"), True)
            dtbReport = Nothing

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal, so O'Neil becomes
    ''' O''Neil. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function escapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' The param positions are: 0 TDFK_ID, 1 SCHOOL_SYU, 2 SCHOOL_ID, 3 COURSE, and 4
    ''' SERIAL_NUMBER, which is read only when bflg is True. Items 1 and 3 filter both
    ''' T_STATE_MANAGE and the M_SYOTOKU_GENDO join. strKey and strKey2 are optional month and flag
    ''' filters. The builder is returned as text; nothing is executed here.
    ''' </summary>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As StringBuilder

        Dim sql As StringBuilder

        Try
            sql = New StringBuilder()
            ' DISTINCT reduces the per-student join rows to one row per combination of code names,
            ' school name, START_YM and normalized flag.
            sql.AppendLine("SELECT DISTINCT ")
            sql.AppendLine("M_CODE_1.CODE_NAME, ")
            sql.AppendLine("M_CODE_2.CODE_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("T_SHINSEIINFO.START_YM ")
            'H30
            sql.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")

            sql.AppendLine("FROM ")
            sql.AppendLine("((((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
            ' This inner join uses KASAN_KBN plus the fixed TARGET_YEAR literal, school kind and
            ' course. A student whose KASAN_KBN has no matching master row is left out of the
            ' result.
            sql.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
            sql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" + escapeSqlValue(param.Item(1).ToString) + "') ")
            sql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" + escapeSqlValue(param.Item(3).ToString) + "')) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            ' TBL1 finds, for the same certification ID and school serial number, an application
            ' with STATUS '1' and APPLY_KUBUN '01'.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sql.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO.STATUS)='1') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" + escapeSqlValue(param.Item(0).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + escapeSqlValue(param.Item(1).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + escapeSqlValue(param.Item(2).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + escapeSqlValue(param.Item(3).ToString) + "') ")
            ' The processing year is an integer converted with CStr, so it is inserted without
            ' escaping.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" + CStr(clsDefine._intShoriNendo) + "') ")
            ' These category codes decide which M_CODE rows can match SCHOOL_SYU and COURSE.
            ' Without them a code value could match names from other categories.
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sql.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            ' SERIAL_NUMBER is filtered only when bflg is True; otherwise param item 4 is never
            ' read.
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" + escapeSqlValue(param.Item(4).ToString) + "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            '認定留保者も出力する 
            sql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            ' Together with the LEFT JOIN, this keeps only '04' applications that have no matching
            ' '01' application in TBL1.
            sql.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL)) ")
            ' strKey must parse under CDate. The range starts at strKey and stops before the same
            ' day one month later, so a first-of-month key covers exactly that calendar month.
            If Not String.IsNullOrEmpty(strKey) Then
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" + escapeSqlValue(strKey) + "') ")
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" + CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") + "') ")
            End If
            'H30
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                sql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" + strKey2 + "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                sql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If
            sql.AppendLine("ORDER BY ")
            'ORDERに追加
            sql.AppendLine("T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")

            Return sql
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Takes the same parameters and applies the same filters as getPrintSQL_Header, but without
    ''' the M_CODE joins and category filters. It returns one row per matching student with the
    ''' amount and income columns. The selected column names are the ones editRecord reads from
    ''' REPORT_TABLE.
    ''' </summary>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As StringBuilder
        Dim sql As New StringBuilder

        Try

            sql.AppendLine("SELECT ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            sql.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            sql.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
            'H30
            sql.AppendLine("T_SHINSEIINFO.BIKOU ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(((((T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
            ' This is the same master join as in the header query, so both queries keep the same
            ' set of students.
            sql.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
            sql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" + escapeSqlValue(param.Item(1).ToString) + "') ")
            sql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" + escapeSqlValue(param.Item(3).ToString) + "')) ")
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sql.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO.STATUS)='1') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" + escapeSqlValue(param.Item(0).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" + escapeSqlValue(param.Item(1).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" + escapeSqlValue(param.Item(2).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" + escapeSqlValue(param.Item(3).ToString) + "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" + CStr(clsDefine._intShoriNendo) + "') ")
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" + escapeSqlValue(param.Item(4).ToString) + "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            '認定留保者も出力する 
            sql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            ' This keeps only '04' applications with no active '01' counterpart, matching the
            ' header query.
            sql.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL)) ")
            If Not String.IsNullOrEmpty(strKey) Then
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" + escapeSqlValue(strKey) + "') ")
                sql.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" + CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") + "') ")
            End If
            'H30
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                ' This uses the same flag rules as the header query: "1" is an exact match, and
                ' "0" means not '1', including NULL.
                sql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" + strKey2 + "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                sql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If
            sql.AppendLine("ORDER BY ")
            ' Details sort by school serial number and then by certification ID, and editRecord
            ' keeps that order.
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
        Catch ex As Exception
            Throw ex
        End Try

        ' The builder is returned after the Try block, once all clauses have been appended.
        Return sql
    End Function

End Class
