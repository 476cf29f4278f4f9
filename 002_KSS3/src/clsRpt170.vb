' Produces one school's printed list of applications: it picks a report layout by school type,
' builds the SQL for a header query and a detail query, turns the detail rows into display text
' with totals, and fills the page header and report footer. Both SQL builders apply the same
' filters: prefecture, school type, school, course, processing year, and optionally a
' state-management serial, a start month and a flag. createHeader reads a DataSet table named
' HEADER_TABLE, and editRecord reads one named REPORT_TABLE. createHeader and createfooter write
' into the shared clsReportcommon.srReport, so that layout must already be loaded. createfooter
' only reads totals that editRecord stored, so editRecord must run first.
Imports System.Text
Imports System.Data
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports

Public Class clsRpt170

    '帳票種類
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' Shared and writable, and returned as-is by getReportSyu; it stays 0 unless other code
    ''' assigns it.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

    ''' <summary>
    '''帳票種類を取得
    ''' </summary>
    ''' <param name="ReportSyu">帳票種類区分</param>
    ''' <param name="SelectedReport">処理のリスト</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' The report type is simply the shared value; only the layout file name depends on the
            ' school type.
            ReportSyu = REPORT_TYPE

            ' School types "01" and "04" share one layout. Any code other than "01" to "04" leaves
            ' the caller's SelectedReport unchanged, because the parameter is ByRef and no branch
            ' assigns it.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki17.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki17.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki17.rpx"
            End If

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    ''' <summary>ヘッダー　帳票出力情報を作成します。</summary>
    ''' <param name="dsReportHeader">帳票出力情報</param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            ' Only the first row of HEADER_TABLE is used, and an empty table makes Rows(0) throw.
            Dim strParam As New ArrayList
            strParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString())
            strParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString())
            ' Substring(1) drops the first character of this name; an empty value throws
            ' ArgumentOutOfRangeException.
            strParam.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString().Substring(1))
            ' START_YM must be a string that CDate can parse; clsWarekiCommon then turns the date
            ' into the display form selected by the enum value.
            strParam.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True))
            ' Both of these school-type names are printed as the single label "公立"; other names
            ' print unchanged.
            If strParam(0).ToString = "都道府県立" Or strParam(0).ToString = "市町村立" Then
                strParam(0) = "公立"
            End If
            ' The PageHeader section of the loaded layout must contain TextBox1 to TextBox4; a
            ' missing control leaves Nothing after the cast, and setting Text then fails.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), SectionReportModel.TextBox).Text = strParam(0).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), SectionReportModel.TextBox).Text = strParam(1).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), SectionReportModel.TextBox).Text = strParam(2).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), SectionReportModel.TextBox).Text = strParam(3).ToString()

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub


    ''' <summary>帳票出力用に編集します。</summary>
    ''' <param name="dsReport">帳票出力情報</param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        Try
            '桁数調整
            Dim rowcnt As Integer = dsReport.Tables("REPORT_TABLE").Rows.Count
            Dim intbasetotal As Integer = 0
            Dim intaddtotal As Integer = 0
            Dim intpaytotal As Integer = 0
            '帳票出力用に編集する  
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            '各項目を追加
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(System.String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(System.Int32)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(System.Int32)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(System.Int32)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(System.Int32)))
            '行数リセット
            Dim i As Integer = 0
            Dim dt As DataTable = dsReport.Tables(C_REPORT_TABLE)
            ' Each source row appends one blank display row, and i tracks its index, so source and
            ' display rows match by position.
            For Each row As DataRow In dsReport.Tables("REPORT_TABLE").Rows
                dt.Rows.Add()
                ' A SETVALUE of "23" prints the row with a blank certification ID. A null SETVALUE
                ' gives an empty string from ToString, so it falls to the else branch and the ID
                ' is shown.
                If Not IsDBNull(row("SETVALUE").ToString()) AndAlso row("SETVALUE").ToString() = "23" Then
                    dt.Rows(i)("CERTIFICATION_ID") = ""
                Else
                    dt.Rows(i)("CERTIFICATION_ID") = row("CERTIFICATION_ID").ToString()
                End If

                dt.Rows(i)("NAME") = row("NAME").ToString()
                dt.Rows(i)("KASAN_KBN_NAME") = clsReportcommon.convReportDispNon(row("KASAN_KBN_NAME").ToString())
                ' The raw amount objects, not strings, go to convReportDispAmount; createfooter
                ' formats the totals with the same call and flag, so footer and detail columns
                ' look alike.
                dt.Rows(i)("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(row("PLAN_BASE_AMOUNT"), True)
                dt.Rows(i)("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(row("PLAN_ADD_AMOUNT"), True)
                dt.Rows(i)("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(row("PLAN_PAY_AMOUNT"), True)
                dt.Rows(i)("INCOME_KIKAN") = clsReportcommon.convReportDispNon(row("INCOME_KIKAN").ToString())
                dt.Rows(i)("BIKOU") = row("BIKOU").ToString()
                '合計を計算
                clsReportcommon.calcTotalData(row("PLAN_BASE_AMOUNT"), intbasetotal)
                clsReportcommon.calcTotalData(row("PLAN_ADD_AMOUNT"), intaddtotal)
                clsReportcommon.calcTotalData(row("PLAN_PAY_AMOUNT"), intpaytotal)
                i += 1
            Next

            ' Totals are stored on display row 0 alone, and the TOTAL columns of later rows stay
            ' DBNull. An empty REPORT_TABLE leaves no row 0, so this line throws.
            dt.Rows(0)("TOTAL") = rowcnt
            dt.Rows(0)("BASETOTAL") = intbasetotal
            dt.Rows(0)("ADDTOTAL") = intaddtotal
            dt.Rows(0)("PAYTOTAL") = intpaytotal
            dt = Nothing

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>表示　帳票出力情報を作成します。</summary>
    ''' <param name="dsReport">帳票出力情報</param>
    ''' <remarks></remarks>
    Public Shared Sub createfooter(ByRef dsReport As DataSet)
        Try
            ' Needs the table that editRecord created; without it dt is Nothing and the first Rows
            ' access fails.
            Dim dt As DataTable = dsReport.Tables(C_REPORT_TABLE)
            ' The row count is printed with the counter suffix, so 12 source rows show as "12名".
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox22"), SectionReportModel.TextBox).Text = dt.Rows(0)("TOTAL") & "名"
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox28"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0)("BASETOTAL"), True)
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox25"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0)("ADDTOTAL"), True)
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox19"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0)("PAYTOTAL"), True)
            dt = Nothing

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' キー情報を作成します。
    ''' </summary>
    ''' <param name="param">選択された検索用パラメータ(clsDataConnect.SELECT_TDFK_REGIST：16～21)</param>
    ''' <returns>SQL文字列を返します</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As StringBuilder

        Try

            ' param holds TDFK_ID at index 0, SCHOOL_SYU at 1, SCHOOL_ID at 2 and COURSE at 3,
            ' plus the state-management serial at 4 when bflg is True. Each value has its single
            ' quotes doubled before it is placed inside a SQL literal.
            Dim strSQL As New StringBuilder

            ' The joins reach per-applicant rows, so the same header values repeat; DISTINCT
            ' leaves one row per distinct combination of code names, school name, START_YM and
            ' normalised flag.
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            ' The flag is normalised: '1' stays '1', and any other value, including NULL, becomes
            ' '0'.
            strSQL.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")
            strSQL.AppendLine("FROM ")
            ' Each INNER JOIN closes one of these opening parentheses after its ON clause, so
            ' adding or removing a join means changing the count here too.
            strSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
            ' The addition-category lookup always uses the master rows with TARGET_YEAR '201404',
            ' whatever the processing year, and is also narrowed to the selected school type and
            ' course.
            strSQL.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
            strSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param(1).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param(3).ToString().Replace("'", "''") & "')) ")
            strSQL.AppendLine("INNER JOIN ")
            ' Both M_CODE aliases join only on CODE_VALUE. The CATEGORY_CODE conditions in WHERE
            ' restrict each alias to one category, so that a school type or course value matches a
            ' single name.
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")

            ' Left join followed by the IS NULL test further down: an '04' application is kept
            ' only when the same certification and school serial has no status-2 application of
            ' kind '01'.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            strSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            strSQL.AppendLine(") AS TBL1 ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")

            strSQL.AppendLine("WHERE ")
            ' This condition opens one parenthesis more than it closes; the lone ")" after the
            ' optional filters closes it, so every added condition must go between the two.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString().Replace("'", "''") & "') ")
            ' The processing year is taken from clsDefine, not from param.
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

            ' With bflg set, results narrow to one state-management serial, and param must then
            ' have at least five items.
            If (bflg) Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString().Replace("'", "''") & "') ")
            End If

            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

            ' A non-empty strKey selects one month as a half-open text range. For example,
            ' "2014-05-01" gives START_YM >= '2014-05-01' and < '2014-06-01'. strKey must parse
            ' with CDate, and START_YM must use the same yyyy-MM-dd text form.
            If (Not String.IsNullOrEmpty(strKey)) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            ' strKey2 "1" keeps only rows whose flag is '1', and "0" keeps rows whose normalised
            ' flag is '0', which includes NULL. Any other value adds no flag condition.
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If

            strSQL.AppendLine(") ")

            ' Header rows come out ordered by start month, then by normalised flag.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")

            Return strSQL

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' 印刷用のSelect構文を取得する
    ''' </summary>
    ''' <param name="param">選択された検索用パラメータ(clsDataConnect.SELECT_TDFK_REGIST：16～21)</param>
    ''' <returns>SQL文字列を返します</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As StringBuilder
        ' The builder is declared outside the Try block so that it can be returned after it.
        Dim strSQL As New StringBuilder
        Try


            ' Uses the same joins and filters as getPrintSQL_Header but leaves out the M_CODE
            ' joins, their category filters and DISTINCT, so it returns one row per matching
            ' application.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
            ' SETVALUE is selected only so that editRecord can blank the certification ID when the
            ' value is "23".
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
            strSQL.AppendLine("T_SHINSEIINFO.BIKOU ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ")
            strSQL.AppendLine("ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
            strSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param(1).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param(3).ToString().Replace("'", "''") & "')) ")


            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("(SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            strSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            strSQL.AppendLine(") AS TBL1 ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString().Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString().Replace("'", "''") & "') ")

            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            If (bflg) Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString().Replace("'", "''") & "') ")
            End If

            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

            If (Not String.IsNullOrEmpty(strKey)) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            ' The same strKey2 rule as in the header query, so header and detail rows are split by
            ' the same flag.
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If

            strSQL.AppendLine(") ")

            ' Detail rows come out ordered by state-management serial, then by certification ID;
            ' editRecord keeps this order.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw (ex)
        End Try

        Return strSQL
    End Function
End Class
