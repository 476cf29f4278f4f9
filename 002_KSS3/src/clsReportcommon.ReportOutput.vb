' Builds ActiveReports output for the program's forms. It maps a report ID to a display-name
' prefix, loads a layout template from the configured folder, and fills a DataSet from the
' school's SQLite database with a second database file attached. The data is then bound to either
' a page report or a section report. Both loaders work through class-level state held elsewhere in
' the partial class (SelectedReport, strSchoolSyu, dsReport, pdReport, srReport,
' strDBPath_SCHOOL), so SelectedReport and strSchoolSyu must be set before a call, and the
' prepared report objects are read from those shared fields afterwards. SQL text comes from the
' getPrintSQL family, chosen by school type. A page report receives its table through the
' LocateDataSource event, while a section report is given it through DataSource and DataMember;
' each new call replaces the objects built by the previous one.
Imports System.IO
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports System.Data.SQLite
Imports System.Xml

Partial Public Class clsReportcommon

#Region "定数"

#End Region

#Region "変数定義"

#End Region

#Region "帳票名を取得して返す"

    ''' <summary>
    ''' 帳票名を取得する
    ''' </summary>
    ''' <param name="strREPORT_ID">IN:帳票ID</param>
    ''' <returns>帳票名</returns>
    Public Shared Function getReportName(ByVal strREPORT_ID As String) As String
        ' Every branch of the If chain below assigns strRet, including the final Else, so it
        ' always holds a value by the time it is logged and returned.
        Dim strRet As String

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getReportName：開始", Nothing)

            ' Only the last three characters of the ID take part in the match, so an ID "AB011" is
            ' compared as "011"; an ID shorter than three characters is compared whole, and a
            ' constant must therefore be three characters long to be matched.
            Dim strTmp As String = Right(strREPORT_ID, 3)

            ' The first matching constant wins. Several IDs return the same prefix (03 and 06, 04
            ' and 07, 45 and 47, 09 and 12, 18 and 20, 51 and 53, among others), so the returned
            ' name cannot be used to recover the ID.
            If strTmp = REPORT_ID_011 Then        '帳票ID011
                strRet = "帳票_受給資格認定申請書（その１）_"
            ElseIf strTmp = REPORT_ID_012 Then    '帳票ID012
                strRet = "帳票_受給資格認定申請書（その１）(別紙)_"
            ElseIf strTmp = REPORT_ID_013 Then    '帳票ID013
                strRet = "帳票_受給資格認定申請書（その２）_"
            ElseIf strTmp = REPORT_ID_014 Then    '帳票ID014
                strRet = "帳票_受給資格認定申請書（その２）(別紙)_"
            ElseIf strTmp = REPORT_ID_021 Then    '帳票ID021
                strRet = "帳票_認定申請者一覧_"
            ElseIf strTmp = REPORT_ID_022 Then    '帳票ID022
                strRet = "帳票_認定申請者一覧(単位制)_"
            ElseIf strTmp = REPORT_ID_03 Then    '帳票ID03
                strRet = "帳票_資格認定通知_"
            ElseIf strTmp = REPORT_ID_04 Then    '帳票ID04
                strRet = "帳票_資格不認定通知_"
            ElseIf strTmp = REPORT_ID_051 Then    '帳票ID051
                strRet = "帳票_（別添1）資格認定結果一覧_"
            ElseIf strTmp = REPORT_ID_052 Then    '帳票ID052
                strRet = "帳票_（別添2）資格認定結果一覧(単位制)_"
            ElseIf strTmp = REPORT_ID_06 Then    '帳票ID06
                strRet = "帳票_資格認定通知_"
            ElseIf strTmp = REPORT_ID_07 Then    '帳票ID07
                strRet = "帳票_資格不認定通知_"
            ElseIf strTmp = REPORT_ID_45 Then    '帳票ID45
                strRet = "帳票_支給決定(予定)通知書_"
            ElseIf strTmp = REPORT_ID_46 Then    '帳票ID46
                strRet = "帳票_支給決定(予定)者一覧_"
            ElseIf strTmp = REPORT_ID_47 Then    '帳票ID47
                strRet = "帳票_支給決定(予定)通知書_"
            ElseIf strTmp = REPORT_ID_08 Then    '帳票ID08
                strRet = "帳票_資格消滅者一覧_"
            ElseIf strTmp = REPORT_ID_09 Then    '帳票ID09
                strRet = "帳票_資格消滅通知（転学等）_"
            ElseIf strTmp = REPORT_ID_10 Then    '帳票ID10
                strRet = "帳票_資格消滅通知（所得制限）_"
            ElseIf strTmp = REPORT_ID_11 Then    '帳票ID11
                strRet = "帳票_（別添）資格消滅者一覧_"
            ElseIf strTmp = REPORT_ID_12 Then    '帳票ID12
                strRet = "帳票_資格消滅通知（転学等）_"
            ElseIf strTmp = REPORT_ID_13 Then    '帳票ID13
                strRet = "帳票_資格消滅通知（所得制限）_"
            ElseIf strTmp = REPORT_ID_161 Then    '帳票ID161
                strRet = "帳票_収入状況届出者一覧_"
            ElseIf strTmp = REPORT_ID_162 Then    '帳票ID162
                strRet = "帳票_収入状況届出者一覧（単位制）_"
            ElseIf strTmp = REPORT_ID_17 Then    '帳票ID17
                strRet = "帳票_（別添）収入状況審査結果一覧_"
            ElseIf strTmp = REPORT_ID_18 Then    '帳票ID18
                strRet = "帳票_支払差止通知_"
            ElseIf strTmp = REPORT_ID_19 Then    '帳票ID19
                strRet = "帳票_（別添）支払差止者一覧_"
            ElseIf strTmp = REPORT_ID_20 Then    '帳票ID20
                strRet = "帳票_支払差止通知_"
            ElseIf strTmp = REPORT_ID_48 Then    '帳票ID48
                strRet = "帳票_変更支給決定（予定）通知書_"
            ElseIf strTmp = REPORT_ID_49 Then    '帳票ID49
                strRet = "帳票_変更支給決定（予定）者一覧_"
            ElseIf strTmp = REPORT_ID_50 Then    '帳票ID50
                strRet = "帳票_変更支給決定（予定）通知書_"
            ElseIf strTmp = REPORT_ID_151 Then    '帳票ID151
                strRet = "帳票_収入状況届出書_"
            ElseIf strTmp = REPORT_ID_152 Then    '帳票ID152
                strRet = "帳票_収入状況届出書(別紙)_"
            ElseIf strTmp = REPORT_ID_14 Then    '帳票ID14
                strRet = "帳票_授業料額変更届_"
            ElseIf strTmp = REPORT_ID_21 Then    '帳票ID21
                strRet = "帳票_支給停止申出書_"
            ElseIf strTmp = REPORT_ID_22 Then    '帳票ID22
                strRet = "帳票_支給停止申出者一覧_"
            ElseIf strTmp = REPORT_ID_23 Then    '帳票ID23
                strRet = "帳票_支給停止者一覧_"
            ElseIf strTmp = REPORT_ID_24 Then    '帳票ID24
                strRet = "帳票_支給停止通知_"
            ElseIf strTmp = REPORT_ID_251 Then    '帳票ID251
                strRet = "帳票_支給再開申出書（その１）_"
            ElseIf strTmp = REPORT_ID_252 Then    '帳票ID252
                strRet = "帳票_支給再開申出書（その２）_"
            ElseIf strTmp = REPORT_ID_261 Then    '帳票ID261
                strRet = "帳票_支給再開申出者一覧_"
            ElseIf strTmp = REPORT_ID_262 Then    '帳票ID262
                strRet = "帳票_支給再開申出者一覧（単位制）_"
            ElseIf strTmp = REPORT_ID_27 Then    '帳票ID27
                strRet = "帳票_支給再開者一覧_"
            ElseIf strTmp = REPORT_ID_28 Then    '帳票ID28
                strRet = "帳票_支給再開通知_"
            ElseIf strTmp = REPORT_ID_381 Then    '帳票ID381
                strRet = "帳票_交付申請書（別添１）内訳【生徒】_"
            ElseIf strTmp = REPORT_ID_382 Then    '帳票ID382
                strRet = "帳票_交付申請書（別添２）内訳（単位制）【生徒】_"
            ElseIf strTmp = REPORT_ID_39 Then    '帳票ID39
                strRet = "帳票_（別紙）交付決定額一覧【生徒】_"
            ElseIf strTmp = REPORT_ID_401 Then    '帳票ID401
                strRet = "帳票_変更交付申請書（別添１）内訳【生徒】_"
            ElseIf strTmp = REPORT_ID_402 Then    '帳票ID402
                strRet = "帳票_変更交付申請書（別添２）内訳（単位制）【生徒】_"
            ElseIf strTmp = REPORT_ID_41 Then    '帳票ID41
                strRet = "帳票_（別紙）変更交付決定額一覧【生徒】_"
            ElseIf strTmp = REPORT_ID_431 Then    '帳票ID431
                strRet = "帳票_実績報告書（別添１）内訳【生徒】_"
            ElseIf strTmp = REPORT_ID_432 Then    '帳票ID432
                strRet = "帳票_実績報告書（別添２）内訳（単位制）【生徒】_"
            ElseIf strTmp = REPORT_ID_44 Then    '帳票ID44
                strRet = "帳票_（別紙）確定額一覧【生徒】_"
            ElseIf strTmp = REPORT_ID_51 Then    '帳票ID51
                strRet = "帳票_支給実績通知書_"
            ElseIf strTmp = REPORT_ID_52 Then    '帳票ID52
                strRet = "帳票_支給実績通知者一覧_"
            ElseIf strTmp = REPORT_ID_53 Then    '帳票ID53
                strRet = "帳票_支給実績通知書_"
            Else
                ' An unrecognised suffix returns an empty string rather than raising an error, so
                ' callers must test for "" themselves.
                strRet = ""
            End If
            '//ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "帳票名 : " & strRet.ToString, Nothing)

            Return strRet
        Catch ex As Exception
            ' The Catch only rethrows; the Finally block still writes the end trace log whether
            ' the lookup succeeds or fails.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getReportName：終了", Nothing)
        End Try
    End Function
#End Region

#Region "pageReportに帳票を出力する"

    ' ''' <summary>
    ' ''' pageReportに帳票を出力する
    ' ''' </summary>
    ' ''' <param name="strREPORT_ID">IN:帳票ID</param>
    ' ''' <param name="strDBFile">IN:DBファイル</param>
    ' ''' <param name="intRecordCnt">IN/OUT:総レコード数</param>
    Public Shared Sub getPageReport(ByVal strREPORT_ID As String, ByVal strDBFile As String, ByRef intRecordCnt As Integer, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "")
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPageReport：開始", Nothing)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-1(strREPORT_ID=" & strREPORT_ID.ToString & ")", Nothing)
            ' The incoming count is only logged here; both branches of the row check further down
            ' overwrite it, so its value on entry has no effect on the result.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-1(intRecordCnt=" & intRecordCnt.ToString & ")", Nothing)

            Dim strMainDir As String
            Dim strIniFile As String
            Dim strSQL As String

            strMainDir = ""
            strIniFile = ""
            strSQL = ""

            strMainDir = clsDefine._strConfReportTemplateFolder
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-2(strMainDir=" & strMainDir.ToString & ")", Nothing)
            ' The template path is the configured folder plus a backslash plus SelectedReport,
            ' which must already hold the template file name before this method is called.
            strIniFile = strMainDir & "\" & SelectedReport

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-3(strIniFile=" & strIniFile.ToString & ")", Nothing)

            'ファイル読込
            reportFile = New FileInfo(strIniFile)
            ' The layout is loaded from the template file and wrapped in a PageDocument, and that
            ' PageDocument is the object whose LocateDataSource event is wired further down.
            pageReport = New PageReport(reportFile)
            pdReport = New PageDocument(pageReport)

            '=============================================================================
            '①設定ファイル　&　DBからデータを取得し、DataSetに格納する
            '=============================================================================
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-4", Nothing)

            '//SQL文取得
            If strSchoolSyu = "01" Or strSchoolSyu = "04" Then             '特別支援
                ' School types "01" and "04" share one SQL builder, "02" and "03" each have their
                ' own, and the three tests exclude one another. Any other value leaves strSQL
                ' empty, which skips the query and ends with a count of 0.
                strSQL = getPrintSQL_Siritu(strREPORT_ID, strKey, strKey2)
            End If
            If strSchoolSyu = "02" Then             '県立
                strSQL = getPrintSQL_Kenritu(strREPORT_ID, strKey, strKey2)
            End If
            If strSchoolSyu = "03" Then             '市立
                strSQL = getPrintSQL_Itiritu(strREPORT_ID, strKey, strKey2)
            End If

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-5", Nothing)

            ' A fresh DataSet is created on every call, so a REPORT_TABLE left over from an
            ' earlier report cannot satisfy the Contains check below.
            dsReport = New DataSet()
            PrintTable = New DataTable()

            ' The database file name is the three configured codes joined with no separator,
            ' followed by ".db"; with the codes "A", "B" and "C" the path becomes DbFolder\ABC.db.
            strDBPath_SCHOOL = clsDefine._strConfDbFolder + "\" _
                              + String.Format("{0}{1}{2}.db", _
                              clsDefine._strTDFKCode, _
                              clsDefine._strSchoolShu, _
                              clsDefine._strSchoolCode)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-6(strDBPath_SCHOOL=" & strDBPath_SCHOOL.ToString & ")", Nothing)

            '宣言(DB接続用クラス)
            Using db As New clsDBCommon()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-7", Nothing)

                If strSQL <> "" Then
                    ' The order open, attach, fill, detach, close matters: strDBFile is attached
                    ' to the school connection so one query can read tables from both files, and
                    ' the attachment must exist before Fill runs.
                    db.Open(strDBPath_SCHOOL)
                    db.Attach(strDBFile)
                    ' Fill loads the rows into a table named REPORT_TABLE, which is the name the
                    ' row check below looks for.
                    db.Fill(strSQL, dsReport, "REPORT_TABLE")
                    db.Detach()
                    db.Close()
                End If

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-8", Nothing)

                ' When strSQL was empty Fill never ran and REPORT_TABLE does not exist, so the
                ' Contains test, joined by AndAlso, prevents the Rows lookup on a missing table.
                If dsReport.Tables.Contains("REPORT_TABLE") AndAlso dsReport.Tables("REPORT_TABLE").Rows.Count > 0 Then
                    'リストに出力する
                    intRecordCnt = dsReport.Tables("REPORT_TABLE").Rows.Count

                    'レポート作成（レポートヘッダー/SQL取得項目）
                    'table作成
                    makeTable(strREPORT_ID, dsReport)

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-9", Nothing)

                    'レポートにデータセットを設定する
                    AddHandler pdReport.LocateDataSource, New LocateDataSourceEventHandler(AddressOf runtime_LocateDataSource)

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-10", Nothing)

                    ' The same handler is attached both to the PageDocument and to the document of
                    ' its PageReport, so whichever object raises the event receives the same
                    ' table.
                    AddHandler pdReport.PageReport.Document.LocateDataSource, New LocateDataSourceEventHandler(AddressOf runtime_LocateDataSource)

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-11", Nothing)
                Else
                    '戻り値を0にする
                    intRecordCnt = 0

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "11-12", Nothing)
                End If

            End Using

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPageReport：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "sectionReportに帳票を出力する"
    ''' <summary>
    ''' sectionReportに帳票を出力する
    ''' </summary>
    ''' <param name="strREPORT_ID">IN:帳票ID</param>
    ''' <param name="strDBFile">IN:DBファイル</param>
    ''' <param name="intRecordCnt">IN/OUT:総レコード数</param>
    Public Shared Sub getSectionReport(ByVal strREPORT_ID As String, ByVal strDBFile As String, ByRef intRecordCnt As Integer,
                                       Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "")
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getSectionReport：開始", Nothing)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-1(strREPORT_ID=" & strREPORT_ID.ToString & ")", Nothing)
            ' The incoming count is only logged; it is replaced once both queries have run,
            ' whether or not the report is built.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-1(intRecordCnt=" & intRecordCnt.ToString & ")", Nothing)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-1(strKey=" & strKey.ToString & ")", Nothing)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-1(strKey2=" & strKey2.ToString & ")", Nothing)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-1", Nothing)

            Dim strMainDir As String
            Dim strIniFile As String
            Dim strTmp As String
            Dim strReportSQL As String
            Dim strReportHeaderSQL As String

            strMainDir = ""
            strIniFile = ""
            strReportHeaderSQL = ""
            strReportSQL = ""

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-2", Nothing)
            strMainDir = clsDefine._strConfReportTemplateFolder
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-3(strMainDir=" & strMainDir.ToString & ")", Nothing)
            ' The template path is formed the same way as in getPageReport, from the configured
            ' folder and SelectedReport.
            strIniFile = strMainDir & "\" & SelectedReport
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-4(strIniFile=" & strIniFile.ToString & ")", Nothing)

            'レポート作成（ヘッダー）

            '設定ファイル、DBからデータを取得し、DataSetに格納する（ヘッダー）
            dsReportHeader = New DataSet()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-5", Nothing)
            ' Both DataSets are recreated on every call, so tables from an earlier run cannot pass
            ' the Contains checks below.
            dsReport = New DataSet()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-6", Nothing)

            'ファイル読込
            srReport = New GrapeCity.ActiveReports.SectionReport()
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-7", Nothing)

            ' The section layout is read as XML from the template file. XmlResolver is set to
            ' Nothing so that no external resources referenced by the XML are fetched while the
            ' layout loads.
            Dim rdr As New XmlTextReader(strIniFile)
            Try
                rdr.XmlResolver = Nothing
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-8", Nothing)
                srReport.LoadLayout(rdr)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-9", Nothing)
            Finally
                ' The Finally block closes the reader whether or not LoadLayout throws, which
                ' releases the template file in both cases.
                rdr.Close()
            End Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-10", Nothing)

            '//SQL文取得
            strReportHeaderSQL = ""
            ' The header query is built the same way for every school type; if it comes back
            ' empty, the header fill is skipped and the report is not run.
            strReportHeaderSQL = getPrintSQL_Header(strREPORT_ID, strKey, strKey2)
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-11", Nothing)

            'DBからデータを取得し、DataSetに格納する（内容）
            strReportSQL = ""
            strTmp = Right(strREPORT_ID, 3)
            ' Only the four list reports (021, 022, 051, 052) use the SQL builders chosen by
            ' school type; every other ID uses getPrintSQL, which is passed strKey but not
            ' strKey2.
            If strTmp = REPORT_ID_021 Or strTmp = REPORT_ID_022 _
                Or strTmp = REPORT_ID_051 Or strTmp = REPORT_ID_052 Then
                '//SQL文取得
                If strSchoolSyu = "01" Or strSchoolSyu = "04" Then             '特別支援
                    strReportSQL = getPrintSQL_Siritu(strREPORT_ID, strKey, strKey2)
                End If
                If strSchoolSyu = "02" Then             '県立
                    strReportSQL = getPrintSQL_Kenritu(strREPORT_ID, strKey, strKey2)
                End If
                If strSchoolSyu = "03" Then             '市立
                    strReportSQL = getPrintSQL_Itiritu(strREPORT_ID, strKey, strKey2)
                End If
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-12", Nothing)
            Else
                '//SQL文取得
                strReportSQL = getPrintSQL(strREPORT_ID, strKey)
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-12", Nothing)
            End If

            ' This is the same school database path as in getPageReport: the configured folder
            ' plus the three codes joined, followed by ".db".
            strDBPath_SCHOOL = clsDefine._strConfDbFolder + "\" _
                                + String.Format("{0}{1}{2}.db", _
                                clsDefine._strTDFKCode, _
                                clsDefine._strSchoolShu, _
                                clsDefine._strSchoolCode)

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-13(strDBPath_SCHOOL=" & strDBPath_SCHOOL.ToString & ")", Nothing)

            'ヘッダー出力用にDataSetに格納する
            Using db As New clsDBCommon()
                Try
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-14", Nothing)
                    ' Each query gets its own open, attach, fill, detach, close cycle, so the same
                    ' db object can be opened again for the report query after the header fill.
                    If strReportHeaderSQL <> "" Then
                        db.Open(strDBPath_SCHOOL)
                        db.Attach(strDBFile)
                        db.Fill(strReportHeaderSQL, dsReportHeader, "HEADER_TABLE")
                        db.Detach()
                        db.Close()
                    End If

                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-15", Nothing)
                    ' The report rows are read with the same database file attached, into
                    ' REPORT_TABLE, which both the count and the data binding below depend on.
                    If strReportSQL <> "" Then
                        db.Open(strDBPath_SCHOOL)
                        db.Attach(strDBFile)
                        db.Fill(strReportSQL, dsReport, "REPORT_TABLE")
                        db.Detach()
                        db.Close()
                    End If
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-16", Nothing)
                Catch ex As Exception
                    ' On failure the connection is closed before the exception is rethrown, and
                    ' the Using block then disposes db.
                    db.Close()
                    Throw ex
                End Try
            End Using

            ' REPORT_TABLE exists only when strReportSQL was not empty; otherwise the count is 0.
            intRecordCnt = If(dsReport.Tables.Contains("REPORT_TABLE"), dsReport.Tables("REPORT_TABLE").Rows.Count, 0)

            'レポートにデータセットを設定する
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-17", Nothing)
            ' Both tables must exist; then And, not AndAlso, is used, so both row counts are
            ' looked up.
            If dsReportHeader.Tables.Contains("HEADER_TABLE") AndAlso dsReport.Tables.Contains("REPORT_TABLE") AndAlso (dsReportHeader.Tables("HEADER_TABLE").Rows.Count > 0 And dsReport.Tables("REPORT_TABLE").Rows.Count > 0) Then

                'レポート作成（レポートヘッダー/SQL取得項目）
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-18", Nothing)
                ' This step runs only when both tables have rows. If the header query returns
                ' nothing but report rows exist, intRecordCnt is still nonzero while srReport is
                ' never run. The order createHeader, editRecord, then binding is followed here.
                createHeader(strREPORT_ID, dsReportHeader)

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-19", Nothing)
                editRecord(strREPORT_ID)

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-20", Nothing)
                ' DataSource takes the whole DataSet, and DataMember, taken from getTableName for
                ' this ID, selects the table the report iterates over, so that table must be
                ' present in dsReport at this point.
                srReport.DataSource = dsReport
                srReport.DataMember = getTableName(strREPORT_ID)

                'レポート実行（プレビュー）
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-21", Nothing)
                ' Run renders the pages into srReport.Document; those pages must exist before the
                ' summary page can be inserted at index 0.
                srReport.Run()

                '人数集計ページを先頭に追加する
                If strKey2 <> "1" Then
                    ' The head-count summary is skipped when strKey2 is "1". Otherwise a separate
                    ' query collects the counts, and the summary is added only if SYUKEI_TABLE has
                    ' at least one row.
                    Dim dsNinzuSyukei As DataSet = getNinzuSyukeiData(strREPORT_ID, strDBFile, strKey, strKey2)
                    If dsNinzuSyukei.Tables.Contains("SYUKEI_TABLE") AndAlso dsNinzuSyukei.Tables("SYUKEI_TABLE").Rows.Count > 0 Then
                        ' A separate SectionReport is used, so the summary's layout and data are
                        ' kept apart from srReport.
                        Dim srNinzuSyukei As New GrapeCity.ActiveReports.SectionReport()
                        edtNinzuSyukei(strREPORT_ID, dsReportHeader, dsNinzuSyukei, srNinzuSyukei)
                        srNinzuSyukei.Run()
                        ' A clone of only the summary's first page is inserted at index 0, placing
                        ' it in front of the rendered report. Any further summary pages are not
                        ' carried over.
                        srReport.Document.Pages.Insert(0, srNinzuSyukei.Document.Pages(0).Clone())
                    End If
                End If

                ' The dsReport rows are cleared next, after rendering; intRecordCnt was read
                ' earlier, so it keeps the number of rows that were fetched.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-22", Nothing)
                'Clear
                dsReport.Clear()

                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "22-23", Nothing)

            End If

        Catch ex As Exception
            ' Errors from the template load, the queries or the rendering are all rethrown here to
            ' the caller.
            Throw ex
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' runtime_LocateDataSource
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    Public Shared Sub runtime_LocateDataSource(ByVal sender As Object, ByVal args As LocateDataSourceEventArgs) Handles pdReport.LocateDataSource
        ' Set the Data property to the DataTable. 
        args.Data = InvoiceTable
    End Sub

End Class
