' Shared helpers of clsReportcommon that load ActiveReports templates, fill them from the database
' and format values for display. getPageReport and getpdReport load a page-based template named by
' SelectedReport from the configured template folder and attach runtime_LocateDataSource so the
' document can ask for its data. getSectionReport loads a section layout, fills a header table and
' a data table, and runs the report itself. setIniData reads a companion .ini file into
' dtIniTable, which GetIniWord later searches, so setIniData must run first. The remaining
' functions turn single values into display strings, using a dash or blank for values
' CheckSetValue rejects, and convert months between calendar order and an order starting in April.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Drawing
Imports GrapeCity.ActiveReports.Document.Section
Imports System.IO

Partial Public Class clsReportcommon

    'レポートの帳票番号に設定されている文字列から選択ディレクトリを設定

    Public Shared Function getPageReport(ByVal strREPORT_ID As String, ByVal strDBFile As String) As Integer 'A4横対応

        ' Returns the number of rows the data query produced. The result keeps its default of 0
        ' whenever the function leaves before the count is assigned, for example for an
        ' unrecognised school type. The loaded template, document, dataset and table are kept in
        ' shared fields for later calls.
        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPageReport(様式出力)：開始")
            ' strREPORT_ID must not be Nothing, since ToString is called on it here for logging.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " + strREPORT_ID.ToString)
            '---------------------------------------------------------------------------------------

            Dim fName As String = ""
            Dim reportPath As String = ""

            fName = clsDefine._strConfReportTemplateFolder
            ' SelectedReport must already hold the template file name before this call; it is read
            ' here, not set.
            reportPath = fName + "\" + SelectedReport

            reportFile = New FileInfo(reportPath)
            ' The PageReport parses the template and the PageDocument wraps it; both replace any
            ' report left in the shared fields by an earlier call.
            pageReport = New GrapeCity.ActiveReports.PageReport(reportFile)
            pdReport = New PageDocument(pageReport)

            Dim strSql As String = ""

            ' The school type picks the SQL builder: 01 and 04 share one, while 02 and 03 each
            ' have their own. Any other value leaves strSql empty, so no query runs and the
            ' function returns 0.
            If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                strSql = getPrintSQL_Siritu(strREPORT_ID, "", "")
            End If
            If strSchoolSyu = "02" Then
                strSql = getPrintSQL_Kenritu(strREPORT_ID, "", "")
            End If
            If strSchoolSyu = "03" Then
                strSql = getPrintSQL_Itiritu(strREPORT_ID, "", "")
            End If

            dsReport = New DataSet()
            PrintTable = New DataTable()

            Using cbc As New clsDBCommon

                ' Close runs on failure before the exception is rethrown, so the connection is not
                ' left open; the Using block then disposes the object.
                Try
                    If strSql <> "" Then
                        cbc.Open(strDBFile)
                        cbc.Fill(strSql, dsReport, "REPORT_TABLE")
                        cbc.Close()
                    End If
                Catch ex As Exception
                    cbc.Close()
                    Throw
                End Try

            End Using

            ' REPORT_TABLE exists only when Fill ran, so its absence means no SQL was built.
            If Not dsReport.Tables.Contains("REPORT_TABLE") Then
                Exit Function
            End If
            ' The count is stored before the zero check, so an empty result returns 0 without
            ' building the table or attaching handlers.
            getPageReport = dsReport.Tables("REPORT_TABLE").Rows.Count

            If dsReport.Tables("REPORT_TABLE").Rows.Count = 0 Then
                Exit Function
            End If

            '様式出力(A4横対応)1 ↓
            makeTable(strREPORT_ID, dsReport)
            ' The document and its PageReport document both get the same handler, so whichever one
            ' raises LocateDataSource while rendering is answered by runtime_LocateDataSource.
            AddHandler pdReport.LocateDataSource, AddressOf runtime_LocateDataSource
            AddHandler pdReport.PageReport.Document.LocateDataSource, AddressOf runtime_LocateDataSource
            ' DataSet.Clear removes the rows once makeTable has used them; the table structure
            ' remains.
            dsReport.Clear()
            '様式出力(A4横対応)1 ↑

        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPageReport(様式出力)：終了")
            '---------------------------------------------------------------------------------------
        End Try

    End Function

    ''' <summary>
    ''' Loads a section layout, fills a header table and a data table over one connection, applies
    ''' them and runs the report, returning the data row count. It returns 0 when no query ran; when
    ''' the data table has no rows, the report is not run and 0 is returned.
    ''' </summary>
    Public Shared Function getSectionReport(ByVal strREPORT_ID As String, ByVal strDBFile As String) As Integer

        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getSectionReport(様式出力)：開始")
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " + strREPORT_ID.ToString)
            ' strDBFile must not be Nothing, since ToString is called on it for logging.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "    DBFile : " + strDBFile.ToString)
            '---------------------------------------------------------------------------------------

            Dim iRet As Integer = 0
            Dim fName As String = ""
            Dim fPath As String = ""
            Dim strSql As String = ""
            Dim strSqlheader As String = ""
            Dim reportID As String

            fName = clsDefine._strConfReportTemplateFolder
            fPath = fName + "\" + SelectedReport
            dsReportHeader = New DataSet()
            dsReport = New DataSet()
            srReport = New SectionReport()

            'レポートの雛形(rdlx)のデータを貼り付け
            Using xmlReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(fPath)
                ' The template path points at an XML layout that LoadLayout reads; the reader is
                ' closed by Using before any query runs.
                srReport.LoadLayout(xmlReader)
            End Using
            'レポートのヘッダー(所属課・機関・校名・・・) 取得SQL文生成
            strSqlheader = ""
            strSqlheader = getPrintSQL_Header(strREPORT_ID, "", "")
            'レポートのデータ 取得SQL文生成
            strSql = ""
            '各種レポート作成用で使用している(様式番号が021,022,051,052)
            reportID = Right(strREPORT_ID, 3)
            ' Only the last three characters of the ID decide the branch. These four IDs use the
            ' school-type builders, which are the same IDs for which getTableName answers
            ' REPORT_TABLE; all other IDs use getPrintSQL.
            If reportID = REPORT_ID_021 Or reportID = REPORT_ID_022 Or reportID = REPORT_ID_051 Or reportID = REPORT_ID_052 Then
                '専任・非常勤分配置作成用で使用している( 専任・非常勤分配置_・・・ )
                If strSchoolSyu = "01" Or strSchoolSyu = "04" Then
                    strSql = getPrintSQL_Siritu(strREPORT_ID, "", "")
                End If
                If strSchoolSyu = "02" Then
                    strSql = getPrintSQL_Kenritu(strREPORT_ID, "", "")
                End If
                If strSchoolSyu = "03" Then
                    strSql = getPrintSQL_Itiritu(strREPORT_ID, "", "")
                End If
            Else
                strSql = getPrintSQL(strREPORT_ID, "")
            End If

            Using cbc As New clsDBCommon

                Try
                    ' Both fills run together or not at all, so HEADER_TABLE and REPORT_TABLE
                    ' either both exist or are both missing; the later row count on REPORT_TABLE
                    ' relies on this.
                    If (strSqlheader <> "") And (strSql <> "") Then
                        cbc.Open(strDBFile)
                        cbc.Fill(strSqlheader, dsReportHeader, "HEADER_TABLE")
                        cbc.Fill(strSql, dsReport, "REPORT_TABLE")
                        cbc.Close()
                    End If
                Catch ex As Exception
                    cbc.Close()
                    Throw
                End Try

            End Using

            ' A missing header table means neither query ran, so the function leaves with 0.
            If Not dsReportHeader.Tables.Contains("HEADER_TABLE") Then
                Exit Function
            End If
            ' The header is applied only when rows came back; an empty header still lets the data
            ' part continue.
            If (dsReportHeader.Tables("HEADER_TABLE").Rows.Count) <> 0 Then
                'レポートのヘッダー部分を設定
                createHeader(strREPORT_ID, dsReportHeader)
                dsReportHeader.Clear()
            End If

            'レポートのデータ部分を設定
            editRecord(strREPORT_ID) 'クラスは複数レコード出力なのでSECTIONレポートでは使っていないが時間がなかったのでそのまま

            ' Example: 12 data rows bind dsReport with REPORT_TABLE as the member, run the report
            ' and return 12, while 0 rows skip binding and running and return 0.
            iRet = dsReport.Tables("REPORT_TABLE").Rows.Count
            If iRet <> 0 Then
                'データをアクションレポートに設定
                srReport.DataSource = dsReport
                srReport.DataMember = "REPORT_TABLE"
                'レポート実行
                srReport.Run()

                ' Rows are cleared only after Run has rendered the pages from them.
                dsReport.Clear()
            End If

            getSectionReport = iRet

        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getSectionReport(様式出力)：終了")
            '---------------------------------------------------------------------------------------
        End Try

    End Function

    'A4横に対応する為追加
    Public Shared Sub getpdReport()
        ' Loads the template and attaches the LocateDataSource handlers the same way getPageReport
        ' does, but runs no query and leaves dsReport and PrintTable as they are.
        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getpdReport(様式出力)：開始")
            '---------------------------------------------------------------------------------------

            reportFile = New FileInfo(clsDefine._strConfReportTemplateFolder + "\" + SelectedReport)
            pageReport = New GrapeCity.ActiveReports.PageReport(reportFile)
            pdReport = New PageDocument(pageReport)

            AddHandler pdReport.LocateDataSource, AddressOf runtime_LocateDataSource
            AddHandler pdReport.PageReport.Document.LocateDataSource, AddressOf runtime_LocateDataSource

        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getpdReport(様式出力)：終了")
            '---------------------------------------------------------------------------------------
        End Try

    End Sub

    ''' -----------------------------------------------------------
    ''' <summary>
    '''    iniファイルからデータの設定
    ''' </summary>
    ''' <param name="strIniFileName"></param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------
    Public Shared Sub setIniData(ByVal strIniFileName As String)

        ' Reads the .ini file that sits beside the template, named by swapping .rdlx for .ini; for
        ' example, a template A.rdlx reads A.ini from the same folder.
        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] setIniData：開始")
            '---------------------------------------------------------------------------------------
            Dim dtRow As DataRow
            Dim strFolderPath As String = ""
            Dim strIniFilePath As String = ""
            Dim strIniFile As String = ""

            strFolderPath = clsDefine._strConfReportTemplateFolder 'RDLXフォルダ

            strIniFile = Replace(strIniFileName, ".rdlx", ".ini")
            strIniFilePath = strFolderPath + "\" + strIniFile

            ' The table is replaced before the existence check, so a missing file leaves a table
            ' with no columns. GetIniWord treats that as having no entries and returns Nothing
            ' rather than reusing old entries.
            dtIniTable = New DataTable
            If File.Exists(strIniFilePath) = False Then
                Exit Sub
            End If
            'iniファイルを開く
            Dim iLineNumber As Integer = 0
            ' The file is decoded as Shift-JIS, so its text must be saved in that encoding to read
            ' correctly.
            Using sReader As StreamReader = New StreamReader(strIniFilePath, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Dim wLine As String = Nothing
            Dim strKeyword As String = Nothing
            Dim strValue As String = Nothing
            dtIniTable.Columns.Add("MSG_CD", System.Type.GetType("System.String"))
            dtIniTable.Columns.Add("MESSAGE", System.Type.GetType("System.String"))
            Do Until sReader.EndOfStream = True
                wLine = sReader.ReadLine()
                'ini ファイル読み込み処理
                If wLine.IndexOf("WORD") >= 0 Then
                    strKeyword = Left(wLine, 6)
                    strValue = wLine.Substring(7)
                    ' In VB, comparing a string with Nothing treats Nothing as an empty string, so
                    ' lines with nothing after the seventh character add no row.
                    If strValue <> Nothing Then
                        dtRow = dtIniTable.NewRow()
                        dtRow("MSG_CD") = strKeyword
                        dtRow("MESSAGE") = strValue
                        dtIniTable.Rows.Add(dtRow)
                    End If
                End If
                iLineNumber = iLineNumber + 1
            Loop
            sReader.Close()
            End Using

        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] setIniData：終了")
            '---------------------------------------------------------------------------------------
        End Try

    End Sub

    ''' -----------------------------------------------------------
    ''' <summary>
    '''    メッセージID変換
    ''' </summary>
    ''' <param name="strMessageID"></param>
    ''' <param name="strCnv1"></param>
    ''' <param name="strCnv2"></param>
    ''' <param name="strCnv3"></param>
    ''' <param name="strCnv4"></param>
    ''' <param name="strCnv5"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Shared Function GetIniWord(ByVal strMessageID As String, _
                                Optional ByVal strCnv1 As String = "", _
                                Optional ByVal strCnv2 As String = "", _
                                Optional ByVal strCnv3 As String = "", _
                                Optional ByVal strCnv4 As String = "", _
                                Optional ByVal strCnv5 As String = "") As String

        ' Looks up the first row whose MSG_CD equals the ID and fills placeholders $1 to $5 with
        ' the arguments and $n with a line break. An unknown ID, or a table with no columns,
        ' returns Nothing.
        Dim strMessage As String = Nothing
        Dim dtRow() As DataRow = Nothing

        Try
            If dtIniTable.Columns.Count = 0 Then
                Exit Function
            End If
            ' Single quotes are doubled so that the ID forms a valid string literal in the Select
            ' filter expression.
            dtRow = dtIniTable.Select("MSG_CD = '" & Replace(strMessageID, "'", "''") & "'")
            If dtRow.Count > 0 Then

                strMessage = dtRow(0)("MESSAGE").ToString()

                ' Replacement runs in order, so a value passed for $1 that itself contains $2 is
                ' replaced again by strCnv2. Example: the message "$1 has $2 items" with A and 3
                ' gives "A has 3 items".
                strMessage = Replace(strMessage, "$1", strCnv1)
                strMessage = Replace(strMessage, "$2", strCnv2)
                strMessage = Replace(strMessage, "$3", strCnv3)
                strMessage = Replace(strMessage, "$4", strCnv4)
                strMessage = Replace(strMessage, "$5", strCnv5)
                strMessage = Replace(strMessage, "$n", vbCrLf)

            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return strMessage

    End Function

    ''' -----------------------------------------------------------
    ''' <summary>
    '''    全ての値がnullの場合は「-」に変換
    ''' </summary>
    ''' <param name="argData"> データ </param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Overloads Shared Function convReportDispNon(ByVal argData As String) As String

        Try

            ' Passes the value through unchanged when CheckSetValue accepts it, and shows a dash
            ' otherwise.
            If clsCommon.CheckSetValue(argData) = True Then
                convReportDispNon = argData
            Else
                convReportDispNon = "-"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Overloads Shared Function convReportDispBirthDay(ByVal argData As String) As String

        Try

            If clsCommon.CheckSetValue(argData) = True Then
                ' Accepted values are converted with CDate and rendered as a Japanese era date in
                ' the e11RyGgYyMmDd layout; text that CDate cannot parse throws, and the exception
                ' is rethrown.
                convReportDispBirthDay = clsWarekiCommon.str2Wareki(CDate(argData), clsWarekiCommon.enDateType.e11RyGgYyMmDd, True)
            Else
                convReportDispBirthDay = "-"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' -----------------------------------------------------------
    ''' <summary>
    '''    全ての値がnullの場合は「-」に変換
    ''' </summary>
    ''' <param name="argData"> データ </param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Shared Function convReportDispMonth(ByVal argData As String) As String

        Try

            If clsCommon.CheckSetValue(argData) = True Then
                ' Appends the month character, so 4 becomes 4月.
                convReportDispMonth = argData + "月"
            Else
                convReportDispMonth = "-"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' -----------------------------------------------------------
    ''' <summary>
    '''    金額を3桁毎にコンマ区切りし、後ろに「円」を挿入
    ''' </summary>
    ''' <param name="argData"> データ </param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Shared Function convReportDispAmount(ByVal argData As Object, Optional ByVal bflg As Boolean = True) As String

        Try

            ' Example: 1234567 gives 1,234,567円 when bflg is True and 1,234,567 when it is False;
            ' a rejected value gives a dash either way.
            If clsCommon.CheckSetValue(argData) = True Then
                If bflg = True Then
                    convReportDispAmount = Format(argData, "#,0") + "円"
                Else
                    convReportDispAmount = Format(argData, "#,0")
                End If
            Else
                convReportDispAmount = "-"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Shared Function convReportDispAmountComma(ByVal argData As Object, Optional ByVal dispFlg As Boolean = False) As String
        '指定あれば、nullの場合、空白"" 表示されてないblank に変わる
        Try

            '3桁毎にコンマ
            If clsCommon.CheckSetValue(argData) = True Then
                ' String input goes through CInt first, since Format groups the digits of numbers.
                ' A string such as 1234 becomes 1,234, a fractional string is rounded to a whole
                ' number, and text that is not numeric or exceeds the Integer range throws.
                If TypeOf argData Is String Then '文字列の時、数値に変換
                    convReportDispAmountComma = Format(CInt(argData), "#,0")
                Else
                    convReportDispAmountComma = Format(argData, "#,0")
                End If
            Else
                ' dispFlg chooses the text for an empty value: blank when True, dash when False.
                If dispFlg Then
                    convReportDispAmountComma = ""
                Else
                    convReportDispAmountComma = "-"
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Same as convReportDispAmountComma, except that a rejected value shows 0 rather than a dash
    ''' when dispFlg is False.
    ''' </summary>
    Public Shared Function convReportDispZeroAmountComma(ByVal argData As Object, Optional ByVal dispFlg As Boolean = False) As String
        '指定あれば、nullの場合、空白"" 表示されてないblank に変わる
        Try

            '3桁毎にコンマ
            If clsCommon.CheckSetValue(argData) = True Then
                If TypeOf argData Is String Then '文字列の時、数値に変換
                    convReportDispZeroAmountComma = Format(CInt(argData), "#,0")
                Else
                    convReportDispZeroAmountComma = Format(argData, "#,0")
                End If
            Else
                If dispFlg Then
                    convReportDispZeroAmountComma = ""
                Else
                    convReportDispZeroAmountComma = "0"
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' -----------------------------------------------------------
    ''' <summary>
    '''    値の後ろに「単位」を挿入
    ''' </summary>
    ''' <param name="argData"> データ </param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Shared Function convReportDispUnits(ByVal argData As String) As String

        Try

            If clsCommon.CheckSetValue(argData) = True Then
                ' Appends the unit character, so 2 becomes 2単位.
                convReportDispUnits = argData + "単位"
            Else
                convReportDispUnits = "-"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function


#Region "合計取得"
    'A4横に対応する為追加
    Public Shared Sub calcTotalData(ByVal argData As Object, ByRef iTotal As Integer)

        ' Adds the value to the caller's running total through ByRef, and rejected values leave
        ' the total unchanged; for example, a column of 3, empty and 5 totals 8. Text that CInt
        ' cannot convert throws, and the exception is rethrown.
        Try

            '全ての値がnullの場合は「-」に変換処理後の合計処理

            If clsCommon.CheckSetValue(argData) = True Then
                iTotal = iTotal + CInt(argData)
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
#End Region

    ''' -----------------------------------------------------------
    ''' <summary>
    '''    開始年月がある様式かどうかの判別処理
    ''' </summary>
    ''' <param name="strREPORT_ID"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Shared Function getExistStartYmFlg(ByVal strREPORT_ID As String) As Boolean
        ' Returns False for the seven IDs listed, matched on the last three characters, and True
        ' for every other ID.
        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getExistStartYmFlg：開始")
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " + strREPORT_ID.ToString)
            '---------------------------------------------------------------------------------------
            Select Case Right(strREPORT_ID, 3)
                Case REPORT_ID_14, REPORT_ID_381, REPORT_ID_382
                    getExistStartYmFlg = False
                Case REPORT_ID_401, REPORT_ID_402
                    getExistStartYmFlg = False
                Case REPORT_ID_431, REPORT_ID_432
                    getExistStartYmFlg = False
                Case Else
                    getExistStartYmFlg = True
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getExistStartYmFlg：終了")
            '---------------------------------------------------------------------------------------
        End Try
    End Function

    ''' <summary>
    ''' The four IDs that getSectionReport queries with the school-type builders map to
    ''' REPORT_TABLE; every other ID maps to REPORT_TABLE_CNV.
    ''' </summary>
    Public Shared Function getTableName(ByVal strREPORT_ID As String) As String
        Try
            '-- ログ出力開始 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getTableName：開始")
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, " REPORT_ID : " + strREPORT_ID.ToString)
            '---------------------------------------------------------------------------------------
            Select Case Right(strREPORT_ID, 3)
                Case REPORT_ID_021, REPORT_ID_022, REPORT_ID_051, REPORT_ID_052
                    getTableName = "REPORT_TABLE"
                Case Else
                    getTableName = "REPORT_TABLE_CNV"
            End Select
        Catch ex As Exception
            Throw ex
        Finally
            '-- ログ出力終了 -----------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getTableName：終了")
            '---------------------------------------------------------------------------------------
        End Try
    End Function

    ''' -----------------------------------------------------------
    ''' <summary>
    '''     小数点以下を切り捨て
    ''' </summary>
    ''' <param name="argData"> データ </param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------
    Public Overloads Shared Function convReportDispFloorAmountComma(ByVal argData As Object, Optional ByVal dispFlg As Boolean = False) As String
        ' The value is converted to Double and floored before grouping, so 1234.9 gives 1,234 and
        ' -1.5 gives -2. Empty values follow dispFlg in the same way as convReportDispAmountComma.
        Try
            If clsCommon.CheckSetValue(argData) = True Then
                convReportDispFloorAmountComma = Format(System.Math.Floor(CDbl(argData)), "#,0")
            Else
                If dispFlg Then
                    convReportDispFloorAmountComma = ""
                Else
                    convReportDispFloorAmountComma = "-"
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Turns a position counted from April into a calendar month: 1 to 9 become 4 to 12, and 10 to
    ''' 12 become 1 to 3, so 1 gives 4 and 12 gives 3. Any value outside 1 to 12 gives 0.
    ''' </summary>
    Public Shared Function funcGetMonth(ByVal pStDt As Integer) As Integer
        Try
            If pStDt >= 1 And pStDt <= 9 Then
                funcGetMonth = pStDt + 3
            ElseIf pStDt >= 10 And pStDt <= 12 Then
                funcGetMonth = pStDt - 9
            Else
                funcGetMonth = 0
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reverse of the Integer overload: the date's month becomes its position counted from April,
    ''' so April gives 1, December gives 9, January gives 10 and March gives 12.
    ''' </summary>
    Public Shared Function funcGetMonth(ByVal pStDt As DateTime) As Integer
        Try
            If pStDt.Month >= 4 And pStDt.Month <= 12 Then
                funcGetMonth = pStDt.Month - 3
            ElseIf pStDt.Month >= 1 And pStDt.Month <= 3 Then
                funcGetMonth = pStDt.Month + 9
            Else
                funcGetMonth = 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
