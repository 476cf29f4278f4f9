' Builds the data for a paged report, where each row shows a school, a certification ID, a name
' and several amounts. getReportSyu picks the layout file from the school type code, and sets the
' paper type from the shared REPORT_TYPE field. getPrintSQL builds a SELECT whose columns match
' what makeTable reads, so those rows are expected in a DataSet table named REPORT_TABLE.
' makeTable turns each row into display strings and pads the result with blank rows to a multiple
' of 60.
Option Explicit On
Imports System
Imports System.Data
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports System.Text


''' <summary>
''' All members are Shared, so the class is used without creating an instance.
''' </summary>
Public Class clsRpt410

    '	[機能]	高校給付金認定台帳

#Region " メンバー変数 "

    '--------- ActiveReports関連 ------------------------------------------------------
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

#End Region

#Region "    無題 "

    '帳票タイプの取得
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        ' ReportSyu is always set from REPORT_TYPE. SelectedReport is set only for codes "01" to
        ' "04", so any other code leaves the caller's earlier value in place. The catch only
        ' rethrows.
        Try
            ReportSyu = REPORT_TYPE

            ' Codes "01" and "04" share one layout file, while "02" and "03" each have their own.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki41.rdlx"
                Exit Sub
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki41.rdlx"
                Exit Sub
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki41.rdlx"
                Exit Sub
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Shared and writable, so a change made anywhere affects every later getReportSyu call in the
    ''' process. Nothing in this class assigns it.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1 ' 1=A3 2=A4

    ' レポートに渡すテーブルを作成
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' Every column is a String, because each value is formatted for display before it is
        ' stored. Values are added by position, so the order of the Columns.Add calls must match
        ' the argument order in Rows.Add.
        Dim dtTable As New DataTable
        Dim wstrKingaku As String '決定金額

        Dim drwTarget As DataRow
        Dim iCnt As Integer '枚数
        Dim iRest As Integer
        Dim iFor As Integer

        Try
            ' The output table takes the same name as the source table it reads from.
            dtTable.TableName = C_REPORT_TABLE
            With dtTable
                ' WORD01 gets the same processing year on every row, written in Japanese era form.
                ' getPrintSQL filters on that same clsDefine._intShoriNendo value.
                .Columns.Add("WORD01", GetType(String))
                .Columns.Add("SCHOOL_NAME", GetType(String))
                .Columns.Add("CERTIFICATION_ID", GetType(String))
                .Columns.Add("NAME", GetType(String))
                .Columns.Add("ALL_TOTAL", GetType(String))
                .Columns.Add("TARGET_STUDENT_CNT", GetType(String))
                .Columns.Add("APPLY_KINGAKU", GetType(String))
                .Columns.Add("KANENDO_DECIDE_KINGAKU", GetType(String))
                .Columns.Add("APPLY_KINGAKU_GOUKEI", GetType(String))
                .Columns.Add("KANENDO_BIKOU", GetType(String))
            End With

            ' Tables(name) returns Nothing when no table has that name, so a DataSet without
            ' REPORT_TABLE fails here, and the catch rethrows the error.
            For Each drwTarget In dsReport.Tables(C_REPORT_TABLE).Rows

                ' DECIDE_SUM goes into ALL_TOTAL, and TARGET_STUDENT_CNT gets the suffix "人". The
                ' combined amount column is KANENDO_DECIDE_KINGAKU plus APPLY_KINGAKU, each turned
                ' to zero when null before CDec. For example, null and 30000 give 30000. The
                ' KANENDO columns come from a LEFT JOIN in getPrintSQL and are often null.
                ' KANENDO_BIKOU is split into several lines by a shared helper before it is
                ' stored.
                wstrKingaku = clsReportcommon.convReportDispZeroAmountComma(drwTarget("DECIDE_SUM"), False)

                ' レポート作成用のテーブルへのデータの登録
                dtTable.Rows.Add( _
                    clsWarekiCommon.str2YyWareki(CStr(clsDefine._intShoriNendo), clsWarekiCommon.enYearType.e03GanYaerDo), _
                    drwTarget("SCHOOL_NAME").ToString, _
                    drwTarget("CERTIFICATION_ID").ToString, _
                    drwTarget("NAME").ToString, _
                    wstrKingaku, _
                    drwTarget("TARGET_STUDENT_CNT").ToString & "人", _
                    clsReportcommon.convReportDispAmount(drwTarget("APPLY_KINGAKU"), True), _
                    clsReportcommon.convReportDispAmount(drwTarget("KANENDO_DECIDE_KINGAKU"), True), _
                    clsReportcommon.convReportDispAmount(CDec(clsCommon.convNullToZero(drwTarget("KANENDO_DECIDE_KINGAKU"))) + CDec(clsCommon.convNullToZero(drwTarget("APPLY_KINGAKU"))), True), _
                        clsCommon.GetSplitMultiLineText(drwTarget("KANENDO_BIKOU").ToString, 85, 114, True, ""))
            Next

            ' レポートレイアウトと連動(60件)データ不足件数を空白で追加
            ' 必ず60の倍数になる様に空行のデータを挿入
            If dtTable.Rows.Count > 0 Then
                ' An empty source gives an empty table with no padding. With 120 rows, 120 Mod 60
                ' is 0, so nothing is added.
                iCnt = dtTable.Rows.Count
                If iCnt Mod 60 <> 0 Then
                    iRest = 0
                    ' This branch and the Else branch give the same count whenever iCnt is below
                    ' 60. For example, 45 rows gives 60 - 45 = 15 blank rows.
                    If iCnt < 60 Then    '60件以下なら60に合わせる
                        iRest = 60 - iCnt
                    Else
                        ' For 130 rows, Ceiling(130 / 60) is 3, so 3 * 60 - 130 = 50 blank rows,
                        ' for 180 rows in all.
                        iRest = CInt(60 * System.Math.Ceiling(iCnt / 60) - iCnt)   '60単位の枚数に合わせるための行数
                    End If

                    ' Each blank row supplies only five empty strings. The last five columns keep
                    ' their default values. Blank rows always come after the data rows, so the
                    ' order from the query is kept.
                    For iFor = 1 To iRest
                        ' 空行を入れる
                        dtTable.Rows.Add(String.Empty _
                                        , String.Empty _
                                        , String.Empty _
                                        , String.Empty _
                                        , String.Empty)
                    Next
                End If
            End If

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace for the caller.
            Throw
        End Try

        Return dtTable
    End Function

#Region "SQL"
    ''' <summary>
    ''' 実行するSQL作成
    ''' </summary>
    ''' <param name="param">検索条件</param>
    ''' <returns>SQL文（String)</returns>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder
        '作成するSQL用変数
        Dim sql As New StringBuilder
        ' The outer query starts from T_JKSDAITYO_BASE joined to M_SCHOOL on school ID, type and
        ' course. It then left-joins two subqueries. T_KOUFU holds the current application and its
        ' amounts, and T_KOUFU_LAST holds the application just before it.
        Try
            sql.AppendLine("SELECT ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_KOUFU.DECIDE_SUM, ")
            sql.AppendLine("T_KOUFU.TARGET_STUDENT_CNT, ")
            sql.AppendLine("T_KOUFU.APPLY_KINGAKU, ")
            sql.AppendLine("T_KOUFU.KANENDO_DECIDE_KINGAKU, ")
            sql.AppendLine("T_KOUFU.KANENDO_BIKOU ")
            sql.AppendLine("FROM ")
            ' The joins are grouped in nested parentheses. These two opening brackets are closed
            ' at the end of the M_SCHOOL join and after the T_KOUFU alias, so adding a join means
            ' adding a matching bracket pair.
            sql.AppendLine("((")
            sql.AppendLine("T_JKSDAITYO_BASE ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sql.AppendLine("LEFT JOIN ")
            ' Columns from T_KOUFU that the outer SELECT reads: DECIDE_SUM, TARGET_STUDENT_CNT,
            ' APPLY_KINGAKU, KANENDO_DECIDE_KINGAKU and KANENDO_BIKOU. Each of these needs a
            ' same-named column in makeTable.
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")       'TABLE.認定ID
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")         'TABLE.都道府県ID
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")      'TABLE.設置区分
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")           'TABLE.学校ID
            sql.AppendLine("T_KOUFUINFO.COURSE, ")          'TABLE.課程ID
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")     'TABLE.対象年度
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")     'TABLE.申請回数
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")        'TABLE.各校_状態管理のシリアル番号
            sql.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")     'TABLE.決定金額
            sql.AppendLine("T_KOUFUINFO.TARGET_STUDENT_CNT, ")  '2020(ver.3.3)TABLE.対象生徒数
            sql.AppendLine("T_KOUFUINFO.APPLY_KINGAKU, ")       '　要保護者を除く支給額
            sql.AppendLine("T_KANENDO_SIKYU_INFO.DECIDE_KINGAKU AS KANENDO_DECIDE_KINGAKU, ")       'T_KANENDO_SIKYU_INFO.TABLE.決定金額
            sql.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU ")       'T_KANENDO_SIKYU_INFO.TABLE.備考
            sql.AppendLine("FROM ")
            ' The four opening brackets close, one each, after the T_SHINSEIINFO, T_KAKUTEIRECORD,
            ' T_KOUFUINFO and T_KOJINKOUFUINFO joins.
            sql.AppendLine("((((")
            sql.AppendLine("T_STATE_MANAGE ")       'TABLEを各校_状態管理
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_SHINSEIINFO ")        'TABLEをT_SHINSEIINFO
            sql.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")            '紐付条件【【TABLE.各校_状態管理のシリアル番号】　＝　T_SHINSEIINFO.申請書交付シリアル番号】
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")      'TABLEをT_KAKUTEIRECORD
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")          '紐付条件【T_SHINSEIINFO.認定ID　＝　T_KAKUTEIRECORD.認定ID】
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")        '紐付条件【T_SHINSEIINFO.シリアル番号	= T_KAKUTEIRECORD.シリアル番号	】
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOUFUINFO ")      'TABLEをT_KOUFUINFO
            sql.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_KOUFUINFO.TDFK_ID) ")        '紐付条件【TABLE.都道府県ID　＝　T_KOUFUINFO.都道府県ID】
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_KOUFUINFO.SCHOOL_SYU) ")     '紐付条件【TABLE.設置区分　＝　T_KOUFUINFO.設置区分】
            sql.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_KOUFUINFO.SCHOOL_ID) ")       '紐付条件【TABLE.学校ID　＝　T_KOUFUINFO.学校ID】
            sql.AppendLine("AND (T_STATE_MANAGE.COURSE = T_KOUFUINFO.COURSE) ")     '紐付条件【TABLE.課程ID　＝　T_KOUFUINFO.課程ID】
            sql.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")       '紐付条件【TABLE.対象年度　＝　T_KOUFUINFO.対象年度】
            sql.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_KOUFUINFO.TARGET_YEAR) ")      '紐付条件【T_KAKUTEIRECORD.対象年度	＝　T_KOUFUINFO.対象年度	】
            sql.AppendLine("AND (T_KAKUTEIRECORD.APPLY_TIMES = T_KOUFUINFO.APPLY_TIMES)) ")     '紐付条件【T_KAKUTEIRECORD.申請回数	=　T_KOUFUINFO.申請回数	】
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")     'TABLEをT_KOJINKOUFUINFO
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")        '紐付条件【T_KAKUTEIRECORD.認定ID　＝　T_KOJINKOUFUINFO.認定ID】
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")         '紐付条件【T_KOUFUINFO.対象年度　＝　T_KOJINKOUFUINFO.対象年度】
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUGOKEIINFO ")        'TABLEを　T_KOJINKOUFUGOKEIINFO
            sql.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")     '紐付条件【T_KOJINKOUFUINFO.認定ID　＝　T_KOJINKOUFUGOKEIINFO.認定ID】
            sql.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")    '紐付条件【T_KOJINKOUFUINFO.対象年度　＝　T_KOJINKOUFUGOKEIINFO.対象年度 】
            sql.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")     '紐付条件【T_KOJINKOUFUINFO.申請回数　＝　T_KOJINKOUFUGOKEIINFO.申請回数】
            ' ↓ #506 追加 --
            sql.AppendLine("LEFT JOIN ")
            ' This is a LEFT JOIN, so rows with no matching T_KANENDO_SIKYU_INFO record are kept
            ' with null KANENDO_DECIDE_KINGAKU and KANENDO_BIKOU. makeTable turns these nulls into
            ' zero for the combined amount.
            sql.AppendLine("T_KANENDO_SIKYU_INFO ON (T_KOUFUINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID)")
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")        '紐付条件【T_KOUFUINFO.設置区分　＝　T_KANENDO_SIKYU_INFO.設置区分】
            sql.AppendLine("AND (T_KOUFUINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")        '紐付条件【T_KOUFUINFO.学校ID　＝　T_KANENDO_SIKYU_INFO.学校ID】
            sql.AppendLine("AND (T_KOUFUINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")        '紐付条件【T_KOUFUINFO.課程ID　＝　T_KANENDO_SIKYU_INFO.課程ID】
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")        '紐付条件【T_KOUFUINFO.対象年度　=　T_KANENDO_SIKYU_INFO.対象年度	】
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KANENDO_SIKYU_INFO.APPLY_TIMES) ")        '紐付条件【T_KOUFUINFO.申請回数　=　T_KANENDO_SIKYU_INFO.申請回数】
            ' ↑ #506 追加 --

            sql.AppendLine("WHERE ")
            ' param must hold, in order, the prefecture ID, school type, school ID and course. A
            ' fifth item, the serial number, is needed only when bflg is True; a shorter ArrayList
            ' throws when indexed. Single quotes are doubled so that each value stays inside its
            ' string literal.
            sql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "')")        '抽出条件【TABLE.都道府県ID　= "1"】
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "')")        '抽出条件【TABLE.設置区分="1"】
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "')")        '抽出条件【TABLE.学校ID="8011"】
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "')")        '抽出条件【TABLE.課程ID="1"】
            ' The year comes from clsDefine._intShoriNendo, not from param, so the report is
            ' always for the current processing year.
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")        '抽出条件【TABLE.対象年度="2012"】
            ' When bflg is True, only one state-management serial number is read. Otherwise every
            ' serial number for that school and year is included.
            If bflg = True Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "')")   '抽出条件【TABLE.各校_状態管理のシリアル番号="1"】
            End If
            ' Only application rows whose APPLY_KUBUN is '09' reach T_KOUFU.
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='09')) ")   '抽出条件【T_SHINSEIINFO.異動区分="9"】
            sql.AppendLine(") AS T_KOUFU ")         'TABLE用SQL（交付情報やら、金額関連）をT_KOUFUと別名表示
            sql.AppendLine("ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU.CERTIFICATION_ID) ")        '紐付条件【T_JKSDAITYO_BASE.認定ID　＝　比較用_T_KOUFU.認定IDと] 
            sql.AppendLine("LEFT JOIN ")
            ' This subquery has no WHERE clause of its own. It is narrowed only by the join
            ' conditions that tie it to T_KOUFU.
            sql.AppendLine("(SELECT ")
            sql.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")       'TABLE.認定ID
            sql.AppendLine("T_KOUFUINFO.TDFK_ID, ")         'TABLE.都道府県ID
            sql.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")      'TABLE.設置区分
            sql.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")           'TABLE.学校ID
            sql.AppendLine("T_KOUFUINFO.COURSE, ")          'TABLE.課程ID
            sql.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")        'TABLE.対象年度
            sql.AppendLine("T_KOUFUINFO.APPLY_TIMES ")     'TABLE.申請回数
            sql.AppendLine("FROM ")
            sql.AppendLine("(T_KOUFUINFO ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KAKUTEIRECORD ")      'TABLEをT_KAKUTEIRECORD
            sql.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            sql.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("T_KOJINKOUFUINFO ")     'TABLEをT_KOJINKOUFUINFO
            sql.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")        '紐付条件【T_KAKUTEIRECORD.認定ID　＝　T_KOJINKOUFUINFO.認定ID】
            sql.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")             '紐付条件【T_KAKUTEIRECORD.対象年度　= T_KOJINKOUFUINFO.対象年度】
            sql.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            sql.AppendLine(") AS T_KOUFU_LAST ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_KOUFU.TDFK_ID = T_KOUFU_LAST.TDFK_ID) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_SYU = T_KOUFU_LAST.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_KOUFU.SCHOOL_ID = T_KOUFU_LAST.SCHOOL_ID) ")
            sql.AppendLine("AND (T_KOUFU.COURSE = T_KOUFU_LAST.COURSE) ")
            sql.AppendLine("AND (T_KOUFU.TARGET_YEAR = T_KOUFU_LAST.TARGET_YEAR) ")
            ' This pairs each T_KOUFU row with the application one number earlier. For example,
            ' APPLY_TIMES 3 in T_KOUFU matches APPLY_TIMES 2 in T_KOUFU_LAST.
            sql.AppendLine("AND (((T_KOUFU.APPLY_TIMES) - 1) = T_KOUFU_LAST.APPLY_TIMES) ")
            sql.AppendLine("WHERE ")
            ' Both subqueries are LEFT JOINs, so this filter drops base rows that match neither
            ' one, leaving only certified persons with application data.
            sql.AppendLine("(((T_KOUFU.CERTIFICATION_ID IS NOT NULL) ")
            sql.AppendLine("OR (T_KOUFU_LAST.CERTIFICATION_ID IS NOT NULL))) ")
            ' makeTable keeps this order, so report rows are grouped by serial number and then by
            ' certification ID.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_KOUFU.SERIAL_NUMBER,")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
        Catch ex As Exception
            Throw
        End Try
        ' The builder itself is returned, and the caller takes its text with ToString.
        Return sql
    End Function
#End Region

#End Region

End Class
