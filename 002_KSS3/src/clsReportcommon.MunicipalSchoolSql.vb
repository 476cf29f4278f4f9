Option Strict Off
Option Explicit On

Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf
Imports KSS3.clsDefine

Partial Public Class clsReportcommon

#Region "クエリー関連"
    ''' <summary>
    ''' 印刷クエリー作成処理（順序設定用）
    ''' </summary>
    ''' <param name="strREPORT_ID">帳票ID</param>
    ''' <param name="strKey">検索キー</param>
    ''' <param name="strKey2">検索キー</param>
    ''' <returns>クエリー文字列</returns>
    ''' <remarks>印刷クエリー作成処理</remarks>
    Public Shared Function getPrintSQL_Itiritu(ByVal strREPORT_ID As String, Optional strKey As String = "", Optional strKey2 As String = "") As String

        ' The method runs nothing: each branch appends to, or replaces, one StringBuilder, and its
        ' text is returned for the caller to execute. A suffix that matches no Case returns an
        ' empty string. Building can throw, for example when a param1 element read by ToString is
        ' Nothing or when strKey cannot be read by CDate. Any such exception is rethrown to the
        ' caller only after the Finally block has written the closing trace entry.
        Try
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Itiritu：開始", Nothing)

            ' Branches that delegate assign the StringBuilder returned by another builder to this
            ' variable. That discards this empty instance, so the final ToString returns whatever
            ' the delegated builder holds.
            Dim sbSQL As New System.Text.StringBuilder

            'R01-(0060.90)対応　↓
            Select Case Right(strREPORT_ID, 3)
                ' Only the last three characters of strREPORT_ID (Right) are compared with the
                ' REPORT_ID_ constants, and the first Case listing an equal value wins. If two
                ' constants listed in different Case lines had the same value, only the earlier
                ' Case would run. This Case reads a single school joined to M_TDFK, using the name
                ' and code currently held in the shared fields of frmCMFO010001, so that form must
                ' have set them before this call.
                Case REPORT_ID_011, REPORT_ID_013, REPORT_ID_151, REPORT_ID_21, REPORT_ID_251, REPORT_ID_252
                    'R1-0030,0130,1510,1530,2510,2520

                    sbSQL.AppendLine("SELECT * ")
                    ' M_SCHOOL and M_TDFK are named here without the MASTERDB prefix that every
                    ' other branch uses, so the connection running this text must reach them
                    ' unqualified.
                    sbSQL.AppendLine("FROM M_SCHOOL ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID ")
                    sbSQL.AppendLine("WHERE ")
                    ' The two values are wrapped in double quotes, while every other branch uses
                    ' single quotes. Both conditions are ANDed, so a school row is returned only
                    ' when its name and its ID both equal the form's values exactly.
                    sbSQL.AppendLine("(SCHOOL_NAME =""" & frmCMFO010001.strScoolName & """) AND (SCHOOL_ID =""" & frmCMFO010001.strSchoolCode & """)")

                ' This Case is deliberately empty. These three suffixes stop the search here and
                ' return an empty string instead of reaching a later Case, so callers must cope
                ' with an empty result for them.
                Case REPORT_ID_012, REPORT_ID_014, REPORT_ID_152

                ' For each certification in T_JKSDAITYO_BASE with CREDIT_FLAG '0', this branch
                ' needs two application rows under the chosen T_STATE_MANAGE row, both with STATUS
                ' '1': one with APPLY_KUBUN '01' and one with '04'. It returns one row for every
                ' such pair, with its income row and the optional M_SYOTOKU_GENDO name.
                Case REPORT_ID_021 'R2-0010
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.FEES, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
                    ' KASAN_KBN_NAME comes from the outer-joined M_SYOTOKU_GENDO. It is NULL when
                    ' the income row's KASAN_KBN has no entry for the fixed TARGET_YEAR literal
                    ' used in the join.
                    sbSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    ' SETVALUE2, like the T_SHINSEIINFO_1.BIKOU alternative below, is read from
                    ' the APPLY_KUBUN '01' application row (alias _1), not from the '04' row.
                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ") 'R1-0011課税状況（所得係数）

                    'KSS2_307（TO SPEC_4.2 FIX　BUG_355) start　2017.01.11
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        'KSS2_307（TO SPEC_4.2 FIX　BUG_355) end　2017.01.11
                        If param1(5).ToString = "01" Then
                            ' param1(5) decides where BIKOU is read from, and the same value later
                            ' filters SYORI_KBN. An empty value or "01" reads
                            ' T_JKSDAITYO_BASE.BIKOU; any other value reads T_SHINSEIINFO_1.BIKOU.
                            ' For example, "02" takes the application row's BIKOU and also adds
                            ' SYORI_KBN='02'. None of the three alternatives ends with a comma,
                            ' because the next appended column starts with one.
                            sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU ") '授業料・入学金・後援会費等（20170117見直し）
                        Else
                            sbSQL.AppendLine("T_SHINSEIINFO_1.BIKOU ") '授業料・入学金・後援会費等（20170117見直し
                        End If
                        'KSS2_307（TO SPEC_4.2 FIX　BUG_355) start　2017.01.11
                    Else
                        ' ToString is called on param1(5) before the emptiness test. An element
                        ' that is Nothing therefore throws instead of reaching this branch; only
                        ' an empty string arrives here.
                        sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU ") '授業料・入学金・後援会費等（20170117見直し）
                    End If
                    'KSS2_307（TO SPEC_4.2 FIX　BUG_355) end　2017.01.11

                    sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    ' Five opening parentheses are used, one closed by each of the five INNER JOIN
                    ' ON clauses that follow. The M_SYOTOKU_GENDO outer join stands outside them.
                    ' Adding another inner join to this chain means adding one more parenthesis
                    ' here.
                    sbSQL.AppendLine("FROM ")
                    sbSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' T_SHINSEIINFO is joined twice, as _1 and _2, and the WHERE later fixes _1 to
                    ' APPLY_KUBUN '01' and _2 to '04'. A certification that has only one of the
                    ' two kinds returns nothing. One that has two rows of a kind is returned once
                    ' for every combination.
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' The income row is tied to the '04' application through both CERTIFICATION_ID
                    ' and SERIAL_NUMBER. Income is therefore taken from that application and never
                    ' from the '01' one.
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' M_SCHOOL is matched on SCHOOL_ID, SCHOOL_SYU and COURSE together. No column
                    ' is selected from it, so it only removes certifications whose school triple
                    ' has no master row.
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' Both application rows must point through SCHOOL_SERIAL_NUMBER at the same
                    ' T_STATE_MANAGE row. The WHERE then chooses that row by TDFK_ID, SCHOOL_SYU,
                    ' SCHOOL_ID, COURSE and TARGET_YEAR.
                    sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    ' The ON clause of this outer join holds only KASAN_KBN and the TARGET_YEAR
                    ' literal. SCHOOL_SYU and COURSE are tested in the WHERE instead, which is
                    ' what makes the OR group below drop rows rather than just leave the GENDO
                    ' columns empty.
                    sbSQL.AppendLine("LEFT OUTER JOIN ")
                    'R2-0110 add START 2018/05/26
                    '↓(修正箇所 A-24 2018/09/14)
                    sbSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    'R2-0110 add END 2018/05/26
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("( ")
                    ' param1(0) to param1(3) supply, in order, TDFK_ID, SCHOOL_SYU, SCHOOL_ID and
                    ' COURSE, each inside a quoted literal. Indexes 1 and 3 are used again further
                    ' down against M_SYOTOKU_GENDO, so one school type and course drive both
                    ' filters.
                    sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    ' clsDefine._intShoriNendo is read at the moment of the call and placed in
                    ' quotes. Changing that shared field between calls changes which state rows
                    ' are found.
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        ' SYORI_KBN is filtered only when param1(5) is non-empty. With an empty
                        ' value, rows of every SYORI_KBN under the state row are returned.
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        ' When param2 is True, the result is narrowed to the single T_STATE_MANAGE
                        ' SERIAL_NUMBER given in param1(4). When it is False, param1(4) is never
                        ' read.
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '0' is what separates this branch from the REPORT_ID_022 branch,
                    ' which builds the same application and state filters with CREDIT_FLAG '1'.
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    '(① 家計支持者の見直しをお願い致します。20170117)
                    '↓(修正箇所 A-24 2018/09/14)
                    sbSQL.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    ' The group opened on the previous line accepts a row in three ways. First,
                    ' flag '1' with NULL SCHOOL_SYU and COURSE on the GENDO side. Second, flag ''
                    ' or NULL with the same NULL test. Third, a GENDO row whose SCHOOL_SYU equals
                    ' param1(1) and whose COURSE equals param1(3); AND binds tighter than OR, so
                    ' both must hold. A row with flag '0' and no GENDO match meets none of the
                    ' three and is dropped.
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    ' '' and NULL are tested separately because a comparison with NULL is never
                    ' true, so a NULL flag would otherwise fail the '' test.
                    sbSQL.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    ' A joined GENDO row for another school type or course fails all three
                    ' alternatives. When several M_SYOTOKU_GENDO rows share one KASAN_KBN_CODE,
                    ' only the combination with the requested SCHOOL_SYU and COURSE survives.
                    sbSQL.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")

                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        ' strKey2 works as a switch with three outcomes. "1" keeps rows whose flag
                        ' is '1'. "0" keeps all other rows. An empty string or any other value
                        ' adds no condition. This line only runs for "1", so the concatenated
                        ' value is always '1'.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        ' The CASE keeps '1' as it is and turns every other value, including ''
                        ' and NULL, into '0'. Comparing the result with '0' therefore keeps NULL
                        ' flags, which a plain "<> '1'" test would drop because comparisons with
                        ' NULL are not true.
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    'R2-0255社判子廃止に伴う修正 　START 2018/10/08
                    If Not String.IsNullOrEmpty(strKey) Then
                        ' When strKey is given, START_YM on the '01' application row must fall in
                        ' a half-open window one month long. The lower bound is strKey exactly as
                        ' passed; the upper bound is CDate(strKey) plus one month. A key on the
                        ' first of a month selects that calendar month, while a key on the 15th
                        ' runs up to the 15th of the next month.
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        ' CDate parses using the current culture and throws on text it cannot
                        ' read; that exception reaches the caller through the rethrow. Only the
                        ' upper bound is rewritten as yyyy-MM-dd. AddMonths clamps to the end of
                        ' the month, so a key on the 31st before a 30-day month gets the 30th as
                        ' its upper bound.
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/08
                    sbSQL.AppendLine(") ")
                    ' Rows are sorted by the T_STATE_MANAGE serial and then by certification. The
                    ' trailing semicolon belongs to the returned text.
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' This branch uses the same two-application, income and state filters as the
                ' previous one, but with CREDIT_FLAG '1'. It adds unit data from T_GROUP_INFO and
                ' M_GENDO. The T_GROUP_INFO join is a LEFT JOIN with no grouping, so a
                ' certification gives one row per group row, or one row with NULL group columns
                ' when it has none.
                Case REPORT_ID_022 'R2-0020
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
                    ' The REGISTER_KIKAN through REDUCE_MONTH columns come from the outer-joined
                    ' T_GROUP_INFO and are NULL for certifications without group rows.
                    sbSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
                    sbSQL.AppendLine("T_GROUP_INFO.UNITS, ")
                    sbSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS, ")
                    sbSQL.AppendLine("T_GROUP_INFO.FEES, ")
                    sbSQL.AppendLine("T_GROUP_INFO.REDUCE_MONTH, ")
                    sbSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString = "01" Then
                            ' Here each BIKOU alternative ends with a comma, because SETVALUE2
                            ' follows it. The comma rule in this branch is the opposite of the one
                            ' in the previous branch.
                            sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")   '授業料・入学金・後援会費等
                        Else
                            sbSQL.AppendLine("T_SHINSEIINFO_1.BIKOU, ")    '授業料・入学金・後援会費等
                        End If

                    Else
                        sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")

                    End If

                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ") 'R1-0011課税状況（所得係数）
                    ' UNIT_GENDO comes from the outer-joined M_GENDO, so it is NULL when no
                    ' M_GENDO row matches the certification's SCHOOL_SYU and COURSE.
                    sbSQL.AppendLine("M_GENDO.UNIT_GENDO ")
                    sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    sbSQL.AppendLine("FROM ")
                    ' Seven opening parentheses are used. Five are closed by the inner joins, the
                    ' sixth by the M_SYOTOKU_GENDO ON clause and the seventh by the M_GENDO ON
                    ' clause. T_GROUP_INFO is joined outside all of them.
                    sbSQL.AppendLine("(((((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                    sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                    sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    sbSQL.AppendLine("AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("LEFT OUTER JOIN ")
                    'R2-0110 add START 2018/05/26
                    sbSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")
                    'R2-0110 add END 2018/05/26
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    ' Unlike the REPORT_ID_021 branch, SCHOOL_SYU and COURSE are part of this ON
                    ' clause, so a GENDO row for another school type or course is never joined.
                    ' Its columns stay NULL and the row itself is kept. In the WHERE group below,
                    ' any joined GENDO row passes by the third alternative, while unjoined rows
                    ' pass only with flag '1', '' or NULL.
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")
                    sbSQL.AppendLine("LEFT OUTER JOIN ")
                    ' M_GENDO is matched on SCHOOL_SYU and COURSE only. If several M_GENDO rows
                    ' exist for the same pair, each result row is repeated once per match.
                    sbSQL.AppendLine("MASTERDB.M_GENDO AS M_GENDO ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
                    sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
                    sbSQL.AppendLine("LEFT JOIN ")
                    ' The join is on CERTIFICATION_ID alone, so every group row of a certification
                    ' creates its own result row.
                    sbSQL.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    ' The WHERE opens three parentheses on the previous line. The outermost is
                    ' closed only by the ") " after the optional strKey filters, so every optional
                    ' condition stays inside it.
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ") '2016.12.15修正
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ") '2016.12.15修正
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '1' is the only WHERE condition that differs from the
                    ' REPORT_ID_021 branch.
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    '(① 家計支持者の見直しをお願い致します。20170117)
                    '↓(修正箇所 A-24 2018/09/14)
                    sbSQL.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    ' This is the same OR group as in the REPORT_ID_021 branch. Because the school
                    ' type and course are already tested in the ON clause, the NULL tests here can
                    ' only mean that no GENDO row was joined.
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sbSQL.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    sbSQL.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & param1(3).ToString() & "')) ")

                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        ' This is the same CASE switch as in the previous branch, so strKey2 "0"
                        ' keeps NULL and '' flags as well.
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    'R2-0255社判子廃止に伴う修正 　START 2018/10/08
                    If Not String.IsNullOrEmpty(strKey) Then
                        ' This is the same one-month START_YM window on the '01' row; the text is
                        ' equally valid if the whole block is absent because strKey is empty.
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/08

                    sbSQL.AppendLine(") ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    ' GROUP_ID is the last sort key, so the T_GROUP_INFO rows of one certification
                    ' come out next to each other in GROUP_ID order.
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID; ")


                ' This branch needs a single application row per certification (no alias) with
                ' APPLY_KUBUN '01', STATUS '2' and SETVALUE '2', plus names from the school,
                ' M_TDFK, M_SCL_SETTISYA and M_CODE. It joins no income row and does not use
                ' strKey or strKey2.
                Case REPORT_ID_03 'R3
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                    sbSQL.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    sbSQL.AppendLine("M_SCHOOL.SCHOOL_SYU, ")
                    sbSQL.AppendLine("M_SCHOOL.COURSE, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("M_CODE.CODE_NAME, ")
                    sbSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                    ' START_YM is returned under the name START_DT in this branch, so code reading
                    ' the result must use that name.
                    sbSQL.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")
                    'R2-0110 change start 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                    'R2-0110 change end 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO ")
                    sbSQL.AppendLine("FROM ")
                    ' Five opening parentheses are closed by the first five inner joins. The
                    ' M_CODE join stands outside them.
                    sbSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    '↓(修正箇所 A-5 2018/08/03)
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' M_SCL_SETTISYA must match M_SCHOOL on SETTISYA_ID, SETTISYA_KBN and TDFK_ID.
                    ' The join is inner, so a school without such a row drops its certifications.
                    sbSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    '1059 以下修正
                    sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    ' M_CODE is joined on COURSE alone. The CATEGORY_CODE '0005' test below limits
                    ' it to one code category; without that test, a COURSE value present in
                    ' several categories would repeat each row.
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "')")
                    ' These WHERE fragments have no trailing space. Only the line break added by
                    ' AppendLine separates them from the following "AND", so switching to Append
                    ' would run the tokens together.
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '------------------------------------------
                    '-------単位制履修減免一部納付の時----20131218---
                    If (Not String.IsNullOrEmpty(param1(6).ToString())) Then

                        ' When param1(6) is non-empty, CREDIT_FLAG is limited to that value; when
                        ' it is empty, both kinds are returned. Because param1(6).ToString() is
                        ' always evaluated here, param1 must have at least seven elements for this
                        ' branch and for REPORT_ID_04, _06 and _07.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")

                    End If
                    '-----------------------------------------

                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "')")
                    End If
                    '修正対応No.108 end 2017.02.25
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2')")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    ' The final ")" closes the group opened at the start of the WHERE, so every
                    ' AND term above it applies.
                    sbSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")
                ' This branch needs the '01' application row to have STATUS '2' and SETVALUE '99',
                ' and a '04' row with STATUS '2' under the same state row. It adds M_TDFK and
                ' M_SETTEI columns. Income is outer-joined, so only the strKey2 switch can remove
                ' certifications that have no income row. strKey is not used.
                Case REPORT_ID_04 'R4
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")
                    sbSQL.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("M_TDFK.TDFK_NAME, ")
                    sbSQL.AppendLine("M_TDFK.CHIJI, ")
                    sbSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    'R2-0110 change start 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                    'R2-0110 change end 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
                    'R2-0255社判子廃止に伴う修正 　START 2018/10/07
                    sbSQL.AppendLine("T_SHINSEIINFO.REASON, ")
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/07
                    sbSQL.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
                    ' The M_SETTEI columns come from the table added after the comma in the FROM
                    ' clause, which has no join condition.
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
                    sbSQL.AppendLine("M_SETTEI.APPEAL_KIKAN ")
                    sbSQL.AppendLine("FROM ")
                    ' Five opening parentheses are used. The last is closed only after the income
                    ' join, so M_SETTEI, the second application join and the income join all sit
                    ' inside the outermost one.
                    sbSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' Here M_SCHOOL is matched on SCHOOL_ID only, not on the three keys used
                    ' elsewhere. A SCHOOL_ID with several M_SCHOOL rows therefore gives one result
                    ' row per match.
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                    '↓(修正箇所 A-5 2018/08/03)
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' M_SETTEI follows a comma and has no join condition, so every M_SETTEI row is
                    ' combined with every row built so far. More than one M_SETTEI row multiplies
                    ' the output.
                    sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER), MASTERDB.M_SETTEI AS M_SETTEI ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' The second alias must belong to the same certification and the same
                    ' T_STATE_MANAGE serial as the main application row. Its STATUS and
                    ' APPLY_KUBUN are checked in the WHERE.
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    'R2-0110 change start 2018/05/26
                    sbSQL.AppendLine("LEFT OUTER JOIN")
                    'R2-0110 change start 2018/05/26
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    ' The '04' row conditions appear before the optional filters; since they are
                    ' all ANDed, their order does not change which rows are returned.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '------------------------------------------
                    '-------単位制履修減免一部納付の時----20131218---
                    If (Not String.IsNullOrEmpty(param1(6).ToString())) Then
                        ' This is the same optional CREDIT_FLAG filter from param1(6) as in the
                        ' REPORT_ID_03 branch.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")

                    End If
                    '-----------------------------------------

                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25
                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        ' strKey2 is the only caller-supplied filter this branch accepts besides
                        ' param1, and it works the same way as in the earlier branches.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                    ' SETVALUE '99' is what separates this branch from REPORT_ID_03, which asks
                    ' for SETVALUE '2' with the same APPLY_KUBUN and STATUS. The final ")" closes
                    ' the WHERE group.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99')) ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' This branch needs both application rows to have STATUS '2' and the base row to
                ' have CREDIT_FLAG '0'. The '01' row's SETVALUE is turned into a name through
                ' M_CODE with CATEGORY_CODE '0024'. The REPORT_ID_052 branch builds the same text
                ' with CREDIT_FLAG '1' and adds ALL_UNITS.
                Case REPORT_ID_051 'R5-0010
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    sbSQL.AppendLine("M_CODE.CODE_NAME, ")
                    sbSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")

                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString = "01" Then
                            ' BIKOU is chosen from param1(5) as in the earlier branches; here it
                            ' carries a trailing comma because SETVALUE2 follows.
                            sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")   '授業料・入学金・後援会費等
                        Else
                            sbSQL.AppendLine("T_SHINSEIINFO_1.BIKOU, ")    '授業料・入学金・後援会費等
                        End If

                    Else
                        sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")

                    End If

                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ") 'R1-0011課税状況（所得係数）
                    ' SETVALUE is returned raw, alongside its M_CODE.CODE_NAME translation.
                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    sbSQL.AppendLine("FROM ")
                    ' Six opening parentheses are used. Five are closed by the first five inner
                    ' joins; the sixth is closed at the end of the M_SYOTOKU_GENDO ON clause,
                    ' after the M_CODE join.
                    sbSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    ' The join is on the '01' row's SETVALUE and is inner. A SETVALUE with no code
                    ' in category '0024' drops the certification once the CATEGORY_CODE test below
                    ' applies.
                    sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    sbSQL.AppendLine("LEFT JOIN ")
                    'R2-0110 add START 2018/05/26
                    '↓(修正箇所 A-24 2018/09/14)
                    sbSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    'R2-0110 add END 2018/05/268
                    sbSQL.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & param1(1).ToString() & "' ")
                    ' The school type and course are in the ON clause, and this WHERE has no OR
                    ' group on the flag. A row with no GENDO match is therefore kept, with NULL
                    ' KASAN_KBN_NAME, whatever its flag is.
                    sbSQL.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("( ")
                    ' The "( " on the previous line opens a group that closes only at the ") "
                    ' before ORDER BY, so the optional strKey and strKey2 filters fall inside it.
                    sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25

                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '0' is the only WHERE difference from the REPORT_ID_052 branch.
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    ' This test keeps only the M_CODE rows of category '0024', so each SETVALUE
                    ' yields at most one name as long as CODE_VALUE is unique within that
                    ' category.
                    sbSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024') ")
                    '20170215　条件修正　②　計算基準日付帯（変更なし～)削除
                    ''(② 計算基準日付帯（変更なし～)以降で）中止になったものを条件にいれていただけますか?

                    'R2-0255社判子廃止に伴う修正 　START 2018/10/08
                    If Not String.IsNullOrEmpty(strKey) Then
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        ' The window bounds work as in the REPORT_ID_021 branch. For example, a
                        ' key on the 31st of a month before a 30-day month gets the 30th as its
                        ' upper bound.
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/08
                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        ' Here the strKey2 switch comes after the date window; since every term is
                        ' ANDed, the order does not affect the result.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    sbSQL.AppendLine(") ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' This builds the same query shape as REPORT_ID_051, with ALL_UNITS added to the
                ' columns and CREDIT_FLAG '1' in the WHERE.
                Case REPORT_ID_052 'R5-0020
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    sbSQL.AppendLine("M_CODE.CODE_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    ' ALL_UNITS is the only selected column that the REPORT_ID_051 branch lacks.
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    sbSQL.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")

                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString = "01" Then
                            sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")   '授業料・入学金・後援会費等
                        Else
                            sbSQL.AppendLine("T_SHINSEIINFO_1.BIKOU, ")    '授業料・入学金・後援会費等
                        End If

                    Else
                        sbSQL.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")

                    End If

                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ") 'R1-0011課税状況（所得係数）
                    sbSQL.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    sbSQL.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    sbSQL.AppendLine("FROM ")
                    ' Six opening parentheses are used, closed the same way as in the
                    ' REPORT_ID_051 branch.
                    sbSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    sbSQL.AppendLine("LEFT JOIN ")
                    'R2-0110 add START 2018/05/26
                    '↓(修正箇所 A-24 2018/09/14)
                    sbSQL.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ")
                    'R2-0110 add END 2018/05/26
                    sbSQL.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & param1(1).ToString() & "' ")
                    ' As in the REPORT_ID_051 branch, GENDO rows for another school type or course
                    ' are not joined, and rows without a match are kept with NULL names.
                    sbSQL.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("( ")
                    sbSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25

                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '1' restricts the result to the certifications that the
                    ' REPORT_ID_051 branch leaves out.
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    sbSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024') ")
                    '20170215　条件修正　②　計算基準日付帯（変更なし～)削除
                    '(② 計算基準日付帯（変更なし～)以降で）中止になったものを条件にいれていただけますか?
                    'R2-0255社判子廃止に伴う修正 　START 2018/10/08
                    If Not String.IsNullOrEmpty(strKey) Then
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & strKey & "') ")
                        ' The upper bound of the START_YM window is again CDate(strKey) plus one
                        ' month, written as yyyy-MM-dd.
                        sbSQL.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/08

                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    sbSQL.AppendLine(") ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' This is the same query shape as the REPORT_ID_03 branch, but the application row
                ' must have STATUS '3'. It also selects DAIHYO_YAKU and DAIHYO_NAME from
                ' M_SCL_SETTISYA. strKey and strKey2 are not used.
                Case REPORT_ID_06 'R6
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                    sbSQL.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    '1059 変更後
                    sbSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                    ' Both DAIHYO columns come from the inner-joined M_SCL_SETTISYA, matched on
                    ' the same three keys as in the REPORT_ID_03 branch.
                    sbSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                    '1059 以下変更
                    sbSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("M_CODE.CODE_NAME, ")
                    sbSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                    ' As in the REPORT_ID_03 branch, START_YM is returned under the name START_DT.
                    sbSQL.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")
                    'R2-0110 change start 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                    'R2-0110 change end 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO ")
                    sbSQL.AppendLine("FROM ")
                    ' Five opening parentheses for the first five inner joins, with M_CODE
                    ' outside, as in the REPORT_ID_03 branch.
                    sbSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    '↓(修正箇所 A-5 2018/08/03)
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    '1059 以下修正
                    sbSQL.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    ' The WHERE fragments that follow also rely on AppendLine's line break instead
                    ' of a trailing space.
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "')")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '------------------------------------------
                    '-------単位制履修減免一部納付の時----20131218---
                    If (Not String.IsNullOrEmpty(param1(6).ToString())) Then

                        ' This is the same optional CREDIT_FLAG filter from param1(6); it needs
                        ' param1 to have at least seven elements.
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")

                    End If
                    '-----------------------------------------

                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "')")
                    End If
                    '修正対応No.108 end 2017.02.25
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    ' STATUS '3' is the only condition that separates this branch from
                    ' REPORT_ID_03.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3')")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    sbSQL.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
                ' This is the same shape as the REPORT_ID_04 branch, but both application rows
                ' need STATUS '3', and M_SCL_SETTISYA is joined to supply the DAIHYO columns.
                ' Income is again outer-joined, and strKey is not used.
                Case REPORT_ID_07 'R7
                    sbSQL.AppendLine("SELECT ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")
                    sbSQL.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    sbSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    '1059 変更後
                    sbSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                    sbSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                    sbSQL.AppendLine("M_TDFK.TDFK_NAME, ")
                    sbSQL.AppendLine("M_TDFK.CHIJI, ")
                    sbSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    'R2-0110 change start 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                    'R2-0110 change end 2018/05/27
                    sbSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
                    'R2-0255社判子廃止に伴う修正 　START 2018/10/07
                    sbSQL.AppendLine("T_SHINSEIINFO.REASON, ")
                    'R2-0255社判子廃止に伴う修正 　END 2018/10/07
                    sbSQL.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
                    sbSQL.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
                    sbSQL.AppendLine("M_SETTEI.APPEAL_KIKAN ")
                    sbSQL.AppendLine("FROM ")
                    ' Six opening parentheses are used. The fifth closes just before the comma
                    ' that adds M_SETTEI, and the sixth closes after the income join.
                    sbSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    ' There is no trailing space here or on the T_STATE_MANAGE line; the line
                    ' break added by AppendLine keeps the next "INNER JOIN" apart.
                    sbSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID))")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER)")
                    '↓(修正箇所 A-5 2018/08/03)
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    sbSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    ' As in REPORT_ID_04, M_SETTEI is added after a comma with no join condition,
                    ' so each M_SETTEI row is paired with every row built so far.
                    sbSQL.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)), MASTERDB.M_SETTEI AS M_SETTEI")
                    sbSQL.AppendLine("INNER JOIN ")
                    sbSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    'R2-0110 change start 2018/05/26
                    sbSQL.AppendLine("LEFT OUTER JOIN")
                    'R2-0110 change end 2018/05/26
                    sbSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    sbSQL.AppendLine("WHERE ")
                    '(C-6 2013/12/11 修正)  cnt 2014/07/14
                    sbSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString() & "') ")
                    sbSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    ' The '04' row must have STATUS '3' here, while REPORT_ID_04 requires '2'.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='3') ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    '-------B-5対応------20130417-------------
                    If (Not String.IsNullOrEmpty(param1(5).ToString())) Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString() & "') ")
                    End If
                    '------------------------------------------
                    '-------単位制履修減免一部納付の時----20131218---
                    If (Not String.IsNullOrEmpty(param1(6).ToString())) Then
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString() & "') ")

                    End If
                    '-----------------------------------------

                    '修正対応No.108 start 2017.02.25
                    If param2 = True Then
                        sbSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString() & "') ")
                    End If
                    '修正対応No.108 end 2017.02.25

                    'R2-0110 ADD START 2018/10/10
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {start} 2018/10/09
                    If Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("1") Then
                        sbSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) AndAlso strKey2.Equals("0") Then
                        sbSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ") 'ADD 2018/10/16
                    End If
                    '機能３　画面追加仕様_チェックボックスの効き方修正 {end} 2018/10/09
                    'R2-0110 ADD END 2018/10/10

                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')  ")
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                    ' The ")" right after the SETVALUE test closes the WHERE group; SETVALUE '99'
                    ' with STATUS '3' is what this branch selects.
                    sbSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99') )")
                    sbSQL.AppendLine("ORDER BY ")
                    sbSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    sbSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID;")
                Case REPORT_ID_45 'R45
                    ' The three builders for suffixes 45, 46 and 47 receive only strKey and
                    ' strKey2. The StringBuilder each returns replaces sbSQL.
                    sbSQL = getPrintSQL_45_Kyotu(strKey, strKey2)
                Case REPORT_ID_46
                    'R46
                    sbSQL = getPrintSQL_46_Kyotu(strKey, strKey2)
                Case REPORT_ID_47
                    'R47
                    sbSQL = getPrintSQL_47_Kyotu(strKey, strKey2)
                ' From here on, each suffix is passed to a per-report class. Except for
                ' REPORT_ID_49, only param1 and param2 are passed, so strKey and strKey2 have no
                ' effect for these reports.
                Case REPORT_ID_09
                    'R091
                    sbSQL = clsRpt090.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_10 'R101
                    sbSQL = clsRpt100.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_12 'R121
                    sbSQL = clsRpt120.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_13 'R131
                    sbSQL = clsRpt130.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_18 'R181
                    sbSQL = clsRpt180.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_20 'R201
                    sbSQL = clsRpt200.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_24 'R241
                    sbSQL = clsRpt240.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_28 'R281
                    sbSQL = clsRpt280.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_39 'R39
                    ' These three cases call getPrintSQL rather than getPrintSQL_Kyotu, but the
                    ' result is used the same way: it replaces sbSQL.
                    sbSQL = clsRpt390.getPrintSQL(param1, param2)
                Case REPORT_ID_41 'R41
                    sbSQL = clsRpt410.getPrintSQL(param1, param2)
                Case REPORT_ID_44 'R44
                    sbSQL = clsRpt440.getPrintSQL(param1, param2)
                Case REPORT_ID_48
                    'R48
                    sbSQL = clsRpt480.getPrintSQL_Kyotu(param1, param2)
                ' REPORT_ID_49 is the only delegated case that receives all four inputs: param1,
                ' param2, strKey and strKey2.
                Case REPORT_ID_49
                    'R49
                    sbSQL = clsRpt490.getPrintSQL(param1, param2, strKey, strKey2)
                Case REPORT_ID_50
                    'R50
                    sbSQL = clsRpt500.getPrintSQL(param1, param2)
                Case REPORT_ID_51 'Rpt510
                    sbSQL = clsRpt510.getPrintSQL_Kyotu(param1, param2)
                Case REPORT_ID_52 'Rpt520
                    sbSQL = clsRpt520.getPrintSQL(param1, param2)
                Case REPORT_ID_53 'Rpt530
                    ' This is the last Case. There is no Case Else, so any other suffix leaves
                    ' sbSQL empty.
                    sbSQL = clsRpt530.getPrintSQL_Kyotu(param1, param2)
            End Select
            'R01-(0060.90)対応　↑

            Return sbSQL.ToString

        Catch ex As Exception
            ' The exception is rethrown unchanged to the caller. The Finally block below still
            ' runs first, so the end trace entry is written on both normal and failing exits.
            Throw ex

        Finally
            'ログ出力
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Itiritu：終了", Nothing)
        End Try

    End Function


#End Region

End Class
