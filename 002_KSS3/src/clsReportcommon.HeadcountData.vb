' Builds and runs one aggregate query that counts rows of T_JKSDAITYO_SYUNYU by SHINSEI_SHINAI_FLG
' and KASAN_KBN for a headcount report. The query shape is chosen from the last three characters
' of the report ID. In each of the four report-ID groups, an inner SELECT turns every joined row
' into a single 1 spread across columns col0 to col6, and an outer SELECT sums those into sum0 to
' sum6 plus sumALL. Filters come from the shared members param1, param2 and _intShoriNendo, which
' must be set before the call, and from strKey, which narrows the rows to one month. The single
' result row is filled into table SYUKEI_TABLE of the shared dsReport, which is also returned.
Option Strict On

Imports System.Text
Imports KSS3.clsDefine

Imports GrapeCity.ActiveReports

Partial Public Class clsReportcommon

    ''' <summary>
    ''' 報告書共通クラス
    ''' </summary>
    ''' <remarks></remarks>

    ' 帳票固有ID

    ''' <summary>
    ''' データセット取得(人数集計表（申請あり・申請なしの内訳）専修学校（一般課程）)
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <remarks></remarks>
    Public Shared Function getNinzuSyukeiData(ByVal strREPORT_ID As String _
                                                   , ByVal strDBFile As String _
                                                   , ByVal strKey As String _
                                                   , ByVal strKey2 As String) As DataSet
        ' The report ID, both keys, and later the full SQL text and database file are logged, so a
        ' trace log shows exactly which query ran.
        clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getNinzuSyukei：開始", Nothing)
        clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, " REPORT_ID : " & strREPORT_ID, Nothing)
        clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, " strKey : " & strKey, Nothing)
        clsLogCommon.WriteLog(enmLogType.LOG_DEBUG, " strKey2 : " & strKey2, Nothing)

        ' The query is built piece by piece in sbSQL; if no Case matches, it stays empty, and that
        ' empty text later decides that no database work is done.
        Dim sbSQL As New StringBuilder

        Dim strSQL As String

        ' Only the last three characters of the report ID choose the branch, so any prefix is
        ' ignored; within each constant pair the query differs only in the CREDIT_FLAG value.
        Select Case Right(strREPORT_ID, 3)
            ' Counts records joined through a T_SHINSEIINFO row with APPLY_KUBUN '04' whose
            ' certification also has an APPLY_KUBUN '01' row for the same school, both with STATUS
            ' '1'.
            Case REPORT_ID_021, REPORT_ID_022
                sbSQL.AppendLine("select ")
                ' Each sumN adds up the 0/1 values of colN across all inner rows, giving one count
                ' per column in a single result row; over zero inner rows SQL SUM gives NULL
                ' rather than 0, so every column of that row is then NULL.
                sbSQL.AppendLine("sum(col0) as sum0")
                sbSQL.AppendLine(",sum(col1) as sum1")
                sbSQL.AppendLine(",sum(col2)  as sum2")
                sbSQL.AppendLine(",sum(col3) as sum3")
                sbSQL.AppendLine(",sum(col4)  as sum4")
                sbSQL.AppendLine(",sum(col5) as sum5")
                sbSQL.AppendLine(",sum(col6) as sum6")
                ' sumALL adds the seven column totals, and since the inner CASEs put each row in
                ' at most one column it equals the number of rows that land in any column. For
                ' example, three rows with flag '1', two with KASAN_KBN '3' and one with KASAN_KBN
                ' '7' give sum0 = 3, sum3 = 2 and sumALL = 5, the '7' row counting nowhere.
                sbSQL.AppendLine(",sum(col0) +sum(col1) +sum(col2) +sum(col3) +sum(col4) +sum(col5)  +sum(col6) as sumALL")
                sbSQL.AppendLine("from")

                ' The inner query yields one row per joined record, carrying the raw flag and
                ' category plus seven 0/1 columns.
                sbSQL.AppendLine("(SELECT  ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.KASAN_KBN")
                ' col0 takes every row whose SHINSEI_SHINAI_FLG is '1', whatever its KASAN_KBN; a
                ' NULL flag fails this test, so that row is judged by KASAN_KBN in the columns
                ' below.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 1 else 0 end ) as col0")
                ' col1 to col5 count rows whose flag is not '1', by KASAN_KBN '1' to '5'; the
                ' outer CASE makes them exclusive with col0, so no row is counted twice.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '1' then 1 else 0 end ) end ) as col1")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '2' then 1 else 0 end ) end ) as col2")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '3' then 1 else 0 end ) end ) as col3")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '4' then 1 else 0 end ) end ) as col4")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '5' then 1 else 0 end ) end ) as col5")
                ' col6 collects rows with no category, either an empty string or NULL; both tests
                ' are needed because NULL = '' is not true in SQL.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '' OR T_JKSDAITYO_SYUNYU.KASAN_KBN IS NULL then 1 else 0 end ) end ) as col6")

                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("((((T_JKSDAITYO_BASE ")
                sbSQL.AppendLine("INNER JOIN ")
                ' T_SHINSEIINFO is joined twice on the same CERTIFICATION_ID, with alias _1 later
                ' held to APPLY_KUBUN '01' and _2 to '04', so one certification must have both
                ' kinds of row. Each qualifying _1 row multiplies the result, so a certification
                ' with two matching '01' rows adds its rows twice.
                sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                ' T_JKSDAITYO_SYUNYU rows are tied to the '04' row (_2) by both CERTIFICATION_ID
                ' and SERIAL_NUMBER, so only the rows of that specific application are counted.
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("INNER JOIN ")
                ' Both aliases must point at the same T_STATE_MANAGE row through
                ' SCHOOL_SERIAL_NUMBER, which keeps the '01' and '04' rows within the one school
                ' record chosen by the WHERE below.
                sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("WHERE ")
                ' param1 holds the school key in fixed slots: 0 TDFK_ID, 1 SCHOOL_SYU, 2
                ' SCHOOL_ID, 3 COURSE, 4 SERIAL_NUMBER and 5 SYORI_KBN, the same layout in every
                ' branch. Each value goes into the text as a quoted literal with single quotes
                ' doubled, so O'X becomes 'O''X'.
                sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & CStr(param1(0).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & CStr(param1(1).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & CStr(param1(2).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & CStr(param1(3).ToString).Replace("'", "''") & "') ")
                ' TARGET_YEAR is compared as text with the shared _intShoriNendo, so the stored
                ' value must match its plain CStr form.
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "') ")
                ' SYORI_KBN filters only when slot 5 is non-empty; an empty slot leaves all
                ' SYORI_KBN values in.
                If Not String.IsNullOrEmpty(CStr(param1(5).ToString)) Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & CStr(param1(5).ToString).Replace("'", "''") & "') ")
                End If
                ' When param2 is True, the query narrows to the single T_STATE_MANAGE row whose
                ' SERIAL_NUMBER equals slot 4; otherwise slot 4 is not read.
                If param2 Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & CStr(param1(4).ToString).Replace("'", "''") & "') ")
                End If
                ' Both T_SHINSEIINFO rows must have STATUS '1' here; the REPORT_ID_051/052 branch
                ' repeats this query with '2' instead.
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                ' CREDIT_FLAG '0' is required for REPORT_ID_021 and '1' for REPORT_ID_022.
                If Right(strREPORT_ID, 3).Equals(REPORT_ID_021) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='0') ")
                ElseIf Right(strREPORT_ID, 3).Equals(REPORT_ID_022) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='1') ")
                End If
                ' A non-empty strKey limits START_YM of the '01' row to a half-open range that
                ' runs from strKey itself up to, but not including, the same day one month later.
                ' A key for the first of a month therefore covers exactly that calendar month.
                If String.IsNullOrEmpty(CStr(strKey)) = False Then
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & CStr(strKey).Replace("'", "''") & "') ")
                    ' The upper bound is computed with CDate and written back as yyyy-MM-dd, so
                    ' strKey must parse as a date. A string CDate cannot read throws here, before
                    ' any database work and outside the Try, so it reaches the caller without the
                    ' Catch log.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                ' Closes the inner SELECT; the outer query has no GROUP BY, so it returns exactly
                ' one row.
                sbSQL.AppendLine(") ")

            ' Same query as the REPORT_ID_021/022 branch, except that both T_SHINSEIINFO rows must
            ' have STATUS '2' and the CREDIT_FLAG choice follows REPORT_ID_051 and REPORT_ID_052.
            Case REPORT_ID_051, REPORT_ID_052
                sbSQL.AppendLine("select ")
                sbSQL.AppendLine("sum(col0) as sum0")
                sbSQL.AppendLine(",sum(col1) as sum1")
                sbSQL.AppendLine(",sum(col2)  as sum2")
                sbSQL.AppendLine(",sum(col3) as sum3")
                sbSQL.AppendLine(",sum(col4)  as sum4")
                sbSQL.AppendLine(",sum(col5) as sum5")
                sbSQL.AppendLine(",sum(col6) as sum6")
                sbSQL.AppendLine(",sum(col0) +sum(col1) +sum(col2) +sum(col3) +sum(col4) +sum(col5)  +sum(col6) as sumALL")
                sbSQL.AppendLine("from")

                sbSQL.AppendLine("(SELECT  ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.KASAN_KBN")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 1 else 0 end ) as col0")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '1' then 1 else 0 end ) end ) as col1")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '2' then 1 else 0 end ) end ) as col2")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '3' then 1 else 0 end ) end ) as col3")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '4' then 1 else 0 end ) end ) as col4")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '5' then 1 else 0 end ) end ) as col5")
                ' The added parentheses do not change the result; col6 is still the empty-or-NULL
                ' category as in the first branch.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when (T_JKSDAITYO_SYUNYU.KASAN_KBN = '' OR T_JKSDAITYO_SYUNYU.KASAN_KBN IS NULL) then 1 else 0 end ) end ) as col6")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("((((T_JKSDAITYO_BASE ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & CStr(param1(0).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & CStr(param1(1).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & CStr(param1(2).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & CStr(param1(3).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "') ")
                If Not String.IsNullOrEmpty(CStr(param1(5).ToString)) Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & CStr(param1(5).ToString).Replace("'", "''") & "') ")
                End If
                If param2 Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & CStr(param1(4).ToString).Replace("'", "''") & "') ")
                End If
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                ' CREDIT_FLAG '0' is required for REPORT_ID_051 and '1' for REPORT_ID_052.
                If Right(strREPORT_ID, 3).Equals(REPORT_ID_051) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='0') ")
                ElseIf Right(strREPORT_ID, 3).Equals(REPORT_ID_052) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='1') ")
                End If
                ' Same one-month START_YM window as in the first branch, applied to the '01' row.
                If String.IsNullOrEmpty(CStr(strKey)) = False Then
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & CStr(strKey).Replace("'", "''") & "') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                sbSQL.AppendLine(") ")
            ' Counts rows of '04' applications with STATUS '1' that have no STATUS '1' '01' row
            ' for the same certification and school, the opposite selection to the
            ' REPORT_ID_021/022 branch.
            Case REPORT_ID_161, REPORT_ID_162
                sbSQL.AppendLine("select ")
                sbSQL.AppendLine("sum(col0) as sum0")
                sbSQL.AppendLine(",sum(col1) as sum1")
                sbSQL.AppendLine(",sum(col2)  as sum2")
                sbSQL.AppendLine(",sum(col3) as sum3")
                sbSQL.AppendLine(",sum(col4)  as sum4")
                sbSQL.AppendLine(",sum(col5) as sum5")
                sbSQL.AppendLine(",sum(col6) as sum6")
                sbSQL.AppendLine(",sum(col0) +sum(col1) +sum(col2) +sum(col3) +sum(col4) +sum(col5)  +sum(col6) as sumALL")
                sbSQL.AppendLine("from")

                sbSQL.AppendLine("(SELECT  ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.KASAN_KBN")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 1 else 0 end ) as col0")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '1' then 1 else 0 end ) end ) as col1")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '2' then 1 else 0 end ) end ) as col2")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '3' then 1 else 0 end ) end ) as col3")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '4' then 1 else 0 end ) end ) as col4")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '5' then 1 else 0 end ) end ) as col5")
                ' In this branch col6 counts KASAN_KBN '99' instead of an empty or NULL category,
                ' so a row with no category falls into no column and is left out of sumALL.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '99' then 1 else 0 end ) end ) as col6")
                sbSQL.AppendLine("FROM ")
                ' Only one T_SHINSEIINFO row, the '04' application, is inner-joined here; the '01'
                ' check is done by the LEFT JOIN below.
                sbSQL.AppendLine("(((T_JKSDAITYO_BASE ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                sbSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                ' The LEFT JOIN keeps every joined row and fills the TBL1 columns when a '01' row
                ' with STATUS '1' exists for the same CERTIFICATION_ID and SCHOOL_SERIAL_NUMBER;
                ' otherwise they are NULL.
                sbSQL.AppendLine("LEFT JOIN ")
                sbSQL.AppendLine("(SELECT ")
                sbSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                sbSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                sbSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("T_SHINSEIINFO ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("((T_SHINSEIINFO.STATUS)='1') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
                sbSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
                sbSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & CStr(param1(0).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & CStr(param1(1).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & CStr(param1(2).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & CStr(param1(3).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "') ")
                If Not String.IsNullOrEmpty(CStr(param1(5).ToString)) Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & CStr(param1(5).ToString).Replace("'", "''") & "') ")
                End If
                If param2 Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & CStr(param1(4).ToString).Replace("'", "''") & "') ")
                End If
                ' The outer T_SHINSEIINFO row is held to STATUS '1' and APPLY_KUBUN '04'.
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
                If Right(strREPORT_ID, 3).Equals(REPORT_ID_161) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='0') ")
                ElseIf Right(strREPORT_ID, 3).Equals(REPORT_ID_162) = True Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='1') ")
                End If
                ' Keeping only rows where TBL1 matched nothing turns the LEFT JOIN into a test for
                ' having no such '01' row. Because TBL1 is filtered to APPLY_KUBUN '01', a real
                ' match never has a NULL APPLY_KUBUN, so the test is exact. Rows with several
                ' matches are all dropped and never duplicate a count.
                sbSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")
                ' Here the one-month window applies to START_YM of the '04' row, since no '01' row
                ' is part of the result.
                If String.IsNullOrEmpty(CStr(strKey)) = False Then
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & CStr(strKey).Replace("'", "''") & "') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                sbSQL.AppendLine(") ")

            ' Same shape as the REPORT_ID_161/162 branch, with STATUS '2' for both the '04' row
            ' and the '01' rows looked for. There is no CREDIT_FLAG filter, so both flag values
            ' are counted together.
            Case REPORT_ID_17

                sbSQL.AppendLine("select ")
                sbSQL.AppendLine("sum(col0) as sum0")
                sbSQL.AppendLine(",sum(col1) as sum1")
                sbSQL.AppendLine(",sum(col2)  as sum2")
                sbSQL.AppendLine(",sum(col3) as sum3")
                sbSQL.AppendLine(",sum(col4)  as sum4")
                sbSQL.AppendLine(",sum(col5) as sum5")
                sbSQL.AppendLine(",sum(col6) as sum6")
                sbSQL.AppendLine(",sum(col0) +sum(col1) +sum(col2) +sum(col3) +sum(col4) +sum(col5)  +sum(col6) as sumALL")
                sbSQL.AppendLine("from")

                sbSQL.AppendLine("(SELECT  ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.KASAN_KBN")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 1 else 0 end ) as col0")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '1' then 1 else 0 end ) end ) as col1")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '2' then 1 else 0 end ) end ) as col2")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '3' then 1 else 0 end ) end ) as col3")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '4' then 1 else 0 end ) end ) as col4")
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '5' then 1 else 0 end ) end ) as col5")
                ' KASAN_KBN '99' feeds col6 here, as in the REPORT_ID_161/162 branch.
                sbSQL.AppendLine(",(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' then 0 else (case when T_JKSDAITYO_SYUNYU.KASAN_KBN = '99' then 1 else 0 end ) end ) as col6")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("(((T_JKSDAITYO_BASE ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                sbSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                sbSQL.AppendLine("INNER JOIN ")
                sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                sbSQL.AppendLine("LEFT JOIN ")
                sbSQL.AppendLine("(SELECT ")
                sbSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                sbSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                sbSQL.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
                sbSQL.AppendLine("FROM ")
                sbSQL.AppendLine("T_SHINSEIINFO ")
                sbSQL.AppendLine("WHERE ")
                ' TBL1 looks for '01' rows with STATUS '2', matching the STATUS '2' required of
                ' the '04' row below.
                sbSQL.AppendLine("((T_SHINSEIINFO.STATUS)='2') AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')) AS TBL1 ")
                sbSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
                sbSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER) ")
                sbSQL.AppendLine("WHERE ")
                sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & CStr(param1(0).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & CStr(param1(1).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & CStr(param1(2).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & CStr(param1(3).ToString).Replace("'", "''") & "') ")
                sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & CStr(_intShoriNendo) & "') ")
                If Not String.IsNullOrEmpty(CStr(param1(5).ToString)) Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & CStr(param1(5).ToString).Replace("'", "''") & "') ")
                End If
                If param2 Then
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & CStr(param1(4).ToString).Replace("'", "''") & "') ")
                End If
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
                ' Only '04' rows without a matching STATUS '2' '01' row remain.
                sbSQL.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL) ")

                If String.IsNullOrEmpty(CStr(strKey)) = False Then
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & CStr(strKey).Replace("'", "''") & "') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                End If
                sbSQL.AppendLine(") ")
            ' An unmatched suffix is logged and leaves sbSQL empty, so the method skips the
            ' database and returns a new DataSet with no tables.
            Case Else
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getNinzuSyukei：対象外", Nothing)
        End Select

        ' データセット
        dsReport = New DataSet

        ' 印刷用DataTable
        PrintTable = New DataTable

        ' By this point the shared dsReport and PrintTable have been replaced with new, empty
        ' objects, before the SQL is checked, so any earlier result held in them is dropped even
        ' when no query runs.
        strSQL = sbSQL.ToString
        clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getNinzuSyukei(SQL)：" & strSQL, Nothing)
        clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getNinzuSyukei(strDBFile):" & strDBFile, Nothing)

        ' The Using block disposes cDB on every exit, including the rethrow from the Catch.
        Using cDB As New clsDBCommon

            Try
                ' Empty SQL means no Case matched, and the connection is then never opened.
                If strSQL <> "" Then

                    ' データベースへの接続を開く
                    cDB.Open(strDBPath_SCHOOL)

                    ' データの検索の実行
                    cDB.Attach(strDBFile)
                    ' Fill runs while strDBFile is attached to the connection opened on
                    ' strDBPath_SCHOOL, so Open and Attach must come first. The single result row
                    ' is written into a table named SYUKEI_TABLE inside dsReport.
                    cDB.Fill(strSQL, dsReport, "SYUKEI_TABLE")
                    cDB.Detach()

                    ' データベースの接続を閉じる
                    cDB.Close()

                End If

            Catch ex As Exception
                ' Any error here is logged, the connection is closed without Detach, and the
                ' error goes on to the caller, as in the other report fills.
                clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getNinzuSyukei(Exception)：" & ex.ToString, Nothing)
                cDB.Close()
                Throw
            End Try

        End Using

        ' The returned object is the one stored in the shared dsReport. A later call repoints that
        ' field to a new DataSet but leaves a DataSet a caller already holds unchanged.
        Return dsReport

    End Function

#Region "変数(DBパス、対象日、帳票背景、添付データ)"
    ' 変数(DBパス、対象日、帳票背景、添付データ)

#End Region

End Class
