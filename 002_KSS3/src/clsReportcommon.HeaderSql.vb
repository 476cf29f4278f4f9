' Builds the SQL text that fetches header rows for a report, choosing the query by the last three
' characters of the report ID. Four groups of IDs (021/022, 04, 051/052, 07) assemble their query
' here, while every other listed ID hands off to its own report class. The inline queries read
' their filter values from the shared param1 list and the param2 switch, plus the optional strKey
' month and strKey2 flag passed in. Text values go through SqlText so that embedded quotes stay
' inside their literals. An ID that matches no case returns an empty string.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Text
Partial Public Class clsReportcommon

#Region " 共通領域 "


#Region "定数"

#End Region

    ''' <summary>
    ''' Returns the header query for strREPORT_ID. Only the last three characters are compared, so
    ''' any prefix in the ID is ignored. strKey, when given, must be a date string that CDate can
    ''' parse, and it limits rows to one month from that date. strKey2 set to "1" or "0" filters on
    ''' the new-entrant flag, and any other value adds no filter.
    ''' </summary>
    Public Shared Function getPrintSQL_Header(ByVal strREPORT_ID As String, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As String
        Try
            Dim strSQL As New System.Text.StringBuilder


            ' The Right(…, 3) suffix is the only selector, so two IDs that share their last three
            ' characters build the same query.
            Select Case Right(strREPORT_ID, 3)

                Case REPORT_ID_021, REPORT_ID_022
                    ' DISTINCT is needed because the self-join on CERTIFICATION_ID and the
                    ' code-master joins can repeat the same school/month/flag combination.
                    strSQL.AppendLine("SELECT DISTINCT ")
                    strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
                    strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
                    strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSQL.AppendLine("T_SHINSEIINFO.START_YM ")

                    '新入所児童区分
                    strSQL.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")

                    strSQL.AppendLine("FROM ")
                    ' The one "(" here and the three on the next line are closed one at a time at
                    ' the ends of the later join lines. Adding or removing a join means adjusting
                    ' this count too, or the FROM clause will not parse.
                    strSQL.AppendLine("( ")
                    strSQL.AppendLine("(((T_SHINSEIINFO ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSQL.AppendLine("INNER JOIN ")
                    ' T_SHINSEIINFO is joined to itself by CERTIFICATION_ID. The main row is later
                    ' restricted to APPLY_KUBUN '01', and the T_SHINSEIINFO_2 row to '04'.
                    strSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")

                    strSQL.AppendLine("LEFT OUTER JOIN")
                    ' The income table hangs off the '04' row (T_SHINSEIINFO_2) rather than the
                    ' main row, matching on both CERTIFICATION_ID and SERIAL_NUMBER.
                    strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")

                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_STATE_MANAGE.TDFK_ID = M_SCHOOL.TDFK_ID) AND (T_STATE_MANAGE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_STATE_MANAGE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_STATE_MANAGE.COURSE = M_SCHOOL.COURSE)) ")

                    strSQL.AppendLine("INNER JOIN ")
                    ' M_CODE is joined twice under two aliases, once on the school type and once
                    ' on the course. The WHERE clause later pins each alias to its own
                    ' CATEGORY_CODE so that each lookup returns a single name.
                    strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")

                    ' This join is in the query so that the CREDIT_FLAG test further down can tell
                    ' report 021 from report 022.
                    strSQL.AppendLine("INNER JOIN T_JKSDAITYO_BASE ON T_SHINSEIINFO.CERTIFICATION_ID =T_JKSDAITYO_BASE.CERTIFICATION_ID ")

                    strSQL.AppendLine("WHERE ")
                    strSQL.AppendLine("( ")
                    ' The positions in param1 are fixed: 0 TDFK_ID, 1 SCHOOL_SYU, 2 SCHOOL_ID, 3
                    ' COURSE, 4 SERIAL_NUMBER, 5 SYORI_KBN, 6 CREDIT_FLAG. Every item is turned
                    ' into a string before escaping.
                    strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param1.Item(0).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param1.Item(1).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param1.Item(2).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param1.Item(3).ToString) & "') ")
                    ' The processing year comes from clsDefine._intShoriNendo and is concatenated
                    ' as is, without SqlText.
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                    ' An empty item 5 leaves out the SYORI_KBN condition, so rows of every
                    ' processing type are returned.
                    If Not String.IsNullOrEmpty(param1.Item(5).ToString) Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & SqlText(param1.Item(5).ToString) & "') ")
                    End If

                    ' Only when param2 is True is the query narrowed to the single
                    ' state-management row whose serial is in item 4. Otherwise every matching
                    ' serial for the school and year is included.
                    If param2 = True Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param1.Item(4).ToString) & "') ")
                    End If

                    ' The same SQL serves both IDs and differs only here: 021 keeps CREDIT_FLAG
                    ' '0' and 022 keeps '1'.
                    If Right(strREPORT_ID, 3).Equals(REPORT_ID_021) Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='0') ")
                    ElseIf Right(strREPORT_ID, 3).Equals(REPORT_ID_022) Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='1') ")
                    End If

                    ' In these two reports both the '01' row and its linked '04' row must have
                    ' STATUS '1'.
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='1') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")

                    ' Without these category filters, a CODE_VALUE that appears in several
                    ' categories would produce extra name combinations.
                    strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
                    strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

                    If Not String.IsNullOrEmpty(strKey) Then
                        ' The range is half-open: from strKey inclusive up to one calendar month
                        ' later, exclusive. A key on the first of a month covers exactly that
                        ' month, while a key on the 15th runs to the 15th of the next month. The
                        ' upper bound is rebuilt in yyyy-MM-dd form, so it does not keep strKey's
                        ' original format.
                        strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                        strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If


                    ' "1" keeps only rows whose stored flag is '1'. "0" tests the CASE expression
                    ' instead of the column, so rows with no income record (NULL flag) are kept as
                    ' '0' as well.
                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    ' Closes the "(" opened right after WHERE. Any condition added to this case
                    ' has to go before this line.
                    strSQL.AppendLine(")")

                    ' Rows are sorted by start month and then by the normalised flag, so '0' rows
                    ' come before '1' rows within each month.
                    strSQL.AppendLine("ORDER BY T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")
                    strSQL.AppendLine(";")

                ' Report 04 uses a different join path, starting from T_JKSDAITYO_BASE and
                ' matching the school through its COURSE/SCHOOL_SYU/SCHOOL_ID. Both application
                ' rows must have STATUS '2'.
                Case REPORT_ID_04       '仮申請者一覧表
                    strSQL.AppendLine("SELECT DISTINCT ")
                    strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME ")

                    '新入所児童区分
                    strSQL.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")

                    strSQL.AppendLine("FROM ")
                    ' The six "(" here are closed one by one at the ends of the following join
                    ' lines, with the last one closing after the T_JKSDAITYO_SYUNYU join.
                    strSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
                    strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                    strSQL.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID)) ")
                    strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                    strSQL.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                    strSQL.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    ' M_SETTEI is added with a comma and no join condition, so each row pairs with
                    ' every M_SETTEI row. DISTINCT over the selected columns folds these repeats
                    ' back together.
                    strSQL.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)), MASTERDB.M_SETTEI AS M_SETTEI ")
                    strSQL.AppendLine("INNER JOIN ")
                    ' Here T_SHINSEIINFO_2 must also belong to the same state-management serial as
                    ' the main row, which is stricter than in reports 021/022 and 051/052.
                    strSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    strSQL.AppendLine("LEFT OUTER JOIN")
                    strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSQL.AppendLine("WHERE ")
                    ' The first "(" after WHERE groups all conditions and is closed only at the
                    ' end of the SETVALUE line below.
                    strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param1.Item(0).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param1.Item(1).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param1.Item(2).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param1.Item(3).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")

                    If Not String.IsNullOrEmpty(param1.Item(5).ToString) Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & SqlText(param1.Item(5).ToString) & "') ")
                    End If

                    ' Item 6 is the CREDIT_FLAG filter, used only in the 04 and 07 paths. An empty
                    ' item 6 includes both credit states.
                    If Not String.IsNullOrEmpty(param1.Item(6).ToString) Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & SqlText(param1.Item(6).ToString) & "') ")
                    End If

                    If param2 = True Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param1.Item(4).ToString) & "') ")
                    End If

                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    ' These main-row conditions come after the optional filters because the last
                    ' one carries the parenthesis that closes the WHERE group. Conditions added
                    ' after it would fall outside the group.
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                    ' SETVALUE '99' is an extra requirement on the main '01' row that only reports
                    ' 04 and 07 apply.
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99')) ")

                    strSQL.AppendLine("ORDER BY T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")
                    strSQL.AppendLine(";")

                ' The same query shape as 021/022, except that both application rows need STATUS
                ' '2', there is no T_JKSDAITYO_BASE join and no credit split. Both IDs therefore
                ' get identical SQL.
                Case REPORT_ID_051, REPORT_ID_052   '申請一覧表（1・学校別集計表）
                    strSQL.AppendLine("SELECT DISTINCT ")

                    strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
                    strSQL.AppendLine("M_CODE_2.CODE_NAME, ")

                    strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                    strSQL.AppendLine("T_SHINSEIINFO.START_YM ")

                    '新入所児童区分
                    strSQL.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")

                    strSQL.AppendLine("FROM ")
                    strSQL.AppendLine("((((T_SHINSEIINFO ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")

                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) ")

                    strSQL.AppendLine("LEFT OUTER JOIN")
                    strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_STATE_MANAGE.TDFK_ID = M_SCHOOL.TDFK_ID) AND (T_STATE_MANAGE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) AND (T_STATE_MANAGE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) AND (T_STATE_MANAGE.COURSE = M_SCHOOL.COURSE)) ")

                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")

                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")

                    strSQL.AppendLine("WHERE ")
                    strSQL.AppendLine("( ")
                    strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param1.Item(0).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param1.Item(1).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param1.Item(2).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param1.Item(3).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='2') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")

                    If Not String.IsNullOrEmpty(param1.Item(5).ToString) Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & SqlText(param1.Item(5).ToString) & "') ")
                    End If

                    If param2 = True Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param1.Item(4).ToString) & "') ")
                    End If

                    strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")

                    strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
                    strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")


                    ' This is the same half-open one-month window as in the 021/022 branch, and it
                    ' depends on strKey being parseable by CDate.
                    If Not String.IsNullOrEmpty(strKey) Then
                        strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & SqlText(strKey) & "') ")
                        strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
                    End If

                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    strSQL.AppendLine(")")
                    strSQL.AppendLine("ORDER BY T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")
                    strSQL.AppendLine(";")

                ' Report 07 mirrors report 04 join for join. Its only difference is that both
                ' application rows, and the SETVALUE row, are matched at STATUS '3'.
                Case REPORT_ID_07   '仮申請者一覧表

                    strSQL.AppendLine("SELECT DISTINCT ")
                    strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME ")

                    '新入所児童区分
                    strSQL.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")

                    strSQL.AppendLine("FROM ")
                    strSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID ) ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                    strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                    strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ) ")
                    strSQL.AppendLine("INNER JOIN ")

                    strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER ) ")

                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID ) ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                    strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                    strSQL.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ) ,MASTERDB.M_SETTEI AS M_SETTEI ")
                    strSQL.AppendLine("INNER JOIN ")
                    strSQL.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO_2 ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_2.CERTIFICATION_ID) AND (T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO_2.SCHOOL_SERIAL_NUMBER) ")
                    strSQL.AppendLine("LEFT OUTER JOIN")
                    strSQL.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO_2.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) AND (T_SHINSEIINFO_2.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
                    strSQL.AppendLine("WHERE ")
                    ' The grouping "(" opened here is closed by the ") )" at the end of the
                    ' SETVALUE line, so new conditions belong before that line.
                    strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & SqlText(param1.Item(0).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & SqlText(param1.Item(1).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & SqlText(param1.Item(2).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & SqlText(param1.Item(3).ToString) & "') ")
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                    ' STATUS '3' on the '04' row, together with STATUS '3' on the main row below,
                    ' is what separates this report from report 04.
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.STATUS)='3') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO_2.APPLY_KUBUN)='04') ")

                    If Not String.IsNullOrEmpty(param1.Item(5).ToString) Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & SqlText(param1.Item(5).ToString) & "') ")
                    End If

                    If Not String.IsNullOrEmpty(param1.Item(6).ToString) Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & SqlText(param1.Item(6).ToString) & "') ")
                    End If

                    If param2 = True Then
                        strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & SqlText(param1.Item(4).ToString) & "') ")
                    End If

                    If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                        strSQL.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
                    ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                        strSQL.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
                    End If

                    strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01')  ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                    strSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='99') ) ")

                    strSQL.AppendLine("ORDER BY T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")

                ' From here on, each case replaces strSQL with whatever its report class returns.
                ' Which of strKey and strKey2 is passed along depends on the class signature.
                Case REPORT_ID_08   '申請一覧表（内訳集計表）
                    strSQL = clsRpt080.getPrintSQL_Header(param1, param2, strKey)


                Case REPORT_ID_11
                    '個人別入力情報確認リスト
                    strSQL = clsRpt110.getPrintSQL_Header(param1, param2, strKey)

                Case REPORT_ID_14
                    '個人票
                    strSQL = clsRpt140.getPrintSQL_Header(param1, param2)

                ' Reports 161, 162 and 170 are the only delegated cases that pass strKey2 along,
                ' so the "1"/"0" flag filter reaches their SQL only through those classes.
                Case REPORT_ID_161
                    ' 実習指導者謝金（教員以外）
                    strSQL = clsRpt161.getPrintSQL_Header(param1, param2, strKey, strKey2)
                Case REPORT_ID_162
                    ' 実習指導者謝金（教員以外）
                    strSQL = clsRpt162.getPrintSQL_Header(param1, param2, strKey, strKey2)
                Case REPORT_ID_17
                    ' 170交通費
                    strSQL = clsRpt170.getPrintSQL_Header(param1, param2, strKey, strKey2)

                Case REPORT_ID_19
                    '充足率状況一覧表
                    strSQL = clsRpt190.getPrintSQL_Header(param1, param2, strKey)

                Case REPORT_ID_22
                    '養成施設（学校）状況一覧表
                    strSQL = clsRpt220.getPrintSQL_Header(param1, param2, strKey)

                Case REPORT_ID_23
                    strSQL = clsRpt230.getPrintSQL_Header(param1, param2, strKey)

                Case REPORT_ID_261
                    '国庫負担金請求書
                    strSQL = clsRpt261.getPrintSQL_Header(param1, param2, strKey)
                Case REPORT_ID_262
                    '国庫負担金請求書
                    strSQL = clsRpt262.getPrintSQL_Header(param1, param2, strKey)
                Case REPORT_ID_27
                    '送付台帳
                    strSQL = clsRpt270.getPrintSQL_Header(param1, param2, strKey)

                ' Reports 381, 382, 401, 402, 431 and 432 (and 140 above) receive no strKey, so a
                ' month passed by the caller has no effect on them.
                Case REPORT_ID_381
                    '様式Ⅰ-4
                    strSQL = clsRpt381.getPrintSQL_Header(param1, param2)
                Case REPORT_ID_382
                    '様式Ⅰ-4
                    strSQL = clsRpt382.getPrintSQL_Header(param1, param2)

                Case REPORT_ID_401
                    strSQL = clsRpt401.getPrintSQL_Header(param1, param2)
                Case REPORT_ID_402
                    strSQL = clsRpt402.getPrintSQL_Header(param1, param2)
                Case REPORT_ID_431
                    strSQL = clsRpt431.getPrintSQL_Header(param1, param2)
                Case REPORT_ID_432
                    strSQL = clsRpt432.getPrintSQL_Header(param1, param2)

            End Select


            ' If no case matched, strSQL is still the empty builder created at the start, so the
            ' caller gets an empty string.
            Return strSQL.ToString

        Catch ex As Exception
            ' Any exception, such as CDate failing on a non-date strKey or a missing param1 item,
            ' is passed on to the caller.
            Throw ex
        End Try
    End Function

    ' SQL文字列リテラル用に単一引用符をエスケープする
    Private Shared Function SqlText(ByVal value As String) As String
        ' Nothing is returned unchanged. A caller that concatenates the result gets an empty
        ' literal ''.
        If value Is Nothing Then
            Return value
        End If
        ' Doubling each single quote keeps it inside the SQL literal. For example, ab'c becomes
        ' ab''c and is stored as ab'c.
        Return value.Replace("'", "''")
    End Function

#End Region
End Class
