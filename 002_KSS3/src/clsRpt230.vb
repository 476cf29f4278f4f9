' Builds a second printed list the same way: a layout chosen by school type, a header query and a
' detail query sharing one filter list, a page header filled from HEADER_TABLE, and detail rows
' copied into a numbered REPORT_TABLE_CNV. It selects applications with STATUS 2 instead of 3 and
' applies no CREDIT_FLAG filter. All output goes into the shared clsReportcommon.srReport, whose
' layout must contain the named controls. Every method rethrows exceptions to its caller.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export
Imports System.Text

Public Class clsRpt230
    ''' <summary>
    ''' Name of the table editRecord adds to the caller's DataSet; a second add under the same name
    ''' throws.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' Returned as ReportSyu by getReportSyu. Being Shared, any change to it affects every caller.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0
    '帳票タイプ


    '選択された学校種別により使用する帳票を取得する
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' ReportSyu is always set. SelectedReport stays as passed in for codes other than 01
            ' to 04.
            ReportSyu = REPORT_TYPE
            ' Codes 01 and 04 share the KokusiYoshiki23.rpx layout.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki23.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki23.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki23.rpx"
            End If
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    'ヘーダー部の作成
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            Dim al As New ArrayList
            ' Only the first header row is used. An empty HEADER_TABLE throws here, and when the
            ' DISTINCT query returns several rows, the first one wins.
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString)
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)        '学校名
            ' The second code name arrives as CODE_NAME1. Its first character is dropped, so an
            ' empty value throws.
            al.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1))   'おおめだし
            ' START_YM is formatted through clsWarekiCommon.str2Wareki with e12RyGgYyMm.
            al.Add(clsWarekiCommon.str2Wareki(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString, clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            '公立の場合、県立の文言考慮
            If al(0).ToString = "都道府県立" Or al(0).ToString = "市町村立" Then
                al(0) = "公立"
            End If

            ' The values fill PageHeader TextBox1 to TextBox4 in list order, so these controls
            ' must exist in the layout loaded into srReport.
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
            ' Each line adds one string column to the new table.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CON_NUMBER", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            p = 0
            dtReport = dsReport.Tables(C_REPORT_TABLE)
            ' Rows keep the detail query's SERIAL_NUMBER, CERTIFICATION_ID order. CON_NUMBER runs
            ' from 1, so the fourth row gets 4. Nulls become empty strings.
            For Each dr In dsReport.Tables("REPORT_TABLE").Rows
                ' The blank row appended here is then addressed by index p, which matches because
                ' p grows by one per added row, starting from an empty table.
                dtReport.Rows.Add()
                dtReport.Rows(p).Item("CON_NUMBER") = (p + 1).ToString
                dtReport.Rows(p).Item("CERTIFICATION_ID") = dr.Item("CERTIFICATION_ID").ToString
                dtReport.Rows(p).Item("NAME") = dr.Item("NAME").ToString
                dtReport.Rows(p).Item("BIKOU") = dr.Item("BIKOU").ToString
                p += 1
            Next
            dtReport = Nothing

        Catch oExcept As Exception
            Throw oExcept
        End Try

    End Sub

    Public Shared Sub createfooter(ByRef dsReport As DataSet)
        Try

            Dim count As Integer
            ' The head count comes from the source REPORT_TABLE rows, so 7 rows print as 7名
            ' whether or not editRecord has run.
            count = dsReport.Tables("REPORT_TABLE").Rows.Count

            With dsReport.Tables(C_REPORT_TABLE)

                CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox20"), SectionReportModel.TextBox).Text = count.ToString & "名"

            End With
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Sub

    'ＳＱＬの生成
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional strKey As String = "") As StringBuilder
        Try
            Dim strSQL As New StringBuilder
            ' The header query returns the school-type name, course name, school name and
            ' START_YM. It uses the same filters as getPrintSQL plus two M_CODE lookups.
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
            ' M_CODE_1 matches SCHOOL_SYU and M_CODE_2 matches COURSE, each narrowed by its
            ' CATEGORY_CODE filter below.
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            ' param entries 0 to 3 fill the four T_STATE_MANAGE keys. Entry 4 is read directly
            ' through ToString, and only when bflg is True. Entry 5 is not read here. Single
            ' quotes are doubled in each value. STATUS 2 and APPLY_KUBUN 02 are fixed, and the
            ' parenthesised group closes after APPLY_KUBUN.
            strSQL.AppendLine("WHERE ")
            '地方公共団体ID
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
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
            If bflg Then strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            'ステータス
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            '申請区分
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='02')) ")
            ' The month window is appended after the closing parenthesis. Because it is joined
            ' with AND, it narrows the result just as it would inside the group. The upper bound
            ' is CDate(strKey) plus one month, so a non-date strKey throws.
            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            ' Header rows come out in this order, and createHeader keeps only the first.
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
        Dim strSQL As New StringBuilder
        Try
            ' The detail query returns CERTIFICATION_ID, NAME and BIKOU for editRecord to copy.
            ' Its filters mirror getPrintSQL_Header without the M_CODE joins, so changes belong in
            ' both.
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
            '地方公共団体ID
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")
            '学校種別
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            '学校ＩＤ
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            '課程
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")
            '処理年度
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            'シリアル番号
            If bflg Then strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            'ステータス
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            '申請区分
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='02')) ")
            ' This is the same one-month START_YM window as in the header query; both need the
            ' same strKey to describe the same month.
            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            ' This order becomes the CON_NUMBER sequence that editRecord assigns.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            Return strSQL
        Catch oExcept As Exception
            Throw oExcept
        End Try
    End Function
End Class
