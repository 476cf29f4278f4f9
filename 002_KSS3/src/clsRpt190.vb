' Builds the data for one report layout, where two SQL texts select the applications of one school
' state record and processing year that have status '2', kind '04' and KASAN_KBN '99', and that
' have no status '2' kind '01' application for the same certification and school serial.
' getPrintSQL_Header feeds the page heading and getPrintSQL feeds the student rows, and both use
' the same filter so heading and rows describe one set. createHeader and editRecord expect those
' results in a DataSet as HEADER_TABLE and REPORT_TABLE. getReportSyu picks the layout file from
' the school kind.
Imports System.Text

Public Class clsRpt190
    ''' <summary>
    ''' Name of the table editRecord adds to the caller's DataSet. A second call on the same DataSet
    ''' fails because the table collection rejects a duplicate name.
    ''' </summary>
    Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"


    ''' <summary>
    ''' Report_Type：帳票の種別　0:国私大文科系、1:国私大理科系、２：国私大一般、３：公立
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0


    ''' <summary>
    ''' ReportSyu always receives the shared REPORT_TYPE unchanged. Kinds "01" and "04" share one
    ''' layout. Any other value, including Nothing, leaves SelectedReport exactly as the caller
    ''' passed it.
    ''' </summary>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki19.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki19.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki19.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' clsReportcommon.srReport must already hold a layout whose PageHeader has TextBox1 to
    ''' TextBox4. Only row 0 of HEADER_TABLE is read, and an empty table throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            'ヘッダ情報を作成します
            Dim strPrintData As New Collections.ArrayList()
            strPrintData.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString())
            strPrintData.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString())
            ' The header query selects CODE_NAME twice, and a DataAdapter fill names the second
            ' copy CODE_NAME1, so this is M_CODE_2's name. Its first character is dropped, and an
            ' empty value throws ArgumentOutOfRangeException.
            strPrintData.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString().Substring(1))
            ' A NULL START_YM becomes an empty string, which CDate cannot convert, so the whole
            ' header fails.
            strPrintData.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' Prefectural and municipal kinds both print as one label. Only the displayed text
            ' changes, not the DataSet.
            If strPrintData(0).ToString() = "都道府県立" Or strPrintData(0).ToString() = "市町村立" Then
                strPrintData(0) = "公立"
            End If

            'ReportHeaderに書き込む
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strPrintData(0).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strPrintData(1).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strPrintData(2).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = strPrintData(3).ToString()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' REPORT_TABLE must already be in dsReport with CERTIFICATION_ID, NAME, SASHITOME_START_DT,
    ''' SASHITOME_END_DT and BIKOU. The DataSet is changed in place, and every value is stored as a
    ''' string.
    ''' </summary>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        Try
            ' 戻り値用データセットの定義
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CON_NUMBER", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("SASHITOME_KIKAN", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            '一覧表部分の値を設定
            Dim i As Integer = 0
            Dim dr As DataRow
            With dsReport.Tables(C_REPORT_TABLE)
                ' Rows(i) always addresses the row just added because the new table starts empty.
                ' For example, three source rows become rows 0 to 2 with CON_NUMBER "1", "2" and
                ' "3", in the order getPrintSQL sorts them.
                For Each dr In dsReport.Tables("REPORT_TABLE").Rows
                    .Rows.Add()
                    .Rows(i)("CON_NUMBER") = ((i + 1).ToString())
                    .Rows(i)("CERTIFICATION_ID") = dr("CERTIFICATION_ID").ToString()
                    .Rows(i)("NAME") = dr("NAME").ToString()
                    ' Both dates must convert. A NULL end date becomes an empty string, so CDate
                    ' throws and no table is produced. The two era-formatted dates are joined by a
                    ' full-width wave dash.
                    .Rows(i)("SASHITOME_KIKAN") = clsWarekiCommon.str2Wareki(CDate(dr("SASHITOME_START_DT").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True) & "～" & clsWarekiCommon.str2Wareki(CDate(dr("SASHITOME_END_DT").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True)
                    .Rows(i)("BIKOU") = dr("BIKOU").ToString()

                    i += 1
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its SQL literal; for example, a'b
    ''' becomes a''b. A Nothing value throws NullReferenceException.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' param positions 0 to 3 hold TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE. Position 4 holds
    ''' SERIAL_NUMBER and is read only when bflg is True, so four items are enough otherwise.
    ''' </summary>
    Public Shared Function getPrintSQL_Header(ByVal param As Collections.ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder
        Dim strSQL As StringBuilder
        Try

            'SSQLステートメント(学校の情報)の作成
            strSQL = New StringBuilder()
            ' The joins give one row per matching application, but the heading needs school-level
            ' values. DISTINCT collapses applications that share them, though rows with different
            ' START_YM still remain apart.
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            strSQL.AppendLine("FROM ")
            ' Each join is wrapped so the joins apply one pair at a time from the left. When a
            ' join is added, its opening parenthesis here needs a matching close after its ON
            ' clause.
            strSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            ' Together with the IS NULL condition below, this keeps only applications with no
            ' status '2' kind '01' record for the same certification and school serial.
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
            ' The third opening parenthesis wraps the whole condition list and is closed by the
            ' lone ")" near the end.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSql(param.Item(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSql(param.Item(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSql(param.Item(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSql(param.Item(3).ToString()) & "') ")
            ' The processing year is inserted as it stands, with no EscapeSql call.
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' Each condition limits its M_CODE alias to one category. Without it, a code value
            ' used in several categories would multiply the rows and the names.
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSql(param.Item(4).ToString()) & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='99') ")
            strSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

            ' A key on the first of a month gives a window from the key itself up to, but not
            ' including, the first of the next month, written as yyyy-MM-dd. strKey must be
            ' convertible by CDate, or the call throws.
            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & EscapeSql(strKey) & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            ' Closes the parenthesis opened with the TDFK_ID condition.
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            Return strSQL

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Uses the same joins and filter as the header query but without the two M_CODE joins and
    ''' their category conditions, so its rows match the heading's set. The selected columns are
    ''' exactly the ones editRecord reads. There is no DISTINCT, so a join that matches more than
    ''' once repeats a student.
    ''' </summary>
    Public Shared Function getPrintSQL(ByVal param As Collections.ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder
        Dim strSQL As New StringBuilder
        Try

            'SSQLステートメント(学生の情報)の作成
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.SASHITOME_START_DT, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.SASHITOME_END_DT, ")
            strSQL.AppendLine("T_SHINSEIINFO.BIKOU ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")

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
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSql(param.Item(0).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSql(param.Item(1).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSql(param.Item(2).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSql(param.Item(3).ToString()) & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSql(param.Item(4).ToString()) & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='99') ")
            strSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

            If Not String.IsNullOrEmpty(strKey) Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & EscapeSql(strKey) & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' strSQL is created before the Try, so the builder is returned after the block.
        Return strSQL

    End Function

End Class
