' Builds the data behind one printed report. It picks an RDLX layout from a school-type code,
' generates SQL text selecting approved application rows for one prefecture, school, course and
' processing year, and reshapes the fetched rows into a six-column table padded to whole 60-row
' blocks. makeTable reads a DataSet table named REPORT_TABLE and the columns that getPrintSQL
' selects. getPrintSQL_Distinct returns the distinct SETVALUE5/KIKAN_KBN pairs that getPrintSQL's
' strKey and strKey2 arguments filter on. Every query embeds clsDefine._intShoriNendo, so all
' three must run against the same processing year.
Option Strict On

Imports KSS3.clsCommon
Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf
Imports KSS3.clsDefine
Imports System.Data.OleDb
Imports KSS3.clsDB
Imports KSS3.clsLog
Imports KSS3.clsWarekiCommon


''' <summary>
''' All members are Shared and the class holds no instance state. REPORT_TYPE is public and
''' writable, so a change made anywhere affects every later getReportSyu call in the process.
''' </summary>
Public Class clsRpt490

    '----------------------------------------------------------------------
    ' ﾃｰﾌﾞﾙ名
    '----------------------------------------------------------------------
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    '----------------------------------------------------------------------
    ' レポートデータ生成処理(Typeの設定)
    '----------------------------------------------------------------------
    Public Shared REPORT_TYPE As Integer = 1       'レポートタイプ

    '-----------------------------------------------------------------------
    ' 機能      : 表示を行うレポートタイプと設定帳票名称を取得します
    '
    ' 返り値    : レポートタイプを設定
    '             選択した帳票[選択した帳票]を参照で設定
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '
    '-------------------------------------------------------------------------------
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, _
                                   ByVal SchoolShu As String)

        ' ReportSyu is always copied from REPORT_TYPE. If SchoolShu is anything other than "01" to
        ' "04", no branch matches and SelectedReport keeps whatever value the caller passed in by
        ' reference. Callers should preset it or check it afterwards.
        Try

            'レポートタイプを設定
            ReportSyu = REPORT_TYPE

            'テンプレートファイル名を設定
            If SchoolShu = "01" Or SchoolShu = "04" Then
                '国立　または 専修学校
                SelectedReport = "KokusiYoshiki49.rdlx"
            ElseIf SchoolShu = "02" Then
                '県立
                SelectedReport = "KenrituYoshiki49.rdlx"
            ElseIf SchoolShu = "03" Then
                '市立
                SelectedReport = "ItirituYoshiki49.rdlx"
            End If


        Catch ex As Exception
            ' Exceptions are not handled here; they propagate to the caller unchanged in type.
            Throw ex
        End Try

    End Sub

    '-----------------------------------------------------------------------
    ' 機能      : 帳票に渡すテーブルを生成する
    '
    ' 返り値    : dsReport(DataSet)取得データ
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '
    '-------------------------------------------------------------------------------
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable

        ' A new table is built on each call, named REPORT_TABLE like the source table. The caller
        ' therefore gets an independent table rather than the DataSet's own.
        Dim tblReport As New DataTable
        Dim strSikyugaku As String
        Try
            'テーブル名
            tblReport.TableName = C_REPORT_TABLE

            'フィールド作成
            tblReport.Columns.Add("WORD01", GetType(String))
            ' The six columns are filled by position in the two Rows.Add calls below. Adding,
            ' removing or reordering a column means updating both the data row and the blank
            ' padding row. ALL_TOTAL receives the formatted amount from strSikyugaku, not the
            ' query's raw ALL_TOTAL value.
            tblReport.Columns.Add("KIKAN", GetType(String))
            tblReport.Columns.Add("SCHOOL_NAME", GetType(String))
            tblReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            tblReport.Columns.Add("NAME", GetType(String))
            tblReport.Columns.Add("ALL_TOTAL", GetType(String))

            'レコード追加
            For Each dr As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows

                ' The amount comes from clsCommon.getSikyugakuForReports, which receives
                ' SETVALUE5, START_YM and the whole row. The query's other columns, such as
                ' TOTAL_AMOUNT_1 to TOTAL_AMOUNT_15, are therefore available to it. The result is
                ' then formatted by convReportDispZeroAmountComma with False as its second
                ' argument.
                strSikyugaku = clsReportcommon.convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr("SETVALUE5").ToString, dr, dr("START_YM").ToString), False)

                ' Each source row yields exactly one output row, in the order set by the query's
                ' ORDER BY. WORD01 is TARGET_YEAR converted by str2YyWareki with e03GanYaerDo.
                ' KIKAN is built from SETVALUE5, TARGET_YEAR and START_YM.
                tblReport.Rows.Add( _
                                   clsWarekiCommon.str2YyWareki(dr("TARGET_YEAR").ToString(), clsWarekiCommon.enYearType.e03GanYaerDo), _
                                   clsCommon.getKikanStrForReports(dr("SETVALUE5").ToString, dr("TARGET_YEAR").ToString, dr("START_YM").ToString), _
                                   dr("SCHOOL_NAME").ToString(), _
                                   dr("CERTIFICATION_ID").ToString(), _
                                   dr("NAME").ToString(), _
                                   strSikyugaku _
                                 )
            Next

            '帳票出力用にダミーの空データを追加
            If tblReport.Rows.Count > 0 Then
                ' Padding is skipped when there are no data rows, so an empty source returns an
                ' empty table rather than a page of blank rows.
                Dim cnt As Integer
                Dim Add_Empty_cnt As Integer
                cnt = tblReport.Rows.Count
                ' When the count is already a multiple of 60, for example 60 or 120, no blank rows
                ' are added.
                If cnt Mod 60 <> 0 Then
                    Add_Empty_cnt = 0
                    If cnt < 60 Then
                        ' Example: 20 data rows give 60 - 20 = 40 blank rows, for a total of 60.
                        Add_Empty_cnt = 60 - cnt
                    Else
                        ' The "/" operator does floating-point division here, so Ceiling rounds up
                        ' to the next whole block. Example: 75 rows gives 75 / 60 = 1.25, Ceiling
                        ' gives 2, and 60 * 2 - 75 = 45 blank rows, for a total of 120. Integer
                        ' division would give 60 - 75, a negative count.
                        Add_Empty_cnt = CInt(60 * Math.Ceiling(cnt / 60) - cnt)
                    End If
                    For i As Integer = 1 To Add_Empty_cnt
                        ' Each blank row supplies one empty string per column, six in all,
                        ' matching the column order above.
                        tblReport.Rows.Add( _
                                           String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty _
                                         )
                    Next
                End If
            End If


        Catch ex As Exception
            Throw ex
        End Try

        ' The filled and padded table is returned even though dsReport was passed by reference and
        ' is not modified.
        Return tblReport

    End Function

    '-----------------------------------------------------------------------
    ' 機能      : SQL文字列リテラル用に単一引用符をエスケープする
    '
    ' 返り値    : エスケープ後の文字列
    '
    '-------------------------------------------------------------------------------
    Private Shared Function escapeSqlValue(ByVal value As String) As String

        ' A Nothing input is returned unchanged instead of raising an error on Replace. The
        ' callers here pass ToString results.
        If value Is Nothing Then
            Return value
        End If

        ' Doubling each single quote lets a value containing quotes sit inside the '...' literals
        ' that the query builders wrap around it. Example: O'Neil becomes O''Neil.
        Return value.Replace("'", "''")

    End Function

    '-----------------------------------------------------------------------
    ' 機能      : 報告書用のSQLを取得する
    '
    ' 返り値    : SQL文
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '
    '-------------------------------------------------------------------------------
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, _
                          ByVal strKey As String, ByVal strKey2 As String) As StringBuilder

        ' param must hold at least four items: prefecture, school type, school ID and course, at
        ' indexes 0 to 3. Index 4 is read only when bflg is True, and a shorter list then raises
        ' an out-of-range error. strKey and strKey2 must not be Nothing because ToString is called
        ' on them. The builder is returned unconverted, so the caller calls ToString before
        ' executing.
        Dim sb As New StringBuilder

        Try
            '検索条件設定（通常）
            sb.AppendLine("SELECT ")
            ' makeTable reads CERTIFICATION_ID, NAME, TARGET_YEAR, START_YM, SETVALUE5 and
            ' SCHOOL_NAME by name. Dropping or renaming any of these breaks it.
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sb.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
            sb.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
            For i As Integer = 1 To 12
                ' Adds TOTAL_AMOUNT_1 to TOTAL_AMOUNT_12 from the current-year detail row, each
                ' followed by a comma.
                sb.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" + i.ToString + ", ")
            Next
            For i As Integer = 1 To 3
                ' The next-year detail's first three amounts are renamed to continue the
                ' numbering. For i = 1 the line reads T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_1 AS
                ' TOTAL_AMOUNT_13, so the row carries TOTAL_AMOUNT_1 to TOTAL_AMOUNT_15.
                sb.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" + i.ToString + " AS TOTAL_AMOUNT_" + (i + 12).ToString + ", ")
            Next
            sb.AppendLine("T_SHINSEIINFO.START_YM, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE5, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE6, ")
            ' As the last select item, this line has no trailing comma before FROM.
            sb.AppendLine("M_SCHOOL.SCHOOL_NAME ")
            sb.AppendLine("FROM ")
            ' This run of opening parentheses pairs with the ") " line written after each join.
            ' Adding or removing a join means changing this count too. The final join to
            ' T_STATE_MANAGE_LAST_KIKAN is left outside the nesting and has no closing
            ' parenthesis.
            sb.AppendLine("((((((((((((((((( ")
            sb.AppendLine("T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN T_SHINSEIINFO ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_SHINSEIINFO_BEF_KINGAKU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) ")
            ' The processing year is concatenated inside quotes as text. Because this is an inner
            ' join, applications with no T_SHINSEIINFO_BEF_KINGAKU row for that year are excluded
            ' entirely.
            sb.AppendLine("AND ((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sb.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            ' Master tables are addressed through the MASTERDB qualifier, so the connection
            ' running this SQL must be able to resolve that name.
            sb.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
            sb.AppendLine(") ")
            ' None of the columns of M_SCL_SETTISYA, M_TDFK or the two M_CODE aliases are
            ' selected. Because they are inner joins, though, a row whose school lacks a matching
            ' entry in any of them is dropped.
            sb.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
            sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
            sb.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
            sb.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
            sb.AppendLine(") ")
            ' This is a left join, so applicants without a current-year detail row still appear,
            ' with null TOTAL_AMOUNT and ALL_TOTAL values.
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")

            '次年度の情報（同時申請用）
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
            ' "+" binds tighter than "&", so the year is incremented numerically before
            ' concatenation. Processing year N yields the literal 'N+1' computed as a number, not
            ' N followed by "1".
            sb.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sb.AppendLine(") ")

            '前回申請の情報（金額表示用）
            sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            ' The previous application is located through SETVALUE8 holding its SERIAL_NUMBER. The
            ' WHERE clause uses it when SETVALUE5 is blank.
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
            sb.AppendLine(") ")

            '期間判定用　前回申請時に入力した情報を取得する
            sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
            ' A second previous application is located through SETVALUE7. Its income row and state
            ' row supply the KIKAN_KBN and year checked when SETVALUE5 is '1'.
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")

            ' Every condition sits inside one outer parenthesis that opens here and closes just
            ' before ORDER BY.
            sb.AppendLine("WHERE ")
            sb.AppendLine("( ")

            'カレント（対象）申請
            sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(param(0).ToString) & "') ")                        '都道府県
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString) & "') ")                 '校種
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(param(2).ToString) & "') ")                  '学校ID
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(param(3).ToString) & "') ")                     '課程
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")         '年度
            ' When bflg is False, all serial numbers for the school and year are included.
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(param(4).ToString) & "') ")          'シリアル番号
            End If
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")                                        'データ区分
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")                                              'ステータス
            ' When strKey is "1", only rows with SETVALUE5 = '1' pass, optionally narrowed to one
            ' KIKAN_KBN by strKey2. Any other strKey, including empty, keeps only rows whose
            ' SETVALUE5 is null or empty.
            If Not String.IsNullOrEmpty(strKey.ToString) AndAlso strKey.ToString = "1" Then                 '期間情報変更チェックあり（変更）
                sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE5)='1') ")
                If Not String.IsNullOrEmpty(strKey2.ToString) Then
                    sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KIKAN_KBN)='" & escapeSqlValue(strKey2.ToString) & "') ")
                End If
            Else
                sb.AppendLine("AND ")
                sb.AppendLine("( ")
                sb.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL) ")
                sb.AppendLine("OR ")
                sb.AppendLine("(T_SHINSEIINFO.SETVALUE5='') ")
                sb.AppendLine(") ")
            End If

            ' A row must meet one of two conditions. In the first, SETVALUE5 is blank and the
            ' SETVALUE8-linked application exists under the same processing year. In the second,
            ' SETVALUE5 is '1' and the SETVALUE7-linked application exists under that year with
            ' the same KIKAN_KBN. Given the strKey filter above, only one side can match per call.
            ' Example: strKey "1" leaves only the second.
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
            sb.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")
            sb.AppendLine("OR ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
            sb.AppendLine("AND (T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            '期間情報が変更されている場合は、前回申請に入力された期間を比較対象とする
            sb.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")

            ' Rows whose KASAN_KBN is null or outside '2' to '5' are excluded.
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")                                          '異動事由区分：更新（火災）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")                                       '異動事由区分：更新（風水害）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")                                       '異動事由区分：更新（盗難）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")                                       '異動事由区分：更新（その他）
            sb.AppendLine(") ")

            sb.AppendLine(") ")
            ' This ordering fixes the sequence in which makeTable writes rows: by serial number,
            ' then by certification ID within each serial.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        Return sb

    End Function

    '2015/02/23 add -------------------------------------->>>>>>>>>>>>>>>>>>>>>>>
    '-----------------------------------------------------------------------
    ' 機能      : 複数 期間区分がある場合の印刷用
    '             同じ申請情報が複数レコードある場合、帳票出力の母体になる
    '             データを制限する意味でSQLによる集計を実行する
    '
    ' 返り値    : SQL文
    '
    ' 機能説明  : 
    '
    ' 備考      : 
    '
    '-------------------------------------------------------------------------------
    Public Shared Function getPrintSQL_Distinct(ByVal param As ArrayList, ByVal bflg As Boolean) As StringBuilder

        ' Uses the same joins and base conditions as getPrintSQL but without the strKey and
        ' strKey2 filter, so both sides of the SETVALUE5 condition stay live. It returns one row
        ' per distinct pair. Example: rows with SETVALUE5 null, '1' with KIKAN_KBN k1, and '1'
        ' with k2 give three pairs: ('', ''), ('1', k1) and ('1', k2). Each pair has the shape
        ' that getPrintSQL's strKey and strKey2 accept.
        Dim sb As New StringBuilder

        Try
            '検索条件設定（通常）
            sb.AppendLine("SELECT DISTINCT ")
            ' IFNULL maps null to '', so null and empty SETVALUE5 collapse into one distinct
            ' value.
            sb.AppendLine("IFNULL(T_SHINSEIINFO.SETVALUE5,'') AS SETVALUE5, ")
            ' KIKAN_KBN is blanked unless SETVALUE5 is '1'. Every unchanged-period application
            ' therefore collapses into a single ('', '') pair, whatever its period.
            sb.AppendLine("CASE WHEN IFNULL(T_SHINSEIINFO.SETVALUE5,'')='1' THEN T_JKSDAITYO_SYUNYU.KIKAN_KBN ELSE '' END AS KIKAN_KBN ")
            sb.AppendLine("FROM ")
            ' The join chain must stay identical to getPrintSQL's. Otherwise the pairs found here
            ' could name applications that getPrintSQL would not return.
            sb.AppendLine("((((((((((((((((( ")
            sb.AppendLine("T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN T_SHINSEIINFO ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_SHINSEIINFO_BEF_KINGAKU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) ")
            sb.AppendLine("AND ((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sb.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
            sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
            sb.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
            sb.AppendLine(") ")
            sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
            sb.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")

            '次年度の情報（同時申請用）
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
            sb.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sb.AppendLine(") ")

            '前回申請の情報（金額表示用）
            sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
            sb.AppendLine(") ")

            '期間判定用　前回申請時に入力した情報を取得する
            sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
            sb.AppendLine(") ")
            sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
            sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")

            sb.AppendLine("WHERE ")
            sb.AppendLine("( ")

            'カレント（対象）申請
            sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(param(0).ToString) & "') ")                        '都道府県
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString) & "') ")                 '校種
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(param(2).ToString) & "') ")                  '学校ID
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(param(3).ToString) & "') ")                     '課程
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")         '年度
            ' param(4) is needed only when bflg is True, as in getPrintSQL.
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(param(4).ToString) & "') ")          'シリアル番号
            End If
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")                                        'データ区分
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")                                              'ステータス

            ' Both alternatives can match here, so one call can return blank and '1' pairs
            ' together.
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
            sb.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")
            sb.AppendLine("OR ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
            sb.AppendLine("AND (T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            '期間情報が変更されている場合は、前回申請に入力された期間を比較対象とする
            sb.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")
            sb.AppendLine(") ")

            sb.AppendLine("AND ")
            sb.AppendLine("( ")
            sb.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")                                          '異動事由区分：更新（火災）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")                                       '異動事由区分：更新（風水害）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")                                       '異動事由区分：更新（盗難）
            sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")                                       '異動事由区分：更新（その他）
            sb.AppendLine(") ")

            sb.AppendLine(") ")
            ' The ORDER BY uses the select aliases, so the blank SETVALUE5 group is listed before
            ' the '1' group under ordinary string ordering.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("SETVALUE5, ")
            sb.AppendLine("KIKAN_KBN; ")

        Catch ex As Exception
            Throw ex
        End Try

        ' As with getPrintSQL, the builder is returned and the caller converts it to text.
        Return sb

    End Function
    '2015/02/23 add --------------------------------------<<<<<<<<<<<<<<<<<<<<<<<<

End Class
