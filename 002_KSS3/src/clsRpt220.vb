' Builds one printed list from database rows. getReportSyu picks the layout file by school type.
' getPrintSQL_Header and getPrintSQL build a header query and a detail query from the same filter
' list. createHeader fills the page header from HEADER_TABLE, editRecord copies REPORT_TABLE rows
' into a numbered REPORT_TABLE_CNV table, and createfooter writes the head count. The header and
' footer methods write into the shared report object clsReportcommon.srReport, so its layout must
' already contain the named controls. Every method rethrows any exception to its caller.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports System.Text

Public Class clsRpt220
    ''' <summary>
    ''' Name of the table editRecord adds to the caller's DataSet; it must not already exist there,
    ''' because adding a second table with this name throws.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' Returned as ReportSyu by getReportSyu. It starts at 0, and being Shared, any change to it is
    ''' seen by every caller.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0
    '帳票タイプ


    '選択された学校種別により使用する帳票を取得する
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' ReportSyu is always set. SelectedReport is only assigned for codes 01 to 04; for any
            ' other code it keeps whatever value the caller passed in.
            ReportSyu = REPORT_TYPE
            ' Codes 01 and 04 share one layout, so both yield KokusiYoshiki22.rpx.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki22.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki22.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki22.rpx"
            End If
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    'ヘーダー部の作成
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            Dim al As New ArrayList
            ' Only the first row of HEADER_TABLE is read. The DISTINCT header query can still
            ' return several rows, for example when START_YM differs, and then whichever row comes
            ' first is used. An empty HEADER_TABLE throws here.
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString)
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)        '学校名
            ' The second code name selected by the header query is read here as CODE_NAME1.
            ' Substring(1) drops its first character, so an empty value throws
            ' ArgumentOutOfRangeException.
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1))   'おおめだし
            ' START_YM is passed through clsWarekiCommon.str2Wareki with format e12RyGgYyMm before
            ' it is displayed.
            al.Add(clsWarekiCommon.str2Wareki(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString, clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            '公立の場合、県立の文言考慮
            If al(0).ToString = "都道府県立" Or al(0).ToString = "市町村立" Then
                al(0) = "公立"
            End If

            ' The four list entries go to PageHeader TextBox1 to TextBox4 in list order, so the
            ' layout loaded into srReport must contain all four controls.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), SectionReportModel.TextBox).Text = al(0).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), SectionReportModel.TextBox).Text = al(1).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), SectionReportModel.TextBox).Text = al(2).ToString
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), SectionReportModel.TextBox).Text = al(3).ToString
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    '変換レコード生成
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        Dim p As Integer
        Dim dr As DataRow
        Dim dtReport As DataTable

        Try

            '変換データテーブルへの列を作成
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            ' All four columns hold strings; each of these lines only adds one column to the new
            ' table.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CON_NUMBER", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            p = 0
            dtReport = dsReport.Tables(C_REPORT_TABLE)
            ' Rows are copied in the order the detail query returned them. CON_NUMBER is a 1-based
            ' running number, so three source rows get 1, 2 and 3. Database nulls become empty
            ' strings through ToString.
            For Each dr In dsReport.Tables("REPORT_TABLE").Rows
                ' Rows.Add() appends a blank row that index p then addresses. This holds because
                ' the table starts empty and p advances once per added row.
                dtReport.Rows.Add()
                dtReport.Rows(p).Item("CON_NUMBER") = (p + 1).ToString
                dtReport.Rows(p).Item("CERTIFICATION_ID") = dr.Item("CERTIFICATION_ID").ToString
                dtReport.Rows(p).Item("NAME") = dr.Item("NAME").ToString
                dtReport.Rows(p).Item("BIKOU") = dr.Item("BIKOU").ToString
                p += 1
            Next
            ' Only the local reference is cleared; the filled table stays in dsReport.
            dtReport = Nothing

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Sub

    Public Shared Sub createfooter(ByRef dsReport As DataSet)
        Try
            Dim count As Integer
            ' The count is taken from the source REPORT_TABLE, so it does not depend on editRecord
            ' having run. For example, 12 rows print as 12名.
            count = dsReport.Tables("REPORT_TABLE").Rows.Count
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox20"), SectionReportModel.TextBox).Text = count.ToString & "名"

        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    'ＳＱＬの生成
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional strKey As String = "") As StringBuilder
        Try
            Dim strSQL As New StringBuilder
            ' The header query uses the same joins and filters as getPrintSQL, plus two M_CODE
            ' lookups. It returns the school-type name, course name, school name and START_YM.
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            strSQL.AppendLine("INNER JOIN ")
            ' M_CODE_1 resolves the school's SCHOOL_SYU and M_CODE_2 its COURSE. The CATEGORY_CODE
            ' filters below restrict each alias to its own category, 0007 and 0005.
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            strSQL.AppendLine("WHERE ")
            ' param needs at least six entries. Entries 0 to 3 fill the four T_STATE_MANAGE keys.
            ' Entry 4 is read only when bflg is True, and it is indexed late-bound with the key
            ' "02". Entry 5 supplies CREDIT_FLAG. Each value has its single quotes doubled so it
            ' stays inside its literal. TARGET_YEAR comes from clsDefine._intShoriNendo rather
            ' than param, and STATUS 3 and APPLY_KUBUN 02 are fixed.
            strSQL.AppendLine("( ")
            '地方公共団体ID
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            '学校種別
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            '学校ＩＤ
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            '課程
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            '処理年度
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            'コード種別
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            'コード種別
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            'シリアル番号
            If bflg Then strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("02").ToString.Replace("'", "''") & "')  ")
            'ステータス
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            '申請区分
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='02') ")
            '単位認定フラグ
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param(5).ToString.Replace("'", "''") & "') ")

            ' A non-empty strKey limits START_YM to one month. The lower bound is strKey as
            ' passed, and the upper bound is CDate(strKey) plus one month, written as yyyy-MM-dd.
            ' A key on the first of a month therefore covers exactly that calendar month. A strKey
            ' that is not a date makes CDate throw.
            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            strSQL.AppendLine(") ")
            ' This ordering decides which row comes first, and createHeader uses only that row.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            Return strSQL
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Function

    'ＳＱＬの生成
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional strKey As String = "") As StringBuilder
        ' The detail query returns CERTIFICATION_ID, NAME and BIKOU for each matching application,
        ' and editRecord copies these rows. Its filters mirror getPrintSQL_Header without the
        ' M_CODE joins, so a filter change belongs in both.
        Dim strSQL As New StringBuilder
        Try
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_SHINSEIINFO.BIKOU ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            '地方公共団体ID
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            '学校種別
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            '学校ＩＤ
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            '課程
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            '処理年度
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            'シリアル番号
            If bflg Then strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("02").ToString.Replace("'", "''") & "')  ")
            'ステータス
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            '申請区分
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='02') ")
            '単位認定フラグ
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param(5).ToString.Replace("'", "''") & "') ")
            ' This is the same one-month window as in getPrintSQL_Header. Both queries need the
            ' same strKey for the header and the list to cover the same month.
            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If


            strSQL.AppendLine(") ")
            ' This order becomes the CON_NUMBER sequence assigned by editRecord.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            Return strSQL
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Function
End Class
