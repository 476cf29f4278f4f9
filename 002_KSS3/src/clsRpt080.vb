Imports GrapeCity.ActiveReports

''' <summary>
''' Prepares the data and layout for a section report that lists certification filings. getReportSyu
''' reports the report kind and picks a layout file by school type. getPrintSQL_Header and
''' getPrintSQL build the query text for the header row and the detail rows; both use the same
''' location, year, status and filing-kind filters. After the caller runs those queries,
''' createHeader writes the first header row into four page-header text boxes of
''' clsReportcommon.srReport. editRecord then copies the detail rows of REPORT_TABLE into a
''' numbered, display-ready REPORT_TABLE_CNV table inside the same DataSet.
''' </summary>
Public Class clsRpt080

    ''' <summary>
    ''' Name of the table that editRecord adds to the DataSet. DataTableCollection.Add throws on a
    ''' duplicate name, so editRecord can succeed only once per DataSet.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' Report kind handed back by getReportSyu; clsRpt090 uses 1 for its layouts. The field is
    ''' Shared and public, so a change here affects every later caller.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

    ''' <summary>
    ''' ﾚﾎﾟｰﾄ種別、ﾚﾎﾟｰﾄの取得
    ''' </summary>
    ''' <param name="ReportSyu">緩和管理ﾚﾎﾟｰﾄ</param>
    ''' <param name="SelectedReport">設定する書式</param>
    ''' <param name="SchoolShu">学校種別</param>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE
            ' School types 01 and 04 share one layout. Any other code leaves SelectedReport with
            ' the value the caller passed in, because the ByRef parameter is assigned only in
            ' these branches.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki08.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki08.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki08.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' ﾍｯﾀﾞｰ作成
    ''' </summary>
    ''' <param name="dsReportHeader">ヘッダーデータセット</param>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            ' Only the first row of HEADER_TABLE is read. With no rows, Rows(0) throws and the
            ' exception is rethrown to the caller.
            Dim lstHead As New ArrayList
            Dim Txt As SectionReportModel.TextBox
            Dim CodeName As String

            '教免種(値)
            lstHead.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString)
            '学校名
            lstHead.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString)
            '授与資格区分(値)
            CodeName = dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString
            ' CODE_NAME1 is the name a DataAdapter gives the second CODE_NAME column of the header
            ' query, which is the course name from category 0005. Its first character is dropped,
            ' and an empty value makes Substring throw.
            lstHead.Add(CodeName.Substring(1))

            '再受領日―和暦表示
            lstHead.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' The first value is the school-type name from category 0007. Both of these names
            ' print as the single heading 公立; any other name is shown as read.
            If lstHead(0).ToString = "都道府県立" Or lstHead(0).ToString = "市町村立" Then
                lstHead(0) = "公立"
            End If

            'テキストボックスオブジェクトの設定
            Txt = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1")
            Txt.Text = lstHead(0).ToString

            Txt = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2")
            Txt.Text = lstHead(1).ToString

            Txt = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3")
            Txt.Text = lstHead(2).ToString

            Txt = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4")
            Txt.Text = lstHead(3).ToString

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' ﾃﾞｰﾀ変換
    ''' </summary>
    ''' <param name="dsReport">帳票データセット</param>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        Try
            Dim intCnt As Integer
            Dim newRow As DataRow
            Dim dt1 As DataTable

            ' The output table is added to the caller's DataSet, so the caller sees it after
            ' return. Every column is a string so that the placeholder "-" can sit in the date
            ' column.
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            '-----------------テーブル生成---------------------------------------
            '※総レコード数
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CON_NUMBER", GetType(String))
            '免許証番号
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String))
            '免許者氏名
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String))
            '取り扱い対象
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("EXTINCTION_REASON", GetType(String))
            '原簿記載日
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("ENTRANCE_DAY", GetType(String))
            '備考
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String))

            'テーブルを取得
            dt1 = dsReport.Tables(C_REPORT_TABLE)
            'レコード数分ループ
            intCnt = 0
            ' Rows are copied in the order REPORT_TABLE holds them, and CON_NUMBER numbers them in
            ' that same order.
            For Each row As DataRow In dsReport.Tables("REPORT_TABLE").Rows

                ' Rows.Add() with no values appends an empty row. Because the table starts empty,
                ' intCnt is always that row's index; for example, the third source row lands at
                ' index 2 and gets CON_NUMBER "3".
                dt1.Rows.Add()

                '※総レコード数
                dt1.Rows(intCnt)("CON_NUMBER") = (intCnt + 1).ToString

                '「免許証番号」
                dt1.Rows(intCnt)("CERTIFICATION_ID") = row("CERTIFICATION_ID").ToString

                '「免許者氏名」
                dt1.Rows(intCnt)("NAME") = row("NAME").ToString

                '「取り扱い対象」
                dt1.Rows(intCnt)("EXTINCTION_REASON") = row("CODE_NAME").ToString

                '「原簿記載日」
                If Not String.IsNullOrEmpty(row("DATE1").ToString) AndAlso IsDate(row("DATE1").ToString) Then
                    ' DATE1 is converted only when it is non-empty and parses as a date; otherwise
                    ' the column shows "-".
                    dt1.Rows(intCnt)("ENTRANCE_DAY") = clsWarekiCommon.str2Wareki(CDate(row("DATE1").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False)
                Else
                    dt1.Rows(intCnt)("ENTRANCE_DAY") = "-"
                End If

                '「備考（学校イニシャル　届出年月日）」
                dt1.Rows(intCnt)("BIKOU") = row("BIKOU").ToString

                intCnt += 1
            Next

            ' Clearing the local variable only drops this reference; the table stays in dsReport
            ' for the report to bind.
            dt1 = Nothing

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' 帳票データ抽出用SQL　ヘッダー項目
    ''' </summary>
    ''' <param name="bflg">届出書類ID指定(True:する False:しない)</param>
    ''' <returns>SQL文</returns>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As System.Text.StringBuilder
        Try
            Dim sb As New System.Text.StringBuilder

            ' DISTINCT collapses the one-row-per-filing join down to distinct combinations of the
            ' four header columns, and createHeader still uses only the first row.
            sb.AppendLine("SELECT DISTINCT ")
            sb.AppendLine("M_CODE_1.CODE_NAME, ")
            sb.AppendLine("M_CODE_2.CODE_NAME, ")
            sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sb.AppendLine("T_SHINSEIINFO.START_YM ")
            ' Every join except the last is wrapped in its own brackets, so this FROM opens one
            ' bracket per wrapped join. Adding a join means adding another bracket here.
            sb.AppendLine("FROM ((((T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            ' The category 0026 join keeps only filings whose SETVALUE has a code in that
            ' category, the same restriction getPrintSQL applies.
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_0 ON T_SHINSEIINFO.SETVALUE = M_CODE_0.CODE_VALUE ")
            sb.AppendLine("AND ((M_CODE_0.CATEGORY_CODE)='0026') ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            sb.AppendLine("WHERE ")
            ' param items 0 to 3 are matched by position to T_STATE_MANAGE's TDFK_ID, SCHOOL_SYU,
            ' SCHOOL_ID and COURSE, and item 5 is matched to CREDIT_FLAG. All of them are pasted
            ' into the text as quoted literals.
            sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString & "') ")
            ' The year comes from the shared clsDefine._intShoriNendo rather than from param, so
            ' it must be set before this text is built.
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                ' param item 4 is indexed with "06", the same code as the APPLY_KUBUN filter,
                ' which narrows the result to one T_STATE_MANAGE serial number.
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4)("06").ToString & "') ")
            End If
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ")
            sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '" & param.Item(5).ToString & "') ")
            sb.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sb.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            ' An empty or omitted strKey adds no date limit. Otherwise START_YM must fall in a
            ' half-open one-month range: a key on the first day of a month gives that day as the
            ' lower bound and the first day of the next month as the upper bound. CDate throws on
            ' a non-date key. The lower bound uses strKey's own text, so the key should also be in
            ' yyyy-MM-dd form for both bounds to compare alike.
            If Not String.IsNullOrEmpty(strKey) Then
                sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey & "') ")
                sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            ' Closes the bracket opened before the first WHERE condition; any new condition must
            ' be added before this line.
            sb.AppendLine(") ")

            '2021年度都合によりソート変更
            'Order By
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID" & "; ")

            Return sb

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' 帳票データ抽出用SQL　本文
    ''' </summary>
    ''' <param name="bflg">届出書類ID指定(True:する False:しない)</param>
    ''' <returns>SQL文</returns>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As System.Text.StringBuilder
        ' sb is declared outside Try so it can be returned after the block. Unlike the header
        ' query, there is no DISTINCT, so each matching filing yields one row.
        Dim sb As New System.Text.StringBuilder
        Try
            sb.AppendLine("SELECT ")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            sb.AppendLine("M_CODE.CODE_NAME, ")
            sb.AppendLine("T_JKSDAITYO_BASE.DATE1, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE4, ")
            sb.AppendLine("T_SHINSEIINFO.BIKOU ")
            sb.AppendLine("FROM (((T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO.SETVALUE = M_CODE.CODE_VALUE ")
            ' The category 0026 name of SETVALUE comes back as CODE_NAME, which editRecord copies
            ' into EXTINCTION_REASON.
            sb.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0026') ")

            'WHERE
            sb.AppendLine("WHERE ")
            sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4)("06").ToString & "') ")
            End If
            ' STATUS '1' matches the header query; clsRpt090 reads filings with STATUS '2'
            ' instead.
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ")
            sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '" & param.Item(5).ToString & "') ")

            'strKey指定があれば
            If Not String.IsNullOrEmpty(strKey) Then
                sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey & "') ")
                sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If

            sb.AppendLine(") ")
            '2021年度都合によりソート変更
            'Order By
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID" & "; ")

        Catch ex As Exception
            Throw ex
        End Try
        Return sb
    End Function
End Class
