' Builds the full SQL statement for one print report in a StringBuilder, choosing between two
' query shapes by the processing category held in param1(5): "01" or "04". Both shapes join the
' ledger base table to application, state-management and master tables. Both add this processing
' year's and next year's monthly amount and status columns, filter by the prefecture, school type,
' school, course and optional serial number taken from param1 and param2, and sort by
' state-management serial number then certification ID. Any other category value leaves the
' builder empty. Values from param1 are embedded with single quotes doubled, while the year from
' clsDefine._intShoriNendo is embedded as it stands.
Option Explicit On

Imports System.Text

Partial Public Class clsReportcommon

    '******************************************************************
    '機能：印刷用SQL作成
    '戻り値：印刷用SQL
    '******************************************************************
    Public Shared Function getPrintSQL_45_Kyotu(ByVal strKey As String, ByVal strKey2 As String) As StringBuilder
        ' Despite its name, this builder collects the whole statement, SELECT through ORDER BY,
        ' not only a WHERE clause.
        Dim sbSQL_WHERE As New StringBuilder

        ' The index pairs serve one loop over the twelve current-year months and one over the
        ' first three months of the following year, in each branch.
        Dim intIdx As Integer
        Dim intIdx2 As Integer

        Dim intIdx_M As Integer
        Dim intIdx2_M As Integer

        Try
            ' Category "01" returns the approved '01' application's people together with data from
            ' a '04' application at the same school serial number, whereas the "04" branch below
            ' is driven by the '04' application itself.
            If param1(5).ToString() = "01" Then
                sbSQL_WHERE.AppendLine("SELECT ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                sbSQL_WHERE.AppendLine("SHINSEI_SYUNYU.START_YM, ")
                sbSQL_WHERE.AppendLine("SHINSEI_SYUNYU.DECIDE_DAY, ")
                sbSQL_WHERE.AppendLine("SHINSEI_SYUNYU.SETVALUE5, ")
                sbSQL_WHERE.AppendLine("SHINSEI_SYUNYU.SETVALUE6, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                ' Emits TOTAL_AMOUNT_1..12 and JUKYU_STATE_1..12 from the current-year rows, each
                ' ending with a comma because more columns follow the loops.
                For intIdx = 1 To 12
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & intIdx.ToString() & ", ")
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & intIdx.ToString() & ", ")
                Next
                For intIdx2 = 1 To 3
                    ' Next year's months 1 to 3 are renamed 13 to 15 so the reader sees fifteen
                    ' consecutive month columns; for intIdx2 = 2 this line emits
                    ' "T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_2 AS TOTAL_AMOUNT_14". Without the
                    ' alias they would share names with the current-year columns.
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" & intIdx2.ToString() & " AS TOTAL_AMOUNT_" & (intIdx2 + 12).ToString() & ", ")
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" & intIdx2.ToString() & " AS JUKYU_STATE_" & (intIdx2 + 12).ToString() & ", ")
                Next
                sbSQL_WHERE.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
                sbSQL_WHERE.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.CHIJI, ")
                sbSQL_WHERE.AppendLine("M_TDFK.CHIJI_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                ' The last select column carries no trailing comma, so appended columns must keep
                ' that shape.
                sbSQL_WHERE.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")
                sbSQL_WHERE.AppendLine("FROM ")
                ' One opening parenthesis is written for each join whose closing ") " follows it;
                ' every join except the final one is wrapped, so adding or removing a join means
                ' changing this run and the matching ") " together.
                sbSQL_WHERE.AppendLine("(((((((((( ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE ")
                sbSQL_WHERE.AppendLine("INNER JOIN T_SHINSEIINFO ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN T_STATE_MANAGE ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")
                ' This second copy of T_SHINSEIINFO is limited to apply kubun '04' under the same
                ' state-management serial as the outer application, and START_YM, DECIDE_DAY and
                ' SETVALUE5/6 in the output come from it. Each matching '04' application yields
                ' its own output row.
                sbSQL_WHERE.AppendLine("INNER JOIN T_SHINSEIINFO AS SHINSEI_SYUNYU ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=SHINSEI_SYUNYU.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_STATE_MANAGE.SERIAL_NUMBER=SHINSEI_SYUNYU.SCHOOL_SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine("AND ((SHINSEI_SYUNYU.APPLY_KUBUN)='04') ")
                sbSQL_WHERE.AppendLine(") ")
                ' Nothing from T_JKSDAITYO_SYUNYU is selected in this branch; the inner join only
                ' drops '04' applications that have no matching income row.
                sbSQL_WHERE.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                sbSQL_WHERE.AppendLine("ON (SHINSEI_SYUNYU.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (SHINSEI_SYUNYU.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                sbSQL_WHERE.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                sbSQL_WHERE.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                sbSQL_WHERE.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                sbSQL_WHERE.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                sbSQL_WHERE.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                sbSQL_WHERE.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                sbSQL_WHERE.AppendLine(") ")

                ' The year-scoped joins are LEFT joins with the year inside ON, so a person
                ' without a detail or status row for that year still appears with those month
                ' columns null; moving the year test into WHERE would drop such people.
                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine(") ")


                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                ' The next year is the processing year plus one, added before concatenation, so a
                ' processing year of 5 gives '6'.
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                ' This last join is not followed by ") ", which keeps it in step with the
                ' parenthesis run opened after FROM.
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")

                sbSQL_WHERE.AppendLine("WHERE ")
                sbSQL_WHERE.AppendLine("( ")

                ' param1(0) to param1(3) supply prefecture, school type, school and course;
                ' Replace doubles single quotes so a value such as O'X becomes 'O''X' inside the
                ' literal.
                sbSQL_WHERE.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString().Replace("'", "''") & "') ")

                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString().Replace("'", "''") & "') ")
                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString().Replace("'", "''") & "') ")
                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString().Replace("'", "''") & "') ")

                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                'クレジット機能
                If Not (String.IsNullOrEmpty(param1(6).ToString())) Then
                    ' Added only when param1(6) is non-empty, so an empty value applies no
                    ' CREDIT_FLAG filter.
                    sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString().Replace("'", "''") & "') ")
                End If

                ' Inside this branch param1(5) already equals "01", so this test always passes and
                ' SYORI_KBN is always filtered to '01'.
                If Not (String.IsNullOrEmpty(param1(5).ToString())) Then
                    sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString().Replace("'", "''") & "') ")
                End If
                ' When param2 is True, a single state-management record is chosen by the serial
                ' number in param1(4); otherwise every record matching the other filters is
                ' included.
                If (param2 = True) Then
                    sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString().Replace("'", "''") & "') ")
                End If

                ' These three conditions bind only the first T_SHINSEIINFO copy; the '04' copy is
                ' constrained in its ON clause instead.
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2') ")

                sbSQL_WHERE.AppendLine(") ")
                ' Ordering by serial number and then certification ID groups rows per
                ' state-management record, the same order the "04" branch uses.
                sbSQL_WHERE.AppendLine("ORDER BY ")
                sbSQL_WHERE.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            ElseIf param1(5).ToString() = "04" Then
                ' Here the main T_SHINSEIINFO is the '04' application, so START_YM, DECIDE_DAY and
                ' SETVALUE5/6/9/10 come from it directly, with contact and representative fields
                ' added from the master tables.
                sbSQL_WHERE.AppendLine("SELECT ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.START_YM, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SETVALUE5, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SETVALUE6, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SETVALUE10, ")

                sbSQL_WHERE.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                For intIdx_M = 1 To 12
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & intIdx_M.ToString() & ", ")
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & intIdx_M.ToString() & ", ")
                Next
                ' Same renaming as in the "01" branch: next-year months 1 to 3 become columns 13
                ' to 15.
                For intIdx2_M = 1 To 3
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" & intIdx2_M.ToString() & " AS TOTAL_AMOUNT_" & (intIdx2_M + 12).ToString() & ", ")
                    sbSQL_WHERE.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" & intIdx2_M.ToString() & " AS JUKYU_STATE_" & (intIdx2_M + 12).ToString() & ", ")

                Next
                sbSQL_WHERE.AppendLine("M_TDFK.TDFK_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.CHIJI, ")
                sbSQL_WHERE.AppendLine("M_TDFK.CHIJI_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
                sbSQL_WHERE.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                sbSQL_WHERE.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
                sbSQL_WHERE.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                sbSQL_WHERE.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                sbSQL_WHERE.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                sbSQL_WHERE.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                sbSQL_WHERE.AppendLine("M_SCHOOL.YAKUSYOKU, ")
                sbSQL_WHERE.AppendLine("M_SCHOOL.DAIHYOSYA, ")
                ' Both code lookups come out named CODE_NAME, the first holding the course name
                ' and the second the school type name, so consumers must tell them apart by
                ' position.
                sbSQL_WHERE.AppendLine("M_CODE_1.CODE_NAME, ")
                sbSQL_WHERE.AppendLine("M_CODE_2.CODE_NAME ")
                sbSQL_WHERE.AppendLine("FROM ")
                ' As in the "01" branch, each join except the final subquery join is closed by its
                ' own ") ", and this run must stay in step with them.
                sbSQL_WHERE.AppendLine("((((((((((((((((( ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE ")
                sbSQL_WHERE.AppendLine("INNER JOIN T_SHINSEIINFO ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                ' Inner join: a '04' application is dropped when no income row shares its
                ' certification ID and serial number.
                sbSQL_WHERE.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN T_STATE_MANAGE ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                sbSQL_WHERE.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                sbSQL_WHERE.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                sbSQL_WHERE.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                sbSQL_WHERE.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                sbSQL_WHERE.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                sbSQL_WHERE.AppendLine(") ")
                ' Category codes '0005' and '0007' select the code lists matched against COURSE
                ' and SCHOOL_SYU; as inner joins, they drop a base row whose value has no code
                ' entry.
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
                sbSQL_WHERE.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
                sbSQL_WHERE.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                sbSQL_WHERE.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                sbSQL_WHERE.AppendLine(") ")

                ' SETVALUE8 of the current application points, by serial number, at an earlier
                ' application of the same person, and that application's state-management row
                ' supplies the year tested in WHERE.
                sbSQL_WHERE.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")

                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")

                '過去の開催期間の申請を申請情報テーブルから取得します
                sbSQL_WHERE.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
                ' SETVALUE7 plays the same role for the earlier application whose KIKAN_KBN is
                ' compared in WHERE, and the two joins below bring in its income row and its year.
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")
                sbSQL_WHERE.AppendLine(") ")

                '承認済み案件の取得
                sbSQL_WHERE.AppendLine("LEFT JOIN ")
                ' The subquery lists approved ('2') '01' applications and is matched on
                ' certification ID and school serial number; several matches would repeat the
                ' outer row.
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("SELECT ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")

                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO.SETVALUE ")
                sbSQL_WHERE.AppendLine("FROM ")
                sbSQL_WHERE.AppendLine("T_SHINSEIINFO ")
                sbSQL_WHERE.AppendLine("WHERE ")
                sbSQL_WHERE.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")

                sbSQL_WHERE.AppendLine(") AS T_SHINSEIINFO_JUKYU ")
                sbSQL_WHERE.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_JUKYU.CERTIFICATION_ID) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_SHINSEIINFO_JUKYU.SCHOOL_SERIAL_NUMBER) ")

                sbSQL_WHERE.AppendLine("WHERE ")
                sbSQL_WHERE.AppendLine("( ")

                ' Same location filters as the "01" branch with quotes doubled the same way, but
                ' this branch has no credit-flag filter.
                sbSQL_WHERE.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString().Replace("'", "''") & "') ")

                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString().Replace("'", "''") & "') ")
                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString().Replace("'", "''") & "') ")
                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString().Replace("'", "''") & "') ")

                sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' param1(5) equals "04" here, so SYORI_KBN is always filtered to '04'.
                If Not (String.IsNullOrEmpty(param1(5).ToString())) Then
                    sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString().Replace("'", "''") & "') ")
                End If
                If (param2 = True) Then
                    sbSQL_WHERE.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString().Replace("'", "''") & "') ")
                End If
                ' The main application must be an approved ('2') '04' application.
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                sbSQL_WHERE.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")

                sbSQL_WHERE.AppendLine("AND ")

                sbSQL_WHERE.AppendLine("( ")

                sbSQL_WHERE.AppendLine("( ")

                ' Two cases are accepted, chosen by SETVALUE5. When it is null or empty, the row
                ' is kept if there is no SETVALUE8 application or if that application's year
                ' differs from the processing year. A SETVALUE5 other than empty or '1' fits
                ' neither case and is excluded.
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
                sbSQL_WHERE.AppendLine("AND ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NULL) ")
                sbSQL_WHERE.AppendLine("OR ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
                ' If the SETVALUE8 application exists but has no state-management row, the year is
                ' null, the comparison is unknown and the row is excluded.
                sbSQL_WHERE.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR <> '" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("OR")

                sbSQL_WHERE.AppendLine("( ")

                ' When SETVALUE5 is '1', the row is kept unless the SETVALUE7 application lies in
                ' the processing year and has the same KIKAN_KBN as this application's income row.
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
                sbSQL_WHERE.AppendLine("AND ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NULL) ")
                sbSQL_WHERE.AppendLine("OR ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
                sbSQL_WHERE.AppendLine("AND ")
                ' Example: an earlier application in the processing year with equal KIKAN_KBN
                ' gives NOT(true AND true), false, so the row is excluded; with a different
                ' KIKAN_KBN it is NOT(true AND false), true, and the row is kept.
                sbSQL_WHERE.AppendLine("NOT" & " ( ")
                sbSQL_WHERE.AppendLine("(T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
                sbSQL_WHERE.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")

                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine(") ")

                ' Drops applications whose matching approved '01' application has SETVALUE '99'. A
                ' missing match keeps the row, while a match with a null SETVALUE makes the
                ' comparison unknown and drops it.
                sbSQL_WHERE.AppendLine("AND ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NULL) ")
                sbSQL_WHERE.AppendLine("OR ")
                sbSQL_WHERE.AppendLine("( ")
                sbSQL_WHERE.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NOT NULL) ")
                sbSQL_WHERE.AppendLine("AND (T_SHINSEIINFO_JUKYU.SETVALUE <> '99') ")
                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine("AND ")
                sbSQL_WHERE.AppendLine("( ")
                ' Only income rows with KASAN_KBN '2' to '5' are printed, so '1' and any other
                ' value are excluded.
                sbSQL_WHERE.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")

                sbSQL_WHERE.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
                sbSQL_WHERE.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
                sbSQL_WHERE.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
                sbSQL_WHERE.AppendLine(") ")

                sbSQL_WHERE.AppendLine(") ")
                sbSQL_WHERE.AppendLine("ORDER BY ")
                sbSQL_WHERE.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                sbSQL_WHERE.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            End If

        Catch ex As Exception
            ' Any exception is passed on to the caller, so no partial statement is returned.
            Throw (ex)
        End Try
        ' The caller receives the builder itself, which is empty when the category is neither "01"
        ' nor "04".
        Return sbSQL_WHERE
    End Function
End Class
