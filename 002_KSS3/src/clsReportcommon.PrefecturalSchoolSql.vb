Option Explicit On

Imports System.Data.SQLite
Imports System.Text
Imports System

Imports KSS3.clsDefine
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf
Imports System.Drawing.Printing

Partial Public Class clsReportcommon

    ''' <summary>
    ''' 印刷SQLの生成（県立用)
    ''' </summary>
    ''' <param name="strREPORT_ID">帳票ID</param>
    ''' <param name="strKey">対象日付（月初日）</param>
    ''' <param name="strKey2">収入排除フラグ</param>
    ''' <returns>SQL文</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_Kenritu(ByVal strREPORT_ID As String _
                                               , Optional strKey As String = "" _
                                               , Optional strKey2 As String = "") As String

        ' Builds the SQL text for one print job in a StringBuilder and returns it; nothing is run
        ' against the database here. The case is chosen by the last three characters of
        ' strREPORT_ID only, so any longer ID sharing that suffix picks the same branch. If no
        ' case matches, or the matched case appends nothing, sb stays empty and the method returns
        ' an empty string. The hand-built cases read param1 by index (0 to 6), param2 as a
        ' single-row switch, and strKey and strKey2 as optional month and income filters.
        Try
            ' Paired with the end trace written in the Finally block, so every call leaves a start
            ' and an end entry, even when building the SQL throws.
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Kenritu：開始")

            'SQL文の生成
            Dim sb As New StringBuilder()

            '後期帳票のみ
            Select Case Right(strREPORT_ID, 3)
                ' These report IDs ignore param1, param2, strKey and strKey2 and fetch one school
                ' row joined to its M_TDFK row, matched on the school name and school code held in
                ' frmCMFO010001. The table names are unqualified here, unlike the
                ' MASTERDB-prefixed names in later branches, so SQLite resolves them by its normal
                ' search order (temp, main, then attached databases).
                Case REPORT_ID_011, REPORT_ID_013, REPORT_ID_151, _
                     REPORT_ID_21, REPORT_ID_251, REPORT_ID_252
                    ' SELECT * means the returned columns follow the table definitions of M_SCHOOL
                    ' and M_TDFK, so adding a column to either table changes what this report
                    ' receives without any change here.
                    sb.AppendLine("SELECT * ")
                    sb.AppendLine("FROM M_SCHOOL ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID ")
                    sb.AppendLine("WHERE ")
                    ' Both the name and the code must match. A school whose stored SCHOOL_NAME
                    ' differs from frmCMFO010001.strScoolName by even one character returns no
                    ' row, even when the code matches. The values are wrapped in double quotes
                    ' here, while the other branches use single quotes.
                    sb.AppendLine("(SCHOOL_NAME =""" & frmCMFO010001.strScoolName & """)" _
                                  & " AND (SCHOOL_ID =""" & frmCMFO010001.strSchoolCode & """)")

                ' No SQL is appended for these IDs, so the method returns an empty string for
                ' them.
                Case REPORT_ID_012, REPORT_ID_014, REPORT_ID_152
                    '処理なし

                    '2015/4/10 処理追加　ここから---------------------------------
                    '2015/4/13 処理追加　ここから---------------------------------
                Case REPORT_ID_021
                    ' Per-student rows for one school batch where both linked application records
                    ' have STATUS '1' and CREDIT_FLAG is '0'. The REPORT_ID_022 branch has the
                    ' same shape with CREDIT_FLAG '1' plus group and unit columns. Amounts come
                    ' from T_JKSDAITYO_BASE, the income period and flag from T_JKSDAITYO_SYUNYU,
                    ' and the KASAN_KBN_NAME from a left-joined master row.
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")                   '登録番号
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")                          '学生氏名
                    sb.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")                      '生年月日
                    sb.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")                      '年数
                    sb.AppendLine("T_JKSDAITYO_BASE.FEES, ")                          '授業料月額
                    sb.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")                 '軽減額(月額)
                    '2015/5/25 修正------------------------------------------------------------------------------------------ここから
                    sb.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")                 '加算区分
                    ' The three PLAN_* amounts come straight from the base row. KASAN_KBN_NAME
                    ' above comes from the left-joined M_SYOTOKU_GENDO, so it is NULL for rows
                    ' that had no master match but were kept by the OR group in the WHERE clause.
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")              '軽減額(基本額)
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")               '軽減額(加算額)
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")               '軽減額(支払額)
                    ' INCOME_KIKAN always has a source row in this branch, because
                    ' T_JKSDAITYO_SYUNYU is inner-joined below. A student with no income record
                    ' for the '04' application is dropped entirely, not shown with an empty
                    ' period.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")                '所得期間
                    '2015/5/25--------------------------------------------------------------------------------------------- ここまで   
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")                      '在学区分
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここから
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        If (param1(5).ToString = "01") Then
                            sb.AppendLine("T_JKSDAITYO_BASE.BIKOU ")                  '備考
                        Else
                            sb.AppendLine("T_SHINSEIINFO_1.BIKOU ")                   '備考
                        End If
                    Else
                        sb.AppendLine("T_JKSDAITYO_BASE.BIKOU ")
                    End If
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここまで
                    sb.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    ' Five opening parentheses wrap the FROM clause. Each is closed by the
                    ' trailing ')' of one of the next five inner joins, and the final LEFT OUTER
                    ' JOIN stays outside. Adding or removing an inner join means changing this
                    ' count to keep the statement valid.
                    sb.AppendLine("FROM ")
                    sb.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    ' T_SHINSEIINFO is joined twice under two aliases. The WHERE clause later
                    ' requires APPLY_KUBUN '01' on _1 and '04' on _2, so each result row pairs two
                    ' different application records of the same CERTIFICATION_ID.
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The income row is tied to the '04' application by both CERTIFICATION_ID and
                    ' SERIAL_NUMBER. An income row belonging to another serial of the same student
                    ' is not picked up.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sb.AppendLine("INNER JOIN ")
                    ' M_SCHOOL is read from the attached MASTERDB schema and must match on all
                    ' three of SCHOOL_ID, SCHOOL_SYU and COURSE. A student whose course has no
                    ' master row is dropped by this inner join.
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The batch row must equal the SCHOOL_SERIAL_NUMBER of both applications. For
                    ' example, a '01' record in serial 5 and a '04' record in serial 6 give no row
                    ' in either batch, because T_STATE_MANAGE.SERIAL_NUMBER cannot equal both 5
                    ' and 6.
                    sb.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    '２０１５／３／１３　ここまで　追加----------------------------------------------------------
                    sb.AppendLine("LEFT OUTER JOIN ")
                    ' This left join matches only on KASAN_KBN and the fixed TARGET_YEAR '201404',
                    ' not on school type or course. One income row can therefore meet several
                    ' master rows. The OR group in the WHERE clause keeps only the master row for
                    ' param1(1) and param1(3), or the unmatched NULL case.
                    sb.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    '2015/5/25 修正---------------------------------------------------------------------------------------------- ここまで 
                    sb.AppendLine("WHERE ")
                    ' The WHERE clause opens one outer parenthesis here, closed by the line just
                    ' before ORDER BY. Every optional condition appended in between is ANDed
                    ' inside it.
                    sb.AppendLine("( ")
                    ' param1(0) to param1(3) select the batch row in T_STATE_MANAGE by TDFK_ID,
                    ' SCHOOL_SYU, SCHOOL_ID and COURSE. Each value is pasted inside single quotes,
                    ' so it is compared as text and must match the stored string exactly,
                    ' including leading zeros.
                    sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    ' clsDefine._intShoriNendo is concatenated inside quotes, so the year is
                    ' compared as text against TARGET_YEAR.
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    ' The SYORI_KBN filter is added only when param1(5) is non-empty. The same
                    ' value also chose the BIKOU source above, so an empty param1(5) both widens
                    ' the batch filter and uses the base-table BIKOU.
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        ' With param2 True, the result is narrowed to the single batch whose
                        ' SERIAL_NUMBER equals param1(4). With param2 False, param1(4) is not read
                        ' by this branch.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    ' Both application aliases must have STATUS '1'. A student whose '04' record
                    ' has moved to another status disappears from this report even if the '01'
                    ' record still has STATUS '1'.
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG is fixed to '0' here instead of coming from param1(6). This
                    ' branch therefore never reads param1(6); the REPORT_ID_022 branch fixes it to
                    ' '1'.
                    sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    ' Three alternatives, with AND binding tighter than OR. First, no master row
                    ' matched and the flag is '1'. Second, no master row matched and the flag is
                    ' '' or NULL. Third, the master row's SCHOOL_SYU and COURSE equal param1(1)
                    ' and param1(3). Trace: flag '0' with no master match fails all three arms and
                    ' the row is dropped; flag '0' with a matching master row passes the third
                    ' arm.
                    sb.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sb.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sb.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' strKey2 "1" keeps only rows whose flag is '1'. strKey2 "0" adds a CASE
                        ' that maps '1' to '1' and every other value, including '' and NULL, to
                        ' '0', then keeps the '0' rows. Any other strKey2, such as "" or "2", adds
                        ' no income condition at all.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If

                    '2015/12/9 追加-------------------------------------------------------------------------------------------ここから
                    If Not String.IsNullOrEmpty(strKey) Then
                        ' When strKey is given, START_YM of the '01' application must fall in the
                        ' half-open month [strKey, strKey plus one month). The lower bound uses
                        ' strKey verbatim, while the upper bound is reformatted as yyyy-MM-dd, and
                        ' both are compared as text against START_YM.
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        ' Worked example: strKey "2015-12-01" becomes 2015-12-01 via CDate, then
                        ' AddMonths(1) gives "2016-01-01", so December rows pass. From
                        ' "2015-01-31", AddMonths clamps to "2015-02-28". A strKey that CDate
                        ' cannot parse raises InvalidCastException, which the Catch rethrows.
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    '2015/12/9 追加--------------------------------------------------------------------------------------------------ここまで
                    sb.AppendLine(") ")
                    ' Rows come out grouped by batch serial and then by certification. A caller
                    ' that walks the rows in order sees each batch as one contiguous block.
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                    '2015/4/13 処理追加　ここまで---------------------------------
                    '2015/4/13 処理追加　ここから-----------------------------------------------------------------
                Case REPORT_ID_022
                    ' Credit-based counterpart of REPORT_ID_021: the same application, batch and
                    ' income filters, but CREDIT_FLAG '1'. It adds unit columns from
                    ' T_JKSDAITYO_BASE, per-group rows from T_GROUP_INFO and the unit limit from
                    ' M_GENDO. CERTIFICATION_ID is selected here, so rows of the same student can
                    ' be told apart when groups repeat them.
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
                    ' The T_GROUP_INFO columns come from a LEFT JOIN outside the parenthesised
                    ' block. A student with no group row still appears once, with these columns
                    ' NULL; a student with three group rows appears three times.
                    sb.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
                    sb.AppendLine("T_GROUP_INFO.UNITS, ")
                    sb.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS, ")
                    sb.AppendLine("T_GROUP_INFO.FEES, ")
                    sb.AppendLine("T_GROUP_INFO.REDUCE_MONTH, ")
                    sb.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここから
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        If (param1(5).ToString = "01") Then
                            sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")                  '備考
                        Else
                            sb.AppendLine("T_SHINSEIINFO_1.BIKOU, ")                   '備考
                        End If
                    Else
                        sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここまで
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    '２０１５／４／２０　追加　ここから------------------------------------
                    sb.AppendLine("M_GENDO.UNIT_GENDO ")    '単位(上限)
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    ' Seven opening parentheses follow. They are closed by the five inner joins
                    ' and the two left joins to M_SYOTOKU_GENDO and M_GENDO. T_GROUP_INFO is
                    ' joined after the last one closes, so its join is applied to the whole nested
                    ' result.
                    sb.AppendLine("FROM ")
                    sb.AppendLine("(((((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    ' As in REPORT_ID_021, the two aliases are later restricted to APPLY_KUBUN
                    ' '01' and '04'. The T_STATE_MANAGE join forces both records into the same
                    ' batch serial.
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The income row must match the '04' application on both CERTIFICATION_ID and
                    ' SERIAL_NUMBER. The SERIAL_NUMBER part continues on the next line and closes
                    ' the third parenthesis.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                    sb.AppendLine("AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The batch row is tied to both applications' SCHOOL_SERIAL_NUMBER, so both
                    ' records must belong to the same batch. The second condition on the next line
                    ' closes the fifth parenthesis.
                    sb.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    sb.AppendLine("AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    sb.AppendLine("LEFT OUTER JOIN ")
                    ' Unlike REPORT_ID_021, SCHOOL_SYU and COURSE are part of this ON clause, so
                    ' at most the master rows for this school type and course can match. The ')'
                    ' ending the COURSE line closes the sixth FROM parenthesis.
                    sb.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")
                    sb.AppendLine("LEFT OUTER JOIN ")
                    ' M_GENDO matches on school type and course only. UNIT_GENDO is NULL for a
                    ' course with no limit row, and several limit rows for one course would repeat
                    ' the student's rows.
                    sb.AppendLine("MASTERDB.M_GENDO AS M_GENDO ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
                    '２０１５／３／２６　追加　ここから------------------------------------
                    sb.AppendLine("LEFT JOIN ")
                    ' One output row per group row. This is why the ORDER BY below adds
                    ' T_GROUP_INFO.GROUP_ID, to keep one student's groups in a stable order.
                    sb.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
                    '２０１５／３／２６　追加　ここまで------------------------------------
                    sb.AppendLine("WHERE ")
                    ' The WHERE clause starts with an extra '(' that the line before ORDER BY
                    ' closes. The batch filters use param1(0) to param1(3) and the year, exactly
                    ' as in REPORT_ID_021.
                    sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        ' Added only for a non-empty param1(5), the same value that chose the
                        ' BIKOU source above.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        ' param1(4) narrows the result to one batch serial only when param2 is
                        ' True.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '1' is fixed here; param1(6) is not consulted by this branch.
                    sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    ' Because the left join already requires SCHOOL_SYU and COURSE equal to
                    ' param1(1) and param1(3), a matched master row always passes the third arm.
                    ' Unmatched rows survive only with a flag of '1', '' or NULL; for example,
                    ' flag '0' with no KASAN_KBN match is dropped.
                    sb.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sb.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sb.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' Same income switch as REPORT_ID_021. "1" keeps only flag '1'; "0" keeps
                        ' every flag other than '1', including NULL; any other value adds nothing.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If
                    '2015/12/9 追加-------------------------------------------------------------------------------------------ここから
                    If Not String.IsNullOrEmpty(strKey) Then
                        ' Month window on the '01' application's START_YM. For example, strKey
                        ' "2016-03-01" gives the range from "2016-03-01" up to but not including
                        ' "2016-04-01".
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    '2015/12/9 追加--------------------------------------------------------------------------------------------------ここまで
                    sb.AppendLine(") ")
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    ' GROUP_ID is the last sort key, so the rows of one certification come out in
                    ' group order. Rows without any group have NULL here, and SQLite sorts NULL
                    ' first in ascending order.
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID; ")
                    '2015/4/13 処理追加　ここまで-----------------------------------------------------------------

                Case REPORT_ID_03

                    ' Reads one application record per student (APPLY_KUBUN '01', STATUS '2',
                    ' SETVALUE '2') together with school, M_TDFK and course-name details. There is
                    ' no income table in this branch, so strKey and strKey2 are ignored.
                    ' CREDIT_FLAG comes from param1(6) instead of being fixed.
                    sb.AppendLine("SELECT ")

                    sb.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")                '認定番号
                    sb.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")                      '認定日
                    sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")                          '学校名
                    sb.AppendLine("M_SCHOOL.SCHOOL_SYU, ")                           '学校種
                    sb.AppendLine("M_SCHOOL.COURSE, ")                               '課程
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")                         '学生名
                    sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")                    '教委名称
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")             '利用者ID
                    '２０１５／４／２０　追加　ここから------------------------------------
                    sb.AppendLine("M_CODE.CODE_NAME, ")                              '課程名
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")            '開始年月
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")                    '高校教育課担当者
                    ' KOURITSU_TEL_NO is the last selected column and has no trailing comma; any
                    ' column added after it must supply one.
                    sb.AppendLine("M_TDFK.KOURITSU_TEL_NO ")                         '高校教育課電話番号
                    '２０１５／４／１３　追加　ここまで------------------------------------

                    sb.AppendLine("FROM ")
                    ' Five parentheses are closed by the next five inner joins. The M_CODE join
                    ' stays outside them and applies to the whole nested result.
                    sb.AppendLine("((((( ")
                    sb.AppendLine("T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    ' A single T_SHINSEIINFO join without an alias. Every filter on T_SHINSEIINFO
                    ' below applies to this one record.
                    sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The batch is found through this record's SCHOOL_SERIAL_NUMBER. A student
                    ' with records in two batches appears only under the batch selected by the
                    ' WHERE clause.
                    sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The M_TDFK row is reached through the school's TDFK_ID, not through the
                    ' batch's TDFK_ID, so the education-board name and contact columns follow the
                    ' school master.
                    sb.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' All three of SETTISYA_ID, SETTISYA_KBN and TDFK_ID must match. A school with
                    ' no M_SCL_SETTISYA row removes its students from this report, even though no
                    ' M_SCL_SETTISYA column is selected here.
                    sb.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    '２０１５／３／２６　追加　ここから------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    ' M_CODE is matched only on CODE_VALUE = COURSE; the CATEGORY_CODE '0005'
                    ' condition is in the WHERE clause. Without it, every category sharing that
                    ' code value would repeat the row.
                    sb.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    '２０１５／３／２６　追加　ここまで------------------------------------
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    ' CREDIT_FLAG is filtered only when param1(6) is non-empty; an empty value
                    ' returns both flags. This branch reads index 6, so param1 must hold at least
                    ' seven elements here.
                    If Not (String.IsNullOrEmpty(param1(6).ToString)) Then
                        sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")
                    End If

                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        ' Single-batch narrowing by param1(4) when param2 is True, as in the other
                        ' hand-built branches.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "')")
                    End If
                    ' Fixed status codes select which application records this report lists.
                    ' REPORT_ID_06 uses the same shape with STATUS '3' in place of '2'.
                    sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2')")
                    sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    '２０１５／３／２６　追加　ここから------------------------------------
                    sb.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    '２０１５／３／２６　追加　ここまで------------------------------------
                    sb.AppendLine("ORDER BY ")
                    ' Sorted by batch serial and then certification ID, so each batch prints as
                    ' one contiguous block.
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' Lists students whose '01' application has STATUS '2' and SETVALUE '99', paired
                ' with a '04' record of STATUS '2' in the same batch. School, M_SCL_SETTISYA,
                ' M_TDFK and M_SETTEI text come along for the letter body. The income join is
                ' outer, so students without an income row remain unless strKey2 "1" filters them
                ' out.
                Case REPORT_ID_04
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    '２０１５／４／２０　追加　ここから------------------------------------
                    sb.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")                '認定番号
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")                      '認定日
                    sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")                          '学校名
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")                         '学生名
                    '２０１５／４／１３　修正　ここから------------------------------------
                    sb.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")                  '設置者名称
                    '２０１５／４／１３　修正　ここまで------------------------------------
                    sb.AppendLine("M_TDFK.TDFK_NAME, ")                              '都道府県
                    sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")                    '教委名称
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_TDFK.CHIJI, ")                                  '知事名
                    '２０１５／４／１３　追加　ここまで------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")                    '高校教官課担当者
                    '２０１５／４／７　修正　ここから------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")                        '電話番号
                    '２０１５／４／７　修正　ここから------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.REASON, ")                          '事由
                    ' The M_SETTEI columns are not tied to the student by any condition. Their
                    ' value comes from whichever M_SETTEI rows exist, as the comma join below
                    ' shows.
                    sb.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")                        '所掌
                    sb.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")                  '所轄局
                    sb.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")                  '所轄部門
                    sb.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")                 '郵便番号
                    sb.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")                       '所在地
                    sb.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")                      '電話番号
                    sb.AppendLine("M_SETTEI.APPEAL_KIKAN ")                          '異議申し立て期間
                    sb.AppendLine("FROM ")
                    ' Six opening parentheses: five are closed by the inner joins up to
                    ' M_SCL_SETTISYA, and the sixth encloses everything through the
                    ' T_JKSDAITYO_SYUNYU left join.
                    sb.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    '２０１５／４／２０　修正　ここから------------------------------------
                    sb.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine("INNER JOIN T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    sb.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    '２０１５／４／１３　修正　ここから------------------------------------
                    sb.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    ' The comma before MASTERDB.M_SETTEI is a cross join. Each student row is
                    ' combined with every M_SETTEI row, so two M_SETTEI rows would print each
                    ' student twice.
                    sb.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)), MASTERDB.M_SETTEI AS M_SETTEI ")
                    sb.AppendLine("INNER JOIN ")
                    ' T_SHINSEIINFO_2 is bound to the same certification and to the batch already
                    ' chosen through T_SHINSEIINFO, so both records must belong to one batch. The
                    ' WHERE clause restricts it to the '04' records.
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    sb.AppendLine("LEFT OUTER JOIN")
                    ' Left outer join: a student without an income row for the '04' record keeps a
                    ' row with SHINSEI_SHINAI_FLG NULL. The final ')' closes the sixth FROM
                    ' parenthesis.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    ' These two conditions on T_SHINSEIINFO_2 turn the inner join into "a '04'
                    ' record with STATUS '2' must exist in this batch". Without one, the student
                    ' is not listed.
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    ' Optional CREDIT_FLAG filter from param1(6); empty means both credit kinds
                    ' are included.
                    If Not (String.IsNullOrEmpty(param1(6).ToString)) Then
                        sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")
                    End If

                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' Worked example with the outer join: for a student with no income row the
                        ' flag is NULL. strKey2 "1" drops them, because NULL = '1' is not true,
                        ' while "0" keeps them, because the CASE turns NULL into '0'.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If

                    ' The conditions on the '01' record come last. The ')' after SETVALUE closes
                    ' the WHERE clause's outer parenthesis opened on its first line.
                    sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99')) ")
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' Same application, batch and income chain as REPORT_ID_021, but both records must
                ' have STATUS '2'. It adds a code name looked up from the '01' record's SETVALUE
                ' in category '0024'. Here the income-master join carries school type and course
                ' itself, so the WHERE clause has no OR group on M_SYOTOKU_GENDO.
                Case REPORT_ID_051
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sb.AppendLine("M_CODE.CODE_NAME, ")
                    '2015/5/25  修正-------------------------------------------------------------------------------------- ここから
                    sb.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    '2015/5/25-------------------------------------------------------------------------------------------- ここまで 
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここから
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        ' param1(5) "01" or empty reads the base BIKOU; any other value reads
                        ' T_SHINSEIINFO_1.BIKOU, matching the other per-student branches.
                        If (param1(5).ToString = "01") Then
                            sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")                  '備考
                        Else
                            sb.AppendLine("T_SHINSEIINFO_1.BIKOU, ")                   '備考
                        End If
                    Else
                        sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここまで
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    ' SETVALUE ends without a comma because the SHINSEI_SHINAI_FLG line supplies a
                    ' leading one.
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    sb.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    sb.AppendLine("FROM ")
                    ' Six parentheses: five are closed by the inner joins through T_STATE_MANAGE,
                    ' and the sixth by the end of the M_SYOTOKU_GENDO join. The M_CODE inner join
                    ' sits between them.
                    sb.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The income row must match the '04' record on both keys. Because this is an
                    ' inner join, students without one are dropped, so SHINSEI_SHINAI_FLG is NULL
                    ' only when the stored value itself is NULL.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　追加　ここまで----------------------------------------------------------
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　修正　ここから----------------------------------------------------------
                    sb.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    '２０１５／３／１４　修正　ここまで------------------------------------
                    '２０１５／４／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    ' M_CODE is keyed on the '01' record's SETVALUE. Only rows in CATEGORY_CODE
                    ' '0024' survive the WHERE clause, and a SETVALUE with no code in that
                    ' category drops the student.
                    sb.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    '２０１５／４／１４　追加　ここまで------------------------------------
                    sb.AppendLine("LEFT JOIN ")
                    ' Every match condition is in this ON clause, so an unmatched student keeps a
                    ' row with KASAN_KBN_NAME NULL instead of being filtered. The ')' after COURSE
                    ' closes the sixth FROM parenthesis.
                    sb.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    sb.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & param1(1).ToString() & "' ")
                    sb.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & param1(3).ToString() & "') ")
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("( ")
                    ' Batch filters from param1(0) to param1(3) and the year, identical to the
                    ' other per-student branches.
                    sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        ' param1(4) is read only when param2 is True.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    ' Both the '01' and the '04' record must have STATUS '2'; one record at STATUS
                    ' '1' removes the student from this report.
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    '２０１５／３／１４　修正　ここから----------------------------------------------------------
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '0' is fixed; REPORT_ID_052 is the '1' counterpart.
                    sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    '２０１５／３／１４　修正　ここまで------------------------------------
                    '２０１５／４／１４　修正　ここから--------------------------------------------------------
                    sb.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024')")
                    ' Month window on the '01' START_YM; for example, "2015-06-01" passes rows
                    ' from "2015-06-01" up to, but not including, "2015-07-01".
                    If Not String.IsNullOrEmpty(strKey) Then
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' "1" keeps flag '1' only; "0" keeps every row whose flag is not '1';
                        ' anything else leaves income unfiltered.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If
                    '２０１５／４／１４　修正　ここまで------------------------------------
                    sb.AppendLine(") ")
                    ' Sorted by batch serial and then certification ID.
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' Credit-based counterpart of REPORT_ID_051: the same joins and status '2'
                ' filters, CREDIT_FLAG fixed to '1', and ALL_UNITS added. There is no T_GROUP_INFO
                ' join here, so each student gives at most one row per matching income and code
                ' row.
                Case REPORT_ID_052
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sb.AppendLine("M_CODE.CODE_NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    '2015/5/25 修正---------------------------------------------------------------------------------------------ここから
                    sb.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sb.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    '2015/5/25------------------------------------------------------------------------------------------------ ここまで
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここから
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        ' Same BIKOU source rule: "01" or empty reads the base table, and any
                        ' other non-empty param1(5) reads the '01' application record.
                        If (param1(5).ToString = "01") Then
                            sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")                  '備考
                        Else
                            sb.AppendLine("T_SHINSEIINFO_1.BIKOU, ")                   '備考
                        End If
                    Else
                        sb.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    '2015/6/30 仕様表の移送の時、所見の参照テーブル変更   ---------------　ここまで
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    sb.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    sb.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    sb.AppendLine("FROM ")
                    ' Six parentheses, closed by the four inner joins through T_STATE_MANAGE, plus
                    ' M_SCHOOL and the M_SYOTOKU_GENDO join; M_CODE is joined inside the outermost
                    ' one.
                    sb.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' The inner join requires an income row tied to the '04' record's serial
                    ' number.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　追加　ここまで----------------------------------------------------------
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／３／１４　修正　ここから----------------------------------------------------------
                    sb.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    '２０１５／３／１４　修正　ここまで------------------------------------
                    '２０１５／４／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    ' M_CODE is keyed on SETVALUE, limited to category '0024' in the WHERE clause.
                    sb.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    '２０１５／４／１４　追加　ここまで------------------------------------
                    sb.AppendLine("LEFT JOIN ")
                    ' The school type and course of the batch are part of the ON clause, so
                    ' unmatched rows keep NULL master columns instead of being removed.
                    sb.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    sb.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & param1(1).ToString() & "' ")
                    sb.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & param1(3).ToString() & "') ")
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("( ")
                    ' The WHERE clause's outer '(' opens on the line above and closes just before
                    ' ORDER BY.
                    sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        ' param1(4) narrows the result to one batch only when param2 is True.
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    '２０１５／３／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '1' is fixed, so param1(6) is not read in this branch.
                    sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    '２０１５／３／１４　追加　ここまで------------------------------------
                    '２０１５／４／１４　修正　ここから--------------------------------------------------------
                    sb.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024') ")
                    ' Month window on the '01' START_YM when strKey is non-empty. CDate must be
                    ' able to parse strKey, or an exception reaches the caller.
                    If Not String.IsNullOrEmpty(strKey) Then
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        sb.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' strKey2 "1" keeps flag '1' only; "0" keeps every other flag value
                        ' including NULL.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If
                    ' Closes the WHERE clause's outer parenthesis; every optional condition above
                    ' must stay before this line.
                    sb.AppendLine(") ")
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' Same shape as REPORT_ID_03, but the '01' record must have STATUS '3', and the
                ' selected columns add the school's founder name, title and representative plus
                ' the TDFK name. strKey and strKey2 are not used.
                Case REPORT_ID_06
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")                '認定番号
                    sb.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")                      '認定日
                    sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")                          '学校名
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")                         '学生名
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")                  '設置者名称
                    sb.AppendLine("M_SCHOOL.YAKUSYOKU, ")                            '役職名
                    sb.AppendLine("M_SCHOOL.DAIHYOSYA, ")                            '代表性
                    '２０１５／４／１３　追加　ここまで------------------------------------
                    sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")                    '教委名称
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")             '利用者ID
                    '２０１５／４／２０　追加　ここから------------------------------------
                    sb.AppendLine("M_CODE.CODE_NAME, ")                              '課程名
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")            '開始年月
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")                    '高校教育課担当者
                    sb.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")                        '高校教育課電話番号
                    ' TDFK_NAME is the last column and has no trailing comma.
                    sb.AppendLine("M_TDFK.TDFK_NAME ")                               '都道府県
                    '２０１５／４／１３　追加　ここまで------------------------------------
                    sb.AppendLine("FROM ")
                    ' Five parentheses are closed by the following inner joins; M_CODE is joined
                    ' outside them.
                    sb.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／４／２０　修正　ここから------------------------------------
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    '２０１５／４／２０　修正　ここまで------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sb.AppendLine("INNER JOIN ")
                    ' Matched on all three keys. Schools without an M_SCL_SETTISYA row drop out,
                    ' and SETTISYA_NAME is then never NULL in this report.
                    sb.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    '２０１５／３／２６　追加　ここから------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    ' Course name lookup by CODE_VALUE; category '0005' is enforced in the WHERE
                    ' clause, so rows from other categories are never selected.
                    sb.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    '２０１５／３／２６　追加　ここまで------------------------------------
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "')")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    ' CREDIT_FLAG from param1(6) only when non-empty, so param1 must have an
                    ' element at index 6.
                    If Not (String.IsNullOrEmpty(param1(6).ToString)) Then
                        sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")
                    End If
                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "')")
                    End If
                    sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    ' STATUS '3' is the only filter that separates this report from REPORT_ID_03;
                    ' the other code filters are the same.
                    sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3')")
                    sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    '２０１５／３／２６　追加　ここから------------------------------------
                    sb.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    '２０１５／３／２６　追加　ここまで------------------------------------
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' Same shape as REPORT_ID_04, but both the '01' and the '04' records must have
                ' STATUS '3', and the selected columns add the school's title and representative.
                ' The M_SETTEI cross join and the outer income join behave as in REPORT_ID_04.
                Case REPORT_ID_07
                    sb.AppendLine("SELECT ")
                    sb.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    '２０１５／４／２０　追加　ここから------------------------------------
                    sb.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")                '認定番号
                    '２０１５／４／２０　追加　ここまで------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")                      '認定日
                    sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")                          '学校名
                    sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")                         '学生名
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")                  '設置者名称
                    sb.AppendLine("M_SCHOOL.YAKUSYOKU, ")                            '役職名
                    sb.AppendLine("M_SCHOOL.DAIHYOSYA, ")                            '代表性
                    '２０１５／４／１３　追加　ここまで-------------------------------------
                    sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")                    '教委名称
                    sb.AppendLine("M_TDFK.TDFK_NAME, ")                              '都道府県
                    '２０１５／４／１３　追加　ここから------------------------------------
                    sb.AppendLine("M_TDFK.CHIJI, ")                                  '知事名
                    '２０１５／４／１３　追加　ここまで------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")                    '高校教官課担当者
                    '２０１５／４／７　修正　ここから------------------------------------
                    sb.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")                        '電話番号
                    '２０１５／４／７　修正　ここから------------------------------------
                    sb.AppendLine("T_SHINSEIINFO.REASON, ")                          '事由
                    ' M_SETTEI columns come from the comma join below and are not tied to the
                    ' student.
                    sb.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")                        '所掌
                    sb.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")                  '所轄局
                    sb.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")                  '所轄部門
                    sb.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")                 '郵便番号
                    sb.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")                       '所在地
                    sb.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")                      '電話番号
                    sb.AppendLine("M_SETTEI.APPEAL_KIKAN ")                          '異議申し立て期間
                    sb.AppendLine("FROM ")
                    ' Six parentheses; the sixth closes after the outer income join, so the
                    ' M_SETTEI comma join and the T_SHINSEIINFO_2 join sit inside it.
                    sb.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID ) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／４／２０　修正　ここから------------------------------------
                    sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ) ")
                    '２０１５／４／２０　修正　ここから------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER ) ")
                    sb.AppendLine("INNER JOIN ")
                    sb.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID ) ")
                    sb.AppendLine("INNER JOIN ")
                    '２０１５／４／１３　修正　ここから------------------------------------
                    sb.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    ' The comma join gives each student row once per M_SETTEI row.
                    sb.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ) ,MASTERDB.M_SETTEI AS M_SETTEI ")
                    '２０１５／４／１３　修正　ここから------------------------------------
                    '２０１５／３／１４　追加　ここから----------------------------------------------------------
                    sb.AppendLine("INNER JOIN ")
                    ' The '04' record must belong to the same certification and to the batch
                    ' already reached through the '01' record.
                    sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    sb.AppendLine("LEFT OUTER JOIN")
                    ' Outer join: students with no income row keep NULL income columns and a NULL
                    ' flag.
                    sb.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    '２０１５／３／１４　追加　ここまで------------------------------------
                    sb.AppendLine("WHERE ")
                    sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    '２０１５／３／１４　追加　ここから-------------------------------------
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='3') ")
                    sb.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    '２０１５／３／１４　追加　ここまで------------------------------------
                    If Not (String.IsNullOrEmpty(param1(5).ToString)) Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    If Not (String.IsNullOrEmpty(param1(6).ToString)) Then
                        sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")
                    End If

                    '所見念書SQLが記録番号単位の所見更新を負荷軽減のため単一クエリ化して対応する為
                    '通常では呼ばれるこの単一取得SQLが呼ばれてしまう。
                    If param2 Then
                        sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '1:収入額を排除する 0:収入額を排除しない
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        ' strKey2 "1" drops students with no income row or a non-'1' flag; "0"
                        ' keeps them, because the CASE maps NULL and '' to '0'.
                        sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        'FLG NULL は 0:収入額を排除しないとする
                        '----2017/5/31今は全ての場合0で排除しない
                        sb.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")

                    End If

                    sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')  ")
                    sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                    ' Conditions on the '01' record; the closing ')' ends the WHERE clause's outer
                    ' parenthesis.
                    sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99') ) ")
                    sb.AppendLine("ORDER BY ")
                    sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' These IDs are built by helpers that receive only strKey and strKey2. The
                ' StringBuilder each helper returns replaces sb, whose text is returned below.
                Case REPORT_ID_45
                    sb = getPrintSQL_45_Kyotu(strKey, strKey2)
                Case REPORT_ID_46
                    sb = getPrintSQL_46_Kyotu(strKey, strKey2)
                Case REPORT_ID_47
                    sb = getPrintSQL_47_Kyotu(strKey, strKey2)
                Case REPORT_ID_09
                    ' These report classes receive param1 and param2 only; strKey and strKey2 are
                    ' not passed on.
                    sb = clsRpt090.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_10
                    sb = clsRpt100.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_12
                    sb = clsRpt120.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_13
                    sb = clsRpt130.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_18
                    sb = clsRpt180.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_20
                    sb = clsRpt200.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_24
                    sb = clsRpt240.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_28
                    sb = clsRpt280.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_39
                    sb = clsRpt390.getPrintSQL(param1, param2)
                Case REPORT_ID_41
                    sb = clsRpt410.getPrintSQL(param1, param2)
                Case REPORT_ID_44
                    sb = clsRpt440.getPrintSQL(param1, param2)
                Case REPORT_ID_48
                    sb = clsRpt480.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_49
                    ' This is the only delegated builder that receives all four inputs: param1,
                    ' param2, strKey and strKey2.
                    sb = clsRpt490.getPrintSQL(param1, param2, strKey, strKey2)
                Case REPORT_ID_50
                    sb = clsRpt500.getPrintSQL(param1, param2)
                Case REPORT_ID_51
                    sb = clsRpt510.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_52
                    sb = clsRpt520.getPrintSQL(param1, param2)
                Case REPORT_ID_53
                    ' Last case. Any ID not listed in the Select Case leaves sb as the empty
                    ' builder created at the start.
                    sb = clsRpt530.getPrintSQL_Kyotu(param1, param2)
            End Select

            'SQL文の返却
            Return sb.ToString()

        Catch ex As Exception
            ' Every exception, for example InvalidCastException from CDate on an unparsable
            ' strKey, is passed on to the caller, and no SQL text is returned.
            Throw ex
        Finally
            ' Runs on both the normal and the exception path, so the end trace is always written
            ' after the start trace.
            clsLogCommon.WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Kenritu：終了")
        End Try

    End Function

End Class
