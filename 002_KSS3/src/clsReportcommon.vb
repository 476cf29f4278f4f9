' Maps a report ID to a report layout file and to the kind of ActiveReports object (section or
' page report) that renders it, and holds the shared state that the report screens read and write.
' Callers set strSchoolSyu first and then call getReportSyu. It returns the report kind and leaves
' the file name in SelectedReport. For the IDs it handles itself, the file name is built from
' three fixed prefixes chosen by the school code. For most other IDs the choice is handed to a
' per-report clsRptNNN class. The datasets, tables, report objects and parameters are all Shared,
' so every caller in the process sees the same single selection.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Conditional
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.SectionReportModel
Imports System.IO
Imports KSS3.clsDefine

Partial Public Class clsReportcommon
    ''' <summary>
    ''' Each ID is a three-character string, and getReportSyu compares it against the last three
    ''' characters of the requested ID. Every constant declared here has a matching Case in
    ''' getReportSyu.
    ''' </summary>
    Public Const REPORT_ID_011 As String = "011" '国公私立中学校第１学年入学式
    Public Const REPORT_ID_012 As String = "012" '国公私立中学校第２学年入学式
    Public Const REPORT_ID_013 As String = "013" '国公私立中学校第３学初期指導
    Public Const REPORT_ID_014 As String = "014" '国公私立中学校転編入指導の記録
    Public Const REPORT_ID_021 As String = "021" '国公私立中学校中学校生徒名簿記載学力調査票
    Public Const REPORT_ID_022 As String = "022" '国公私立中学校調査書
    ''' <summary>
    ''' The suffix in a constant's name does not always match its value: REPORT_ID_03 holds "030",
    ''' not "03". Only the value takes part in matching, so "030" selects this entry while "03"
    ''' matches nothing.
    ''' </summary>
    Public Const REPORT_ID_03 As String = "030" '国公私立中学校中学校長提出様式５
    Public Const REPORT_ID_04 As String = "040" '国公私立中学校別ので小学校と齟齬学習状況調査
    Public Const REPORT_ID_051 As String = "051" '国公私立中学校指導要録様式２-1（表）
    Public Const REPORT_ID_052 As String = "052" '国公私立中学校指導要録様式２-2（裏）
    Public Const REPORT_ID_06 As String = "060" '国公私立中学校調査書に記載される出欠の記録
    Public Const REPORT_ID_07 As String = "070" '国公私立中学校指導要録様式４
    Public Const REPORT_ID_45 As String = "450" '国公私立中学校指導要録　出欠の記録
    Public Const REPORT_ID_46 As String = "460" '国公私立中学校 障害 適用 欠席 記録 表
    Public Const REPORT_ID_47 As String = "470" '国公私立中学校視覚障害自立活動指導内容評価書
    Public Const REPORT_ID_08 As String = "080" '国公私立中学校小学生徒指導要録様式５-2（１年用）
    Public Const REPORT_ID_09 As String = "090" '国公私立中学校第３学年身体の育成状況（２）（１／２）（保健主事用）
    Public Const REPORT_ID_10 As String = "100" '国公私立中学校第３学年身体の育成状況（２）（２／２）（保健主事用）
    Public Const REPORT_ID_11 As String = "110" '国公私立中学校身体の育成状況整理表
    Public Const REPORT_ID_12 As String = "120" '国公私立中学校身体の育成状況及び医学的所見
    Public Const REPORT_ID_13 As String = "130" '国公私立中学校身体発育状況調の集計用紙

    Public Const REPORT_ID_161 As String = "161" '国公私立中学校小学生徒指導要録様式５-2（表）
    Public Const REPORT_ID_162 As String = "162" '国公私立中学校小学生徒指導要録様式５-2（裏）

    Public Const REPORT_ID_17 As String = "170" '国公私立中学校児童生徒体力・運動能力調査票
    ''' <summary>
    ''' These IDs have no title comment, but they are still dispatched in getReportSyu, to clsRpt180
    ''' and clsRpt190.
    ''' </summary>
    Public Const REPORT_ID_18 As String = "180"
    Public Const REPORT_ID_19 As String = "190"
    Public Const REPORT_ID_20 As String = "200" '国公私立中学校 体力診断テスト個人集計票
    Public Const REPORT_ID_48 As String = "480" '国公私立中学校人口10万人 医療費 学校 保健 保健管理料 月報
    Public Const REPORT_ID_49 As String = "490" '国公私立中学校人口10万人 医療費 学校 保健 保健管理料 月報別紙結核児童生徒等管理状況表
    Public Const REPORT_ID_50 As String = "500" '国公私立中学校人口10万人 医療費 学校 保健 保健管理料 月報別紙結核児童生徒等管理状況表別紙

    Public Const REPORT_ID_151 As String = "151" '国公私立中学校児童学生徒指導要録様式（表）
    Public Const REPORT_ID_152 As String = "152" '国公私立中学校児童学生徒指導要録様式（裏）
    Public Const REPORT_ID_14 As String = "140" '国公私立中学校指導要録様式３

    ''' <summary>
    ''' Note that "210", "220" and "230" are different keys from "021" and "022". Both kinds are
    ''' matched as exact three-character strings, so ID "220" goes to clsRpt220, not to the "022"
    ''' branch.
    ''' </summary>
    Public Const REPORT_ID_21 As String = "210" '国公私立中学校中学校生徒指導要録様式３
    Public Const REPORT_ID_22 As String = "220" '国公私立中学校中学校生徒指導要録様式４
    Public Const REPORT_ID_23 As String = "230" '国公私立中学校中学校生徒指導要録様式５
    ''' <summary>
    ''' Dispatched to clsRpt240, like the untitled IDs above.
    ''' </summary>
    Public Const REPORT_ID_24 As String = "240"

    Public Const REPORT_ID_251 As String = "251" '国公私立中学校中学生徒指導要録様式２(表)
    Public Const REPORT_ID_252 As String = "252" '国公私立中学校中学生徒指導要録様式２(裏)

    Public Const REPORT_ID_261 As String = "261" '国公私立中学生徒指導要録様式１(表)
    Public Const REPORT_ID_262 As String = "262" '国公私立中学生徒指導要録様式１(裏)
    Public Const REPORT_ID_27 As String = "270" '国公私立中学校を卒業した者の進路の状況
    Public Const REPORT_ID_28 As String = "280" '国公私立中学校職員健康診断

    Public Const REPORT_ID_381 As String = "381" '国公私立中学校 結核健康診断表 表
    Public Const REPORT_ID_382 As String = "382" '国公私立中学校 結核健康診断表 裏

    Public Const REPORT_ID_39 As String = "390" '国公私立中学校学校生活管理指導表
    Public Const REPORT_ID_401 As String = "401" '国公私立中学校結核発生届
    Public Const REPORT_ID_402 As String = "402" '国公私立中学校結核発生報告書

    Public Const REPORT_ID_41 As String = "410" '国公私立中学校室内環境衛生検査記録表

    Public Const REPORT_ID_431 As String = "431" '国公私立中学校定期学校環境衛生検査記録台帳 表
    Public Const REPORT_ID_432 As String = "432" '国公私立中学校定期学校環境衛生検査記録台帳 裏

    Public Const REPORT_ID_44 As String = "440" '国公私立中学校教育職員の特別休暇取得状況報告書
    Public Const REPORT_ID_51 As String = "510" '国公私立中学校定期健康診断報告書1
    Public Const REPORT_ID_52 As String = "520" '国公私立中学校定期健康診断報告書2
    Public Const REPORT_ID_53 As String = "530" '国公私立中学校定期健康診断報告書3
    ''' <summary>
    ''' Output of getReportSyu, holding the layout file name, for example "KokusiYoshiki01-1.rdlx".
    ''' It is only overwritten when a branch assigns it. If the ID or school code matches nothing,
    ''' the value from the previous call remains.
    ''' </summary>
    Public Shared SelectedReport As String
    Public Shared dsReport As DataSet                   ' レポートデータセット
    Public Shared dsReportHeader As DataSet             ' レポートヘッダーデータセット
    ''' <summary>
    ''' Created once, when the class is first used, as an empty table named "Invoice". Every caller
    ''' shares this same instance.
    ''' </summary>
    Public Shared InvoiceTable As DataTable = New DataTable("Invoice")
    Public Shared PrintTable As DataTable
    ''' <summary>
    ''' School code that getReportSyu reads to pick the file-name prefix. The branches written in
    ''' this file test for "01", "02", "03" and "04". It must be set before getReportSyu runs,
    ''' because the debug log line calls ToString on it.
    ''' </summary>
    Public Shared strSchoolSyu As String

    Private Shared strDBPath_SCHOOL As String

    Public Shared reportFile As FileInfo                ' レポートファイル
    Public Shared pageReport As PageReport              ' レポートオブジェクト
    ''' <summary>
    ''' Declared WithEvents so that members of this partial class can handle the document's events
    ''' with Handles clauses.
    ''' </summary>
    Public Shared WithEvents pdReport As PageDocument   ' レポートオブジェクト
    ''' <summary>
    ''' Paired with getReportSyu's result: a return of ReportSyu_SectionReport corresponds to an
    ''' .rpx layout, and ReportSyu_PageReport to an .rdlx layout.
    ''' </summary>
    Public Shared srReport As GrapeCity.ActiveReports.SectionReport

    ''' <summary>
    ''' Filled by getinit. Together with param2, it carries caller-supplied parameters to whatever
    ''' code later builds the report.
    ''' </summary>
    Public Shared param1 As ArrayList
    Public Shared param2 As Boolean
    Public Shared dtIniTable As DataTable
    ''' <summary>
    ''' Stores the caller's parameter list and display flag in the Shared fields param1 and param2.
    ''' ArrayList is a reference type, so param1 ends up pointing at the caller's own list, and
    ''' later changes made through either reference are visible to both.
    ''' </summary>
    Public Shared Sub getinit(ByVal arparam As ArrayList, ByVal ptDispFlg As Boolean)
        Try
            param1 = New ArrayList
            param1 = arparam
            param2 = ptDispFlg
        Catch ex As Exception

        End Try
    End Sub


#Region "レポートタイプの識別"
    ''' <summary>
    ''' Public Shared Function getReportSyu(ByVal strREPORT_ID As String) As Integer
    ''' 機能　 :レポートタイプの識別及びレポート名を取得します。        
    ''' 返り値:int(0:SectionReport, 1:PageReport)
    ''' 引数 1:strREPORT_ID (例： "011")
    ''' </summary>
    ''' <remarks>SelectedReportにレポート名が返されます。</remarks>

    Public Shared ReportSyu_SectionReport As Integer = 0
    ''' <summary>
    ''' These are Shared Integer fields, not constants, so the value getReportSyu returns is
    ''' whatever they hold at call time. Callers should compare the result against these fields
    ''' rather than against literal 0 or 1.
    ''' </summary>
    Public Shared ReportSyu_PageReport As Integer = 1
    ''' <summary>
    ''' Reads strSchoolSyu and writes SelectedReport, and returns the report kind. Example: with
    ''' strSchoolSyu = "02", getReportSyu("051") takes the REPORT_ID_051 branch, returns
    ''' ReportSyu_SectionReport (0) and leaves SelectedReport = "KenrituYoshiki05-1.rpx".
    ''' </summary>
    Public Shared Function getReportSyu(ByVal strREPORT_ID As String) As Integer

        ' Starts at the Integer default of 0, the same value as ReportSyu_SectionReport. An ID
        ' that matches no Case therefore returns the section-report kind.
        Dim outReportSyu As Integer

        Try
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getReportSyu：開始", Nothing)
            ' Calling ToString here means a Nothing ID raises an exception before any matching
            ' happens. The exception is rethrown to the caller after the end trace is logged.
            Call clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, "strREPORT_ID : " & strREPORT_ID.ToString, Nothing)
            Call clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, "国公私 : " & strSchoolSyu.ToString, Nothing)

            ' Only the trailing three characters are compared, so a prefixed ID such as "X011"
            ' matches "011". A string shorter than three characters is returned whole by Right,
            ' and it can only match if it equals a constant exactly, which no two-character value
            ' does.
            Select Case Microsoft.VisualBasic.Strings.Right(strREPORT_ID, 3)

                Case clsReportcommon.REPORT_ID_011

                    ' IDs handled inline in this method follow a single pattern. The report kind
                    ' is set first, then one of three prefixes is chosen from the school code, and
                    ' the extension (.rdlx for page reports, .rpx for section reports) is fixed
                    ' per branch.
                    outReportSyu = ReportSyu_PageReport

                    ' The three If blocks are separate rather than ElseIf, but their conditions
                    ' cannot all be true together, so at most one assignment runs. Codes "01" and
                    ' "04" share the Kokusi file. A code outside "01" to "04" sets no name, and
                    ' the previous SelectedReport stays in place.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki01-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki01-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki01-1.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_012

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki01-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki01-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki01-2.rdlx"                                   'MOD 2013/09/06
                    End If


                Case clsReportcommon.REPORT_ID_013

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki01-3.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki01-3.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki01-3.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_014

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki01-4.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki01-4.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki01-4.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_021

                    ' Only the four IDs 021, 022, 051 and 052 are mapped inline to section reports
                    ' with .rpx files. Every other inline branch yields a page report with an
                    ' .rdlx file.
                    outReportSyu = ReportSyu_SectionReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki02-1.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki02-1.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki02-1.rpx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_022

                    outReportSyu = ReportSyu_SectionReport

                    ' Example: with strSchoolSyu = "04", ID "022" satisfies the first test, so
                    ' SelectedReport becomes "KokusiYoshiki02-2.rpx" and the method returns 0.
                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki02-2.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki02-2.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki02-2.rpx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_03

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki03.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki03.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki03.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_04

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki04.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki04.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki04.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_051

                    outReportSyu = ReportSyu_SectionReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki05-1.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki05-1.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki05-1.rpx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_052

                    outReportSyu = ReportSyu_SectionReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki05-2.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki05-2.rpx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki05-2.rpx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_06

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki06.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki06.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki06.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_07

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki07.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki07.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki07.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_45

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki45.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki45.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki45.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_46

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki46.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki46.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki46.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_47

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki47.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki47.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki47.rdlx"                                   'MOD 2013/09/06
                    End If


                Case clsReportcommon.REPORT_ID_09

                    ' For this ID and the other delegated ones, no kind or name is assigned in
                    ' this method. The per-report class's getReportSyu receives the local result
                    ' variable, the shared SelectedReport and the school code. outReportSyu and
                    ' SelectedReport keep their prior values unless that method changes them
                    ' through its parameters.
                    clsRpt090.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_10

                    clsRpt100.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_11

                    clsRpt110.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_12

                    clsRpt120.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_13

                    clsRpt130.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_14

                    clsRpt140.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_161

                    clsRpt161.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_162

                    clsRpt162.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_17

                    clsRpt170.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_18

                    clsRpt180.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_19

                    clsRpt190.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_20

                    clsRpt200.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_24

                    clsRpt240.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_48

                    clsRpt480.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_49

                    clsRpt490.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_50

                    clsRpt500.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_51

                    clsRpt510.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_52

                    clsRpt520.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_53

                    clsRpt530.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_151

                    ' The 15-1 and 15-2 layouts use the same three-prefix scheme as the earlier
                    ' inline IDs, and both yield page reports.
                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki15-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki15-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki15-1.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_152

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki15-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki15-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki15-2.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_21

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki21.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki21.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki21.rdlx"                                   'MOD 2013/09/06
                    End If

                ' The front-side and back-side IDs, 251 and 252, map to the matching "-1" and "-2"
                ' file names under the same prefix.
                Case clsReportcommon.REPORT_ID_251

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki25-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki25-1.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki25-1.rdlx"                                   'MOD 2013/09/06
                    End If

                Case clsReportcommon.REPORT_ID_252

                    outReportSyu = ReportSyu_PageReport

                    If strSchoolSyu = "01" Or strSchoolSyu = "04" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KokusiYoshiki25-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "02" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "KenrituYoshiki25-2.rdlx"                                   'MOD 2013/09/06
                    End If

                    If strSchoolSyu = "03" Then 'IF文 - END 2013/09/06      'MOD 2013/09/06
                        SelectedReport = "ItirituYoshiki25-2.rdlx"                                   'MOD 2013/09/06
                    End If

                ' REPORT_ID_08 appears late in the Select but is still matched correctly. Case
                ' order does not matter here because no two constants share a value.
                Case clsReportcommon.REPORT_ID_08

                    clsRpt080.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_22

                    clsRpt220.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_23

                    clsRpt230.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_261

                    clsRpt261.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_262

                    clsRpt262.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_27

                    clsRpt270.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_381

                    clsRpt381.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_382

                    clsRpt382.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_401

                    clsRpt401.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_402

                    clsRpt402.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_431

                    clsRpt431.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_432

                    clsRpt432.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_28

                    clsRpt280.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_39

                    clsRpt390.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)


                Case clsReportcommon.REPORT_ID_41

                    clsRpt410.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

                Case clsReportcommon.REPORT_ID_44

                    clsRpt440.getReportSyu(outReportSyu, SelectedReport, strSchoolSyu)

            End Select

            ' SelectedReport.ToString throws if the field is still Nothing. This happens when no
            ' branch or delegate has ever set a name, for example on a first call with an
            ' unmatched ID or school code.
            Call clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, "レポート名 : " & SelectedReport.ToString, Nothing)

            ' Returning through the function name and then Exit Function still runs the Finally
            ' block, so the end trace is written on success as well as on failure.
            getReportSyu = outReportSyu

            Exit Function

        Catch ex As Exception

            ' Any failure, including a Nothing ID or school code reaching ToString, is passed back
            ' to the caller after logging.
            Throw ex

        Finally

            ' The Finally block always logs the end trace, whether the method returns normally or
            ' raises an exception, so the start and end trace entries stay paired.
            Call clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getReportSyu：終了", Nothing)

        End Try


    End Function
#End Region

End Class
