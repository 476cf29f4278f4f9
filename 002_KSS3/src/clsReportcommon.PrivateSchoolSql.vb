Imports KSS3.clsLogCommon
Imports KSS3.clsDefine
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export
Partial Public Class clsReportcommon
    ''' <summary>SQL取得
    ''' </summary>
    Public Shared Function getPrintSQL_Siritu(ByVal strREPORT_ID As String, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As String

        ' Builds the SELECT text for one report and returns it as a string. The case is chosen by
        ' the last three characters of strREPORT_ID. Apart from the two optional keys, the filter
        ' values come from shared state read here: param1 (indexes 0 to 6), the Boolean param2,
        ' _intShoriNendo, and the school fields of frmCMFO010001. When strKey is given, it is read
        ' as a date that starts a one-month window. strKey2 narrows rows by SHINSEI_SHINAI_FLG. A
        ' suffix that matches no case gives an empty string.
        Try
            ' Start and end trace entries bracket each call. The end entry is written in Finally,
            ' so it appears whether the SQL is built or an exception leaves the method.
            WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Siritu：開始")

            ' Every fragment is added with AppendLine, so each piece ends with a line break. The
            ' trailing spaces inside most fragments also keep keywords apart. Cases that delegate
            ' replace this builder with the one returned by the called function, and that
            ' builder's text is what the method returns.
            Dim strSql As New System.Text.StringBuilder()
            ' Right takes the last three characters, so IDs that share a suffix get the same SQL.
            ' An ID shorter than three characters is compared whole. Anything before the suffix
            ' has no effect on the query.
            Select Case Right(strREPORT_ID, 3)
                Case REPORT_ID_011, REPORT_ID_013, _
                     REPORT_ID_151, REPORT_ID_21, _
                     REPORT_ID_251, REPORT_ID_252
                    ' These six IDs share one lookup of a school row with its prefecture row. The
                    ' match uses the school name and code held on frmCMFO010001, not param1.
                    strSql.AppendLine("SELECT * ")
                    ' M_SCHOOL and M_TDFK are named here without the MASTERDB prefix that the
                    ' other cases put on master tables.
                    strSql.AppendLine("FROM M_SCHOOL ")
                    strSql.AppendLine("INNER JOIN ")
                    ' This is an inner join, so a school whose TDFK_ID has no prefecture row
                    ' returns nothing.
                    strSql.AppendLine("M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID ")
                    strSql.AppendLine("WHERE ")
                    ' Here the values are wrapped in double quotes, so EscapeSqlText is called
                    ' with the double-quote character. For example, a"b becomes "a""b" inside the
                    ' literal. Both the name and the ID must match the same M_SCHOOL row for a
                    ' result.
                    strSql.AppendLine("(SCHOOL_NAME =""" & EscapeSqlText(frmCMFO010001.strScoolName, """"c) & """) AND (SCHOOL_ID =""" & EscapeSqlText(frmCMFO010001.strSchoolCode, """"c) & """)")
                ' These IDs append nothing, so the builder stays empty and the method returns an
                ' empty string for them.
                Case REPORT_ID_012, REPORT_ID_014, _
                     REPORT_ID_152
                Case REPORT_ID_021
                    ' Builds the list query for register rows whose CREDIT_FLAG is '0'. The
                    ' REPORT_ID_022 case below has the same shape for CREDIT_FLAG '1', with unit,
                    ' credit and group columns added.
                    strSql.AppendLine("SELECT ")
                    ' The register columns and PLAN amounts come from the base table. INCOME_KIKAN
                    ' comes from the income table, and SETVALUE2 comes from the first application
                    ' row.
                    strSql.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.FEES, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
                    strSql.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    ' Picks which BIKOU column is shown from param1(5), the same value used below
                    ' as the SYORI_KBN filter. "01" reads the base table, any other non-empty
                    ' value reads the first application row, and an empty value falls back to the
                    ' base table. The ToString call needs param1(5) to be non-Nothing.
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString() = "01" Then '確定
                            strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU ")
                        Else
                            strSql.AppendLine("T_SHINSEIINFO_1.BIKOU ")
                        End If
                    Else
                        strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU ")
                    End If
                    ' Starts with a comma because the BIKOU fragment before it has no trailing
                    ' comma in this case.
                    strSql.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    strSql.AppendLine("FROM ")
                    ' Each of the five opening parentheses pairs with the ")" that ends one of the
                    ' next five join clauses, so the joins nest left to right. Adding or removing
                    ' a join needs one parenthesis added or removed here to keep the nesting
                    ' balanced.
                    strSql.AppendLine("(((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    ' T_SHINSEIINFO is joined twice for the same certification. Later, _1 is held
                    ' to APPLY_KUBUN '01' and _2 to APPLY_KUBUN '04', so a certification appears
                    ' only when it has an application row of each kind.
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' The income row is reached through the second application row, matching both
                    ' certification and SERIAL_NUMBER. The income data therefore belongs to the
                    ' '04' application, not the '01' one.
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' The school master is matched on SCHOOL_ID, SCHOOL_SYU and COURSE together. A
                    ' register row whose three values have no master row drops out.
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' Both application rows must point at the same T_STATE_MANAGE row through
                    ' SCHOOL_SERIAL_NUMBER. This ties them to one batch, which the WHERE clause
                    ' then selects by school, year and serial.
                    strSql.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    strSql.AppendLine("LEFT OUTER JOIN ")
                    ' The left join keeps a register row even when no income-limit row matches,
                    ' leaving the M_SYOTOKU_GENDO columns NULL; the WHERE group below relies on
                    ' those NULLs. The ON clause compares only KASAN_KBN and a fixed TARGET_YEAR
                    ' literal, so rows for other SCHOOL_SYU or COURSE values can join too. The
                    ' WHERE group keeps only the ones that match param1. The literal does not
                    ' follow _intShoriNendo.
                    strSql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '" & "201404" & "' ")
                    strSql.AppendLine("WHERE ")
                    strSql.AppendLine("( ")
                    ' In every inline case, param1(0) to param1(3) hold the prefecture ID, school
                    ' kind, school ID and course, in that order. Each value is escaped for single
                    ' quotes before it goes into its literal.
                    strSql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    ' _intShoriNendo is concatenated without EscapeSqlText. Its text form becomes
                    ' the TARGET_YEAR literal, so it decides which processing year's batches are
                    ' read.
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
                    ' An empty param1(5) adds no SYORI_KBN filter, so batches of every SYORI_KBN
                    ' for that school and year are read.
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        ' This is the same param1(5) that chose the BIKOU source above, so the
                        ' column choice and this filter come from one value.
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    ' When param2 is True, the query is narrowed to the single batch whose
                    ' SERIAL_NUMBER is param1(4). When it is False, param1(4) is not read and
                    ' every matching batch is listed.
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "') ")
                    End If
                    ' Both application rows must have STATUS '1' here. The later list cases
                    ' require '2' instead, and the single-application cases use '2' or '3'.
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    ' This group closes after the COURSE comparison three fragments below. It ORs
                    ' three branches: flag '1' with NULL master columns, flag empty or NULL with
                    ' NULL master columns, or master SCHOOL_SYU and COURSE equal to param1(1) and
                    ' param1(3). AND binds tighter than OR, so the last two comparisons form one
                    ' branch. For example, a row with flag '0' and no master match fits no branch
                    ' and is dropped.
                    strSql.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    strSql.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    strSql.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "')) ")
                    ' strKey2 "1" keeps only flag '1'; "0" uses the CASE test below; any other
                    ' value adds no filter. VB's And evaluates both operands, so Equals runs even
                    ' on an empty string, and strKey2 must not be Nothing. strKey2 is inserted
                    ' unescaped, but only after it has compared equal to "1".
                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        ' The CASE turns every flag value except '1' into '0', so NULL and empty
                        ' flags pass. A plain SHINSEI_SHINAI_FLG='0' comparison would reject NULL.
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If
                    ' strKey sets a half-open window on the first application's START_YM. The
                    ' lower bound is strKey as given, and the upper bound is CDate(strKey) plus
                    ' one month. A key on the first of a month ends just before the first of the
                    ' next month; a key on the 15th runs to the 15th of the next month. A key
                    ' CDate cannot parse raises an exception that the Catch rethrows.
                    If Not String.IsNullOrEmpty(strKey) Then
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & EscapeSqlText(strKey) & "') ")
                        ' The upper bound is not escaped. The yyyy-MM-dd format yields only digits
                        ' and hyphens, so it cannot hold a quote. CDate reads strKey by the
                        ' current culture's rules. AddMonths clamps the day, so a key on the 31st
                        ' ends at the last day of a shorter following month.
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If

                    ' Closes the parenthesis opened right after WHERE, so every condition above,
                    ' optional ones included, sits inside one group.
                    strSql.AppendLine(") ")
                    ' Rows of one batch come out together, ordered by certification ID within it.
                    ' The semicolon ends the statement.
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")


                ' Uses the same base joins and application filters as the REPORT_ID_021 case, but
                ' for CREDIT_FLAG '1', with unit, credit and group columns. A certification with
                ' several T_GROUP_INFO rows yields one output row per group.
                Case REPORT_ID_022
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")
                    strSql.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
                    strSql.AppendLine("T_GROUP_INFO.UNITS, ")
                    strSql.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS, ")
                    strSql.AppendLine("T_GROUP_INFO.FEES, ")
                    strSql.AppendLine("T_GROUP_INFO.REDUCE_MONTH, ")
                    strSql.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString() = "01" Then '確定
                            strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                        Else
                            strSql.AppendLine("T_SHINSEIINFO_1.BIKOU, ")
                        End If
                    Else
                        strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    ' M_GENDO is left joined only on SCHOOL_SYU and COURSE. UNIT_GENDO is NULL
                    ' when no master row has that pair, and a register row repeats once per master
                    ' row when several do.
                    strSql.AppendLine("M_GENDO.UNIT_GENDO ")
                    strSql.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    strSql.AppendLine("FROM ")
                    ' Seven parentheses, one for each join that ends with ")". The final
                    ' T_GROUP_INFO join has none, so it applies to the whole nested result.
                    strSql.AppendLine("(((((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                    strSql.AppendLine("AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
                    strSql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
                    strSql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSql.AppendLine("AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    strSql.AppendLine("LEFT OUTER JOIN ")
                    ' Unlike the REPORT_ID_021 case, this ON clause also compares SCHOOL_SYU and
                    ' COURSE with param1(1) and param1(3). A master row for another kind or course
                    ' never joins; the register row keeps NULLs instead. The three-branch WHERE
                    ' group then sees only matching master rows or NULLs.
                    strSql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '" & "201404" & "') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "')) ")
                    strSql.AppendLine("LEFT OUTER JOIN ")
                    strSql.AppendLine("MASTERDB.M_GENDO AS M_GENDO ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
                    strSql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
                    ' This is a left join, so a certification with no group row still appears
                    ' once, with NULL group columns.
                    strSql.AppendLine("LEFT JOIN ")
                    strSql.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
                    strSql.AppendLine("WHERE ")
                    ' The WHERE group opens with the first of these three parentheses rather than
                    ' on a fragment of its own. It is closed by the lone ")" after the strKey
                    ' filter.
                    strSql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "') ")
                    End If
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='1') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    ' CREDIT_FLAG '1' is the one WHERE condition that differs from the
                    ' REPORT_ID_021 case. The application status and kind checks are the same.
                    strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    strSql.AppendLine("AND ((((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='1') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    strSql.AppendLine("OR (((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='' OR (T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG) IS NULL ) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU) IS NULL) ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE) IS NULL)) ")
                    strSql.AppendLine("OR ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "')) ")
                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If
                    If Not String.IsNullOrEmpty(strKey) Then
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & EscapeSqlText(strKey) & "') ")
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    strSql.AppendLine(") ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    ' GROUP_ID as a third sort key keeps the group rows of one certification
                    ' together and in order.
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, T_GROUP_INFO.GROUP_ID; ")
                ' Reads one row per certification whose '01' application has STATUS '2' and
                ' SETVALUE '2', with school, founder and prefecture details. The REPORT_ID_06 case
                ' is the same query for STATUS '3', with founder representative columns.
                Case REPORT_ID_03
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                    strSql.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    strSql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSql.AppendLine("M_SCHOOL.SCHOOL_SYU, ")
                    strSql.AppendLine("M_SCHOOL.COURSE, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("M_TDFK.CHIJI, ")
                    strSql.AppendLine("M_TDFK.CHIJI_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("M_CODE.CODE_NAME, ")
                    strSql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                    strSql.AppendLine("M_TDFK.TDFK_NAME, ")
                    ' START_YM is returned under the alias START_DT, so whatever reads this result
                    ' must use that name.
                    strSql.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TEL_NO ")
                    strSql.AppendLine("FROM ")
                    strSql.AppendLine("(((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' This case uses only one application row, so there is no '04' application
                    ' condition and no income table.
                    strSql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' The founder master is matched on three keys, so a SETTISYA_ID is resolved
                    ' within its SETTISYA_KBN and prefecture.
                    strSql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' M_CODE is joined on the course value alone. The CATEGORY_CODE '0005' test at
                    ' the end of the WHERE clause limits the joined rows to that category, so
                    ' CODE_NAME is the course's name in that category.
                    strSql.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    strSql.AppendLine("WHERE ")
                    ' Unlike the list cases, these fragments have no trailing space. The line
                    ' breaks from AppendLine are what separate each ")" from the following AND.
                    strSql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "')")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    ' When param1(6) is not empty, it filters CREDIT_FLAG. The REPORT_ID_03, 04,
                    ' 06 and 07 cases take the flag from the caller, while the list cases fix it
                    ' at '0' or '1'.
                    If Not String.IsNullOrEmpty(param1(6).ToString()) Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & EscapeSqlText(param1(6).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "')")
                    End If
                    ' This case applies no strKey or strKey2 filter; only param1 and param2 narrow
                    ' it.
                    strSql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    strSql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2')")
                    strSql.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    ' The ")" after the category test closes the WHERE group opened by the three
                    ' parentheses at its start.
                    strSql.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")

                ' Reads rows whose '01' application has STATUS '2' and SETVALUE '99', paired with
                ' the '04' application of the same batch, also with STATUS '2'. M_SETTEI columns
                ' are added. REPORT_ID_07 is the STATUS '3' form of this query.
                Case REPORT_ID_04
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    ' CBUNSYO_NO_NG is read here where REPORT_ID_03 reads CBUNSYO_NO_OK. REASON
                    ' comes from the application row held to APPLY_KUBUN '01'.
                    strSql.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")
                    strSql.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    strSql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("M_TDFK.TDFK_NAME, ")
                    strSql.AppendLine("M_TDFK.CHIJI, ")
                    strSql.AppendLine("M_TDFK.CHIJI_NAME, ")
                    strSql.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
                    strSql.AppendLine("T_SHINSEIINFO.REASON, ")
                    strSql.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
                    strSql.AppendLine("M_SETTEI.APPEAL_KIKAN ")
                    strSql.AppendLine("FROM ")
                    strSql.AppendLine("(((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO ")
                    strSql.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID ) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' The school master is matched here on SCHOOL_ID alone, unlike the three-key
                    ' match used by the other inline cases.
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID ) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID ) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' M_SETTEI follows a comma with no join condition. Each row is paired with
                    ' every M_SETTEI row, so the row count multiplies by that table's size.
                    strSql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER ), MASTERDB.M_SETTEI AS M_SETTEI ")

                    strSql.AppendLine("INNER JOIN ")
                    ' The second application row must belong to the same certification and to the
                    ' selected batch, through SCHOOL_SERIAL_NUMBER.
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")

                    strSql.AppendLine("LEFT OUTER JOIN")
                    ' This is a left outer join, so a certification without an income row still
                    ' appears, with a NULL flag. With strKey2 "1" such rows drop out, since NULL
                    ' is not '1'. With "0" they stay, because the CASE turns NULL into '0'. This
                    ' join also closes the parenthesis opened before T_JKSDAITYO_BASE.
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("WHERE ")
                    strSql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")

                    ' All WHERE terms here are joined by AND, so placing the second-application
                    ' checks before the optional filters does not change the result.
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")


                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If Not String.IsNullOrEmpty(param1(6).ToString()) Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & EscapeSqlText(param1(6).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "') ")
                    End If

                    ' Among the single-application reports, only this case and REPORT_ID_07 read
                    ' strKey2; REPORT_ID_03 and 06 ignore it.
                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    strSql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                    ' SETVALUE '99' on the '01' application selects the rows of this report. The
                    ' closing ")" ends the WHERE group.
                    strSql.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99') ) ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID ; ")

                ' Reads rows with CREDIT_FLAG '0' whose '01' and '04' applications both have
                ' STATUS '2', adding the CODE_NAME of the first application's SETVALUE.
                ' REPORT_ID_052 is the CREDIT_FLAG '1' form and adds ALL_UNITS.
                Case REPORT_ID_051
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    strSql.AppendLine("M_CODE.CODE_NAME, ")
                    strSql.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    ' The BIKOU source follows the same param1(5) rule as the REPORT_ID_021 case.
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString() = "01" Then '確定
                            strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                        Else
                            strSql.AppendLine("T_SHINSEIINFO_1.BIKOU, ")
                        End If
                    Else
                        strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    strSql.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")

                    strSql.AppendLine("FROM ")
                    ' There are six parentheses here. The sixth is closed by the ")" that ends the
                    ' M_SYOTOKU_GENDO ON clause, so its SCHOOL_SYU and COURSE conditions stay
                    ' inside that join.
                    strSql.AppendLine("((((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    ' M_CODE is matched on the first application's SETVALUE and held to
                    ' CATEGORY_CODE '0024' in the WHERE clause. An application whose SETVALUE has
                    ' no code in that category drops out.
                    strSql.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    strSql.AppendLine("LEFT JOIN ")
                    ' SCHOOL_SYU and COURSE sit in the ON clause, and the WHERE clause has no
                    ' condition on this table. A missing master row only leaves KASAN_KBN_NAME
                    ' NULL and never removes the register row, unlike the three-branch filter of
                    ' the STATUS '1' lists.
                    strSql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '" & "201404" & "' ")
                    strSql.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & EscapeSqlText(param1(1).ToString()) & "' ")
                    strSql.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("WHERE ")
                    strSql.AppendLine("( ")
                    strSql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "')  ")
                    End If
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
                    strSql.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024') ")
                    ' The strKey window is built as in the REPORT_ID_021 case. It comes before the
                    ' strKey2 filter here, which does not change the result because all terms are
                    ' ANDed.
                    If Not String.IsNullOrEmpty(strKey) Then
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & EscapeSqlText(strKey) & "') ")
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If
                    strSql.AppendLine(") ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

                ' Uses the same joins and filters as REPORT_ID_051, in a different order, for
                ' CREDIT_FLAG '1'. It adds ALL_UNITS to the columns.
                Case REPORT_ID_052
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.BIRTHDAY, ")
                    strSql.AppendLine("M_CODE.CODE_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ZANKIKAN, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.ALL_UNITS, ")
                    strSql.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        If param1(5).ToString() = "01" Then '確定
                            strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                        Else
                            strSql.AppendLine("T_SHINSEIINFO_1.BIKOU, ")
                        End If
                    Else
                        strSql.AppendLine("T_JKSDAITYO_BASE.BIKOU, ")
                    End If
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE2, ")
                    strSql.AppendLine("T_SHINSEIINFO_1.SETVALUE ")
                    strSql.AppendLine(",T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ")
                    strSql.AppendLine("FROM ")
                    strSql.AppendLine("((((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_1 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_1.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO_1.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) AND (T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_SHINSEIINFO_1.SETVALUE = M_CODE.CODE_VALUE ")
                    strSql.AppendLine("LEFT JOIN ")
                    strSql.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '" & "201404" & "' ")
                    strSql.AppendLine(" AND M_SYOTOKU_GENDO.SCHOOL_SYU='" & EscapeSqlText(param1(1).ToString()) & "' ")
                    strSql.AppendLine(" AND M_SYOTOKU_GENDO.COURSE='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("WHERE ")
                    strSql.AppendLine("( ")
                    strSql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.STATUS)='2') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_1.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "') ")
                    End If
                    ' CREDIT_FLAG '1' here and '0' in REPORT_ID_051 split rows that otherwise meet
                    ' the same conditions between the two reports.
                    strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
                    strSql.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0024') ")
                    If Not String.IsNullOrEmpty(strKey) Then
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)>='" & EscapeSqlText(strKey) & "') ")
                        strSql.AppendLine("AND ((T_SHINSEIINFO_1.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If
                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If
                    strSql.AppendLine(") ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

                ' Has the same structure as the REPORT_ID_03 case, but the '01' application must
                ' have STATUS '3'. It adds the founder's representative columns and drops
                ' CHIJI_NAME, SCHOOL_SYU and COURSE.
                Case REPORT_ID_06
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                    strSql.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    strSql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                    strSql.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                    strSql.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                    strSql.AppendLine("M_TDFK.CHIJI, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("M_CODE.CODE_NAME, ")
                    strSql.AppendLine("M_TDFK.TDFK_NAME, ")
                    strSql.AppendLine("T_SHINSEIINFO.START_YM AS START_DT, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TEL_NO ")
                    strSql.AppendLine("FROM ")
                    strSql.AppendLine("(((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_CODE AS M_CODE ON T_JKSDAITYO_BASE.COURSE=M_CODE.CODE_VALUE ")
                    strSql.AppendLine("WHERE ")
                    ' As in REPORT_ID_03, only the line breaks from AppendLine separate these
                    ' conditions.
                    strSql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "')")


                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "')")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "')")
                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If Not String.IsNullOrEmpty(param1(6).ToString()) Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & EscapeSqlText(param1(6).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "')")
                    End If
                    strSql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')")
                    ' STATUS '3' is the one filter that separates these rows from REPORT_ID_03.
                    strSql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3')")
                    strSql.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2')")
                    strSql.AppendLine("AND ((M_CODE.CATEGORY_CODE)='0005')) ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

                ' Has the same shape as REPORT_ID_04, but both applications need STATUS '3'. It
                ' adds founder columns and matches the school on three keys.
                Case REPORT_ID_07
                    strSql.AppendLine("SELECT ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.REGISTER_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_NG, ")
                    strSql.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                    strSql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                    strSql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                    strSql.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                    strSql.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                    strSql.AppendLine("M_TDFK.TDFK_NAME, ")
                    strSql.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                    strSql.AppendLine("M_TDFK.CHIJI, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                    strSql.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
                    strSql.AppendLine("T_SHINSEIINFO.REASON, ")
                    strSql.AppendLine("M_SETTEI.SYOUCHOU_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_KYOKU_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_BUMON_NAME, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_POST_NUMBER, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_JUSHO, ")
                    strSql.AppendLine("M_SETTEI.SHOUCHOU_TEL_NO, ")
                    strSql.AppendLine("M_SETTEI.APPEAL_KIKAN ")
                    strSql.AppendLine("FROM ")
                    strSql.AppendLine("((((((T_JKSDAITYO_BASE ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    strSql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    strSql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    strSql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    ' As in REPORT_ID_04, M_SETTEI follows a comma with no condition, so each row
                    ' repeats once per M_SETTEI row.
                    strSql.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)), MASTERDB.M_SETTEI AS M_SETTEI ")

                    strSql.AppendLine("INNER JOIN ")
                    strSql.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")

                    strSql.AppendLine("LEFT OUTER JOIN")
                    ' This is a left outer join, so the NULL-flag behaviour with strKey2 described
                    ' for REPORT_ID_04 applies here too.
                    strSql.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSql.AppendLine("WHERE ")
                    strSql.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & EscapeSqlText(param1(0).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & EscapeSqlText(param1(1).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & EscapeSqlText(param1(2).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & EscapeSqlText(param1(3).ToString()) & "') ")
                    strSql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")

                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='3') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")

                    If Not String.IsNullOrEmpty(param1(5).ToString()) Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & EscapeSqlText(param1(5).ToString()) & "') ")
                    End If
                    If Not String.IsNullOrEmpty(param1(6).ToString()) Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & EscapeSqlText(param1(6).ToString()) & "') ")
                    End If
                    If param2 = True Then
                        strSql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & EscapeSqlText(param1(4).ToString()) & "') ")
                    End If

                    If (Not (String.IsNullOrEmpty(strKey2))) And strKey2.Equals("1") Then
                        strSql.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then '仮登録中のみ
                        strSql.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    strSql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    strSql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                    ' SETVALUE '99' with STATUS '3' selects this report's rows, and the ")" closes
                    ' the WHERE group.
                    strSql.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99')) ")
                    strSql.AppendLine("ORDER BY ")
                    strSql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
                    strSql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

                ' These three IDs receive only strKey and strKey2 as arguments, not param1 and
                ' param2. The returned builder replaces strSql.
                Case REPORT_ID_45
                    strSql = getPrintSQL_45_Kyotu(strKey, strKey2)
                Case REPORT_ID_46
                    strSql = getPrintSQL_46_Kyotu(strKey, strKey2)
                Case REPORT_ID_47
                    strSql = getPrintSQL_47_Kyotu(strKey, strKey2)
                ' The remaining IDs delegate to per-report classes and pass the shared param1 and
                ' param2; REPORT_ID_49 also passes both keys. Each result is assigned to strSql,
                ' so the call must return a StringBuilder for the final ToString.
                Case REPORT_ID_09
                    strSql = clsRpt090.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_10
                    strSql = clsRpt100.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_12
                    strSql = clsRpt120.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_13
                    strSql = clsRpt130.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_18
                    strSql = clsRpt180.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_20
                    strSql = clsRpt200.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_24
                    strSql = clsRpt240.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_28
                    strSql = clsRpt280.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_39
                    strSql = clsRpt390.getPrintSQL(param1, param2)

                Case REPORT_ID_41
                    strSql = clsRpt410.getPrintSQL(param1, param2)

                Case REPORT_ID_44
                    strSql = clsRpt440.getPrintSQL(param1, param2)

                Case REPORT_ID_48
                    strSql = clsRpt480.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_49
                    strSql = clsRpt490.getPrintSQL(param1, param2, strKey, strKey2)

                Case REPORT_ID_50
                    strSql = clsRpt500.getPrintSQL(param1, param2)

                Case REPORT_ID_51
                    strSql = clsRpt510.getPrintSQL_Kyotu(param1, param2)

                Case REPORT_ID_52
                    strSql = clsRpt520.getPrintSQL(param1, param2)

                Case REPORT_ID_53
                    strSql = clsRpt530.getPrintSQL_Kyotu(param1, param2)

            End Select

            ' The Select has no Case Else, so a suffix that matches no case returns an empty
            ' string, just as the empty cases do.
            Return strSql.ToString()

        Catch ex As Exception
            ' Throw ex rethrows the same exception object to the caller, and in .NET this restarts
            ' its stack trace at this method. Finally still writes the end trace entry before
            ' control leaves.
            Throw ex
        Finally
            WriteLog(enmLogType.LOG_TRACE, "[clsReportCommon] getPrintSQL_Siritu：終了")
        End Try
    End Function

    ''' <summary>SQL文字列リテラル用に引用符を二重化
    ''' </summary>
    Private Shared Function EscapeSqlText(ByVal value As String, Optional ByVal quote As Char = "'"c) As String
        ' Nothing becomes an empty string, so a missing value yields an empty literal instead of
        ' an exception.
        If value Is Nothing Then Return String.Empty
        ' Doubles every occurrence of the chosen quote so the value stays inside its literal. With
        ' the default single quote, a'b becomes a''b; with the double quote used for the school
        ' lookup, each " becomes "". Other characters pass through unchanged.
        Return value.Replace(quote.ToString(), New String(quote, 2))
    End Function

End Class
