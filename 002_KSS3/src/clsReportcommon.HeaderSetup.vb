' Fills ActiveReports section reports from row 0 of HEADER_TABLE and, for head-count layouts, row
' 0 of SYUKEI_TABLE. Both methods branch on the last three characters of the report ID.
' createHeader writes four header fields into the shared srReport for four IDs and hands every
' other listed ID to a per-report class. edtNinzuSyukei loads an .rpx template into the caller's
' report, fills its totals, and then writes the same header fields. Each method logs start and end
' at trace level and passes any exception on to its caller.
Imports GrapeCity.ActiveReports


Partial Public Class clsReportcommon

    'レポートID

    ''' <summary>
    ''' ヘッダー設定
    ''' </summary>
    Public Shared Sub createHeader(ByVal strREPORT_ID As String, ByVal dsReportHeader As System.Data.DataSet)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] createHeader：開始")

            '引数出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " & strREPORT_ID)

            ' Holds the four header strings in display order: setting type, school, course and
            ' year. Because they are collected first, index 0 can be rewritten before all four are
            ' copied to TextBox1–TextBox4.
            Dim arySchoolList As New ArrayList

            ' Only the last three characters take part in the match. For example, an ID ending in
            ' "021" is compared as "021" no matter what comes before it. There is no Case Else, so
            ' an ID that matches no constant leaves the header untouched and raises no error.
            Select Case Microsoft.VisualBasic.Right(strREPORT_ID, 3)
                Case REPORT_ID_021, REPORT_ID_022, REPORT_ID_051, REPORT_ID_052
                    ' Reads row 0 directly, so an empty HEADER_TABLE or a missing table makes this
                    ' line throw. The Catch below then rethrows the exception to the caller.
                    arySchoolList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString)                 '設置区分
                    arySchoolList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)             '学校名
                    ' Substring(1) drops the first character, so "Xabc" becomes "abc". A DBNull or
                    ' empty value turns into "" through ToString, and Substring(1) on "" throws
                    ' ArgumentOutOfRangeException.
                    arySchoolList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1)) '課程名
                    ' The START_YM text must be parseable by CDate under the current culture, or
                    ' an InvalidCastException is thrown. The resulting date is formatted by
                    ' str2Wareki with the e12RyGgYyMm type and the True flag.
                    arySchoolList.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))   '年度
                    '設置区分　変換処理　都道府県　市町村が入っていたら　”公立”を設定する
                    If arySchoolList(0).ToString = "都道府県立" Or arySchoolList(0).ToString = "市町村立" Then
                        ' Only the two exact strings are replaced. Any other setting-type value is
                        ' shown as it is.
                        arySchoolList(0) = "公立"
                    Else
                    End If
                    ' Writes to the shared srReport, not to a report passed in. srReport must
                    ' already hold a PageHeader section with TextBox1–TextBox4 before this method
                    ' is called.
                    CType(srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arySchoolList(0).ToString
                    CType(srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arySchoolList(1).ToString
                    CType(srReport.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arySchoolList(2).ToString
                    CType(srReport.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = arySchoolList(3).ToString

                ' Every remaining listed ID hands the whole header to its own class and passes
                ' only the dataset. For these IDs srReport is not touched here, and HEADER_TABLE
                ' is not read here.
                Case REPORT_ID_08
                    clsRpt080.createHeader(dsReportHeader)

                Case REPORT_ID_11
                    clsRpt110.createHeader(dsReportHeader)

                Case REPORT_ID_14
                    clsRpt140.createHeader(dsReportHeader)

                Case REPORT_ID_161
                    clsRpt161.createHeader(dsReportHeader)

                Case REPORT_ID_162
                    clsRpt162.createHeader(dsReportHeader)

                Case REPORT_ID_17
                    clsRpt170.createHeader(dsReportHeader)

                Case REPORT_ID_19
                    clsRpt190.createHeader(dsReportHeader)

                Case REPORT_ID_22
                    clsRpt220.createHeader(dsReportHeader)

                Case REPORT_ID_23
                    clsRpt230.createHeader(dsReportHeader)

                Case REPORT_ID_261
                    clsRpt261.createHeader(dsReportHeader)

                Case REPORT_ID_262
                    clsRpt262.createHeader(dsReportHeader)

                Case REPORT_ID_27
                    clsRpt270.createHeader(dsReportHeader)

                Case REPORT_ID_381
                    clsRpt381.createHeader(dsReportHeader)

                Case REPORT_ID_382
                    clsRpt382.createHeader(dsReportHeader)

                Case REPORT_ID_401
                    clsRpt401.createHeader(dsReportHeader)

                Case REPORT_ID_402
                    clsRpt402.createHeader(dsReportHeader)

                Case REPORT_ID_431
                    clsRpt431.createHeader(dsReportHeader)

                Case REPORT_ID_432
                    clsRpt432.createHeader(dsReportHeader)

            End Select

        Catch ex As Exception
            ' Passes any failure on to the caller. The Finally block still logs the end marker,
            ' whether the method succeeded or failed.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] createHeader：終了")
        End Try
    End Sub

    ''' <summary>
    ''' rpt1 is passed ByRef but is never reassigned. The caller's report object is changed in
    ''' place, first by LoadLayout and then by the text assignments. The steps always run in this
    ''' order: load the template, fill the totals, then fill the header.
    ''' </summary>
    Public Shared Sub edtNinzuSyukei(ByVal strREPORT_ID As String, ByVal dsReportHeader As System.Data.DataSet, ByVal dsReportDetail As System.Data.DataSet, ByRef rpt1 As GrapeCity.ActiveReports.SectionReport)
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] edtNinzuSyukei：開始")

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " & strREPORT_ID)
            ' These debug lines read HEADER_TABLE row 0 before any branch runs. An empty header
            ' table therefore throws here, even for IDs that end up in Case Else.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " dsReportHeader : " & dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString())
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " dsReportHeader : " & dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString())
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " dsReportHeader : " & dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString())
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " dsReportHeader : " & dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString())

            ' Every template path is this configured folder joined with a fixed .rpx file name
            ' chosen by the report ID.
            Dim dir As String = clsDefine._strConfReportTemplateFolder
            Dim reportfilecontent As String = String.Empty

            Select Case Microsoft.VisualBasic.Right(strREPORT_ID, 3)
                Case REPORT_ID_021, REPORT_ID_022
                    ' The suffix is checked again inside the shared Case to choose between the -1
                    ' and -2 template variants.
                    If Microsoft.VisualBasic.Right(strREPORT_ID, 3) = REPORT_ID_021 Then
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki02-1.rpx")
                    Else
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki02-2.rpx")
                    End If
                    ' The reader is disposed as soon as the layout has been loaded. A missing or
                    ' malformed template file throws here, and the exception reaches the caller.
                    Using reader As New System.Xml.XmlTextReader(reportfilecontent)
                        rpt1.LoadLayout(reader)
                    End Using
                    ' Each total is the column text with "名" appended, so a sum2 value of 12 shows
                    ' as "12名". The position of each total is set by this mapping, not by column
                    ' order. TextBox6 is skipped, sum1 goes to TextBox10, and sum0 goes to
                    ' TextBox12.
                    CType(rpt1.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum2").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum3").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum4").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox9"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum5").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox10"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum1").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox11"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum6").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox12"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum0").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox13"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sumALL").ToString() & "名"

                ' Same eight-box mapping as the 02 pair. Only the template files differ: 05-1 or
                ' 05-2.
                Case REPORT_ID_051, REPORT_ID_052
                    If Microsoft.VisualBasic.Right(strREPORT_ID, 3) = REPORT_ID_051 Then
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki05-1.rpx")
                    Else
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki05-2.rpx")
                    End If
                    Using reader As New System.Xml.XmlTextReader(reportfilecontent)
                        rpt1.LoadLayout(reader)
                    End Using
                    CType(rpt1.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum2").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum3").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum4").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox9"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum5").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox10"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum1").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox11"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum6").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox12"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum0").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox13"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sumALL").ToString() & "名"

                ' This pair loads the 15-x templates and fills only seven boxes. sumALL goes into
                ' TextBox12, and sum0 and TextBox13 are not used.
                Case REPORT_ID_161, REPORT_ID_162
                    If Microsoft.VisualBasic.Right(strREPORT_ID, 3) = REPORT_ID_161 Then
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki15-1.rpx")
                    Else
                        reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki15-2.rpx")
                    End If
                    Using reader As New System.Xml.XmlTextReader(reportfilecontent)
                        rpt1.LoadLayout(reader)
                    End Using
                    CType(rpt1.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum2").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum3").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum4").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox9"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum5").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox10"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum1").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox11"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum6").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox12"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sumALL").ToString() & "名"

                ' Report 17 loads the KyotsuYoshiki16-1 template. It uses the same seven-box
                ' mapping as the 161/162 pair.
                Case REPORT_ID_17
                    reportfilecontent = IO.Path.Combine(dir, "KyotsuYoshiki16-1.rpx")
                    Using reader As New System.Xml.XmlTextReader(reportfilecontent)
                        rpt1.LoadLayout(reader)
                    End Using
                    CType(rpt1.Sections("Detail").Controls("TextBox5"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum2").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox7"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum3").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox8"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum4").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox9"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum5").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox10"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum1").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox11"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sum6").ToString() & "名"
                    CType(rpt1.Sections("Detail").Controls("TextBox12"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportDetail.Tables("SYUKEI_TABLE").Rows(0).Item("sumALL").ToString() & "名"

                ' An unmatched ID loads no template and sets no totals, so rpt1 keeps whatever
                ' layout it already had. The header code below still runs against that layout.
                Case Else
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] edtNinzuSyukei：対象外")

            End Select

            '設置区分　変換処理　都道府県　市町村が入っていたら　”公立”を設定する
            If dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString = "都道府県立" Or dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString = "市町村立" Then
                CType(rpt1.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = "公立"
            Else
                CType(rpt1.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString
            End If
            CType(rpt1.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString
            ' The same Substring(1) rule applies here as in createHeader: an empty CODE_NAME1
            ' throws, and one character yields "".
            CType(rpt1.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1)
            ' The year text goes through the same CDate and str2Wareki conversion as in
            ' createHeader, so an unparseable START_YM stops the method here.
            CType(rpt1.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True)

        Catch ex As Exception
            Throw ex
        Finally
            ' Logged in Finally, so the end marker appears even when an earlier line has thrown.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] edtNinzuSyukei：終了")
        End Try
    End Sub

End Class
