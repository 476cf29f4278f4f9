' Builds the SQL text for a bulk report of certified persons at one school and returns it in a
' StringBuilder for the caller to run. The query shape depends on param1.Item(5): "01" gives one
' form, "04" gives a longer one with prefecture, founder and code-name columns. Both forms join
' the ledger base table to application, state-management and school master tables. Both return the
' processing year's TOTAL_AMOUNT_1–12 plus the next year's first three months, and sort by
' state-management serial and then certification ID. Filter values come from param1, param2 and
' clsDefine._intShoriNendo, which the method reads but does not receive as arguments.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Imports System.Text


Partial Public Class clsReportcommon

#Region "34_Kyotu"
    '------------------------------------------------------------------------------------------------------------------------ 
    Public Shared Function getPrintSQL_46_Kyotu(ByVal strKey As String, ByVal strKey2 As String) As StringBuilder

        ' If param1.Item(5) is neither "01" nor "04", no branch runs and this empty builder is
        ' returned as is, so the caller gets empty SQL text.
        Dim _sb As New StringBuilder

        Try
            ' The branch is chosen by exact string match. A value such as "1" or " 01" selects
            ' neither branch.
            If param1.Item(5).ToString = "01" Then  '執行（番号付与・交付）
                _sb.AppendLine("SELECT ")
                _sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                _sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                ' SHINSEI_SYUNYU is the APPLY_KUBUN '04' application joined below. These three
                ' date columns come from it and not from the '01' application that T_SHINSEIINFO
                ' holds in this branch.
                _sb.AppendLine("SHINSEI_SYUNYU.START_YM, ") '認定年月
                _sb.AppendLine("SHINSEI_SYUNYU.SETVALUE5, ") '休止年月
                _sb.AppendLine("SHINSEI_SYUNYU.SETVALUE6, ") '復帰年月
                _sb.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                For i As Integer = 1 To 12
                    _sb.AppendLine("T_JKSDAITYO_DETAIL." & "TOTAL_AMOUNT_" & i.ToString & ", ")
                Next
                For i As Integer = 1 To 3
                    ' The next year's months 1–3 are renamed to follow the current year's twelve.
                    ' For example, next-year TOTAL_AMOUNT_2 becomes TOTAL_AMOUNT_14, so the report
                    ' sees one run of 15 monthly columns. These are null when no next-year detail
                    ' row exists.
                    _sb.AppendLine("T_JKSDAITYO_DETAIL_NEXT." & "TOTAL_AMOUNT_" & i.ToString & " AS TOTAL_AMOUNT_" & (i + 12).ToString & ", ")
                Next
                _sb.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
                _sb.AppendLine("T_STATE_MANAGE.TARGET_YEAR AS TARGET_YEAR_HEAD, ") '当該年度(ヘッド用)
                _sb.AppendLine("M_SCHOOL.SCHOOL_NAME ")
                _sb.AppendLine("FROM ")
                ' There are ten opening parentheses, one for each join that is closed by ") "
                ' below; the last join stays unwrapped. Adding or removing a join means changing
                ' this count, or the statement will not parse.
                _sb.AppendLine("(((((((((( ")
                _sb.AppendLine("T_JKSDAITYO_BASE ")
                _sb.AppendLine("INNER JOIN T_SHINSEIINFO ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN T_STATE_MANAGE ")
                _sb.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                ' T_SHINSEIINFO is referenced a second time under this alias. The main
                ' T_SHINSEIINFO is held to APPLY_KUBUN '01' by the WHERE clause, while this copy
                ' picks the '04' application of the same person in the same school serial. A
                ' person with no such '04' row is dropped by this INNER JOIN.
                _sb.AppendLine("INNER JOIN T_SHINSEIINFO AS SHINSEI_SYUNYU ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=SHINSEI_SYUNYU.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_STATE_MANAGE.SERIAL_NUMBER=SHINSEI_SYUNYU.SCHOOL_SERIAL_NUMBER) ")
                _sb.AppendLine("AND ((SHINSEI_SYUNYU.APPLY_KUBUN)='04') ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                _sb.AppendLine("ON (SHINSEI_SYUNYU.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (SHINSEI_SYUNYU.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                _sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                _sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                _sb.AppendLine(") ")
                ' No column of M_TDFK or M_SCL_SETTISYA is selected in this branch. As INNER JOINs
                ' they still drop any school whose prefecture or founder master row is missing.
                _sb.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                _sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                _sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                _sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                _sb.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                _sb.AppendLine(") ")
                ' The detail table is LEFT JOINed, so a person with no detail row for the
                ' processing year is still listed, with null ALL_TOTAL and monthly totals.
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ") '当該年度
                _sb.AppendLine(") ")
                '次年度の事業所確定額を取得するために、同じテーブルを2重に参照している
                '次年度のレコードがある者に対し、確定額を取得するデータを複製する。
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                ' In VB, + binds before &, so the year is incremented before it is joined into the
                ' text. With a processing year of 30, this compares TARGET_YEAR with '31'.
                _sb.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ") '翌年度
                _sb.AppendLine(") ")

                '2017/01/23 18年度新規対応 start
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ") '翌年度
                _sb.AppendLine("WHERE ")
                _sb.AppendLine("( ")
                ' Each param1 value has its single quotes doubled so that it stays inside its SQL
                ' literal. For example, a value O'X is written as 'O''X'. Items 0–3 must match the
                ' state-management row's prefecture, school kind, school ID and course.
                _sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1.Item(0).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1.Item(1).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1.Item(2).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1.Item(3).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                ' The CREDIT_FLAG filter is only added when param1.Item(6) is non-empty, and it
                ' exists only in this branch. An empty value lists every flag.
                If String.IsNullOrEmpty(param1.Item(6).ToString) = False Then
                    _sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1.Item(6).ToString.Replace("'", "''") & "') ")
                End If
                ' Inside this branch Item(5) is already "01", so this condition always holds and
                ' rows are limited to SYORI_KBN '01'.
                If String.IsNullOrEmpty(param1.Item(5).ToString) = False Then
                    _sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1.Item(5).ToString.Replace("'", "''") & "') ")
                End If
                ' When param2 is True, the result narrows to the single state-management serial in
                ' param1.Item(4). Otherwise, every serial that matches the school and year keys is
                ' included.
                If param2 = True Then
                    _sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1.Item(4).ToString.Replace("'", "''") & "') ")
                End If
                ' These three conditions require the joined T_SHINSEIINFO row to be an APPLY_KUBUN
                ' '01' application with STATUS '2' and SETVALUE '2'.
                _sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                _sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                _sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2') ")
                '2017/01/23 18年度新規対応 ens

                If String.IsNullOrEmpty(strKey.ToString) = False AndAlso strKey.ToString = "1" Then  '復帰の場合
                    _sb.AppendLine("AND ((SHINSEI_SYUNYU.SETVALUE5)='1') ")

                    '2017/04/25 18年度新規対応 start
                    If String.IsNullOrEmpty(strKey2.ToString) = False Then
                        _sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KIKAN_KBN)='" & strKey2.ToString.Replace("'", "''") & "') ")
                    End If
                    '2017/04/25 18年度新規対応 end

                Else
                    _sb.AppendLine("AND ")
                    _sb.AppendLine("( ")
                    _sb.AppendLine("(SHINSEI_SYUNYU.SETVALUE5 IS NULL) ")
                    _sb.AppendLine("OR ")
                    _sb.AppendLine("(SHINSEI_SYUNYU.SETVALUE5='') ")
                    _sb.AppendLine(") ")
                End If
                ' This closes the parenthesis opened right after WHERE, so all conditions above
                ' are combined with AND.
                _sb.AppendLine(") ")

                _sb.AppendLine("ORDER BY ")
                _sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                ' The trailing semicolon ends the statement. Nothing can be appended after the
                ' ORDER BY without removing it.
                _sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            ElseIf param1.Item(5).ToString = "04" Then '執行（請求）

                ' In this branch the plain T_SHINSEIINFO is the APPLY_KUBUN '04' application, as
                ' set in the WHERE clause. There is no separate '04' alias here, unlike the "01"
                ' branch.
                _sb.AppendLine("SELECT ")
                _sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                _sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                _sb.AppendLine("T_SHINSEIINFO.START_YM, ") '認定年月
                _sb.AppendLine("T_SHINSEIINFO.SETVALUE5, ") '休止年月
                _sb.AppendLine("T_SHINSEIINFO.SETVALUE6, ") '復帰年月
                _sb.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
                _sb.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                For i As Integer = 1 To 12
                    _sb.AppendLine("T_JKSDAITYO_DETAIL." & "TOTAL_AMOUNT_" & i.ToString & ", ")
                Next
                For i As Integer = 1 To 3
                    _sb.AppendLine("T_JKSDAITYO_DETAIL_NEXT." & "TOTAL_AMOUNT_" & i.ToString & " AS TOTAL_AMOUNT_" & (i + 12).ToString & ", ")
                Next
                _sb.AppendLine("M_TDFK.TDFK_NAME, ")
                _sb.AppendLine("M_TDFK.CHIJI, ")
                _sb.AppendLine("M_TDFK.CHIJI_NAME, ")
                _sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ") '学校法人目録にある「〇教委事務局 」に印字する情報を取得。
                _sb.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ") '学校法人目録にある「〇私担当」に印字する情報を取得。
                _sb.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ") '学校法人目録にある「〇私担当」・（電話番号）に印字する情報を取得。
                _sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ") '学校法人目録にある「〇公教委担当者」に印字する情報を取得。
                _sb.AppendLine("M_TDFK.KOURITSU_TEL_NO, ") '学校法人目録にある「〇公教委担当者」・（電話番号）に印字する情報を取得。
                _sb.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                _sb.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                _sb.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                _sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                _sb.AppendLine("M_SCHOOL.YAKUSYOKU, ")
                _sb.AppendLine("M_SCHOOL.DAIHYOSYA, ")
                ' Both code-master joins expose a column named CODE_NAME. The first is the course
                ' name (category '0005') and the second the school-kind name (category '0007'), so
                ' their order in this list decides which is which by position.
                _sb.AppendLine("M_CODE_1.CODE_NAME, ")
                _sb.AppendLine("M_CODE_2.CODE_NAME, ")
                _sb.AppendLine("T_STATE_MANAGE.TARGET_YEAR AS TARGET_YEAR_HEAD ")
                _sb.AppendLine("FROM ")
                ' There are seventeen opening parentheses, matching the seventeen joins that each
                ' end with ") ". The final derived-table join is left unwrapped.
                _sb.AppendLine("((((((((((((((((( ")
                _sb.AppendLine("T_JKSDAITYO_BASE ")
                _sb.AppendLine("INNER JOIN T_SHINSEIINFO ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                _sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN T_STATE_MANAGE ")
                _sb.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                _sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                _sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                _sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                _sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                _sb.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                _sb.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                _sb.AppendLine(") ")
                ' These are INNER JOINs, so a person whose course or school kind has no entry in
                ' the matching code category is left out of the report.
                _sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
                _sb.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
                _sb.AppendLine(") ")
                _sb.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
                _sb.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ") '当該年度
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ") '翌年度
                _sb.AppendLine(") ")

                '2017/01/23 18年度新規対応 start
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                _sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                _sb.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ") '翌年度
                _sb.AppendLine(") ")

                '2015/01/22 15年度新規対応 start
                _sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
                _sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
                _sb.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")

                ' T_SHINSEIINFO_LAST_KIKAN follows SETVALUE7 in the same way and brings its own
                ' income record and state-management row. The filter below reads that income
                ' record's KIKAN_KBN and that state's TARGET_YEAR.
                _sb.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
                _sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
                _sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                _sb.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
                _sb.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")
                _sb.AppendLine(") ")
                '2015/01/22 15年度新規対応 end

                '2017/02/08 18年度新規対応 start
                _sb.AppendLine("LEFT JOIN ")
                _sb.AppendLine("( ")
                _sb.AppendLine("SELECT ")
                _sb.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                _sb.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                _sb.AppendLine("T_SHINSEIINFO.SETVALUE ")
                _sb.AppendLine("FROM ")
                _sb.AppendLine("T_SHINSEIINFO ")
                _sb.AppendLine("WHERE ")
                _sb.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
                _sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                _sb.AppendLine(") AS T_SHINSEIINFO_JUKYU ")
                _sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_JUKYU.CERTIFICATION_ID) ")
                _sb.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_SHINSEIINFO_JUKYU.SCHOOL_SERIAL_NUMBER) ")
                '2017/02/08 18年度新規対応 end

                _sb.AppendLine("WHERE ")
                _sb.AppendLine("( ")
                _sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1.Item(0).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1.Item(1).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1.Item(2).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1.Item(3).ToString.Replace("'", "''") & "') ")
                _sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                ' As in the other branch, Item(5) is "04" here, so this always adds SYORI_KBN
                ' '04'.
                If String.IsNullOrEmpty(param1.Item(5).ToString) = False Then
                    _sb.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1.Item(5).ToString.Replace("'", "''") & "') ")
                End If
                If param2 = True Then
                    _sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1.Item(4).ToString.Replace("'", "''") & "') ")
                End If
                _sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                _sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
                '※この後に、印刷対象者の条件がある。
                If String.IsNullOrEmpty(strKey.ToString) = False AndAlso strKey.ToString = "1" Then  '復帰の場合
                    _sb.AppendLine("AND ((T_SHINSEIINFO.SETVALUE5)='1') ")
                    '2017/04/25 18年度新規対応 start
                    If String.IsNullOrEmpty(strKey2.ToString) = False Then
                        _sb.AppendLine("AND ((T_JKSDAITYO_SYUNYU.KIKAN_KBN)='" & strKey2.ToString.Replace("'", "''") & "') ")
                    End If
                    '2017/04/25 18年度新規対応 end
                Else
                    _sb.AppendLine("AND ")
                    _sb.AppendLine("( ")
                    _sb.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL) ")
                    _sb.AppendLine("OR ")
                    _sb.AppendLine("(T_SHINSEIINFO.SETVALUE5='') ")
                    _sb.AppendLine(") ")
                End If

                '2015/01/22 15年度新規対応 start
                _sb.AppendLine("AND ")
                _sb.AppendLine("( ")

                '1)前年度の申請が無い者
                '一旦、(休止の申請が無 かったものとする)
                _sb.AppendLine("( ")
                _sb.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
                _sb.AppendLine("AND ")
                _sb.AppendLine("( ")

                'a)前年度の申請が無い
                _sb.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NULL) ")
                _sb.AppendLine("OR ")

                'b)処理年度の前年度に該当する申請があるが年度が違う
                _sb.AppendLine("( ")
                _sb.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
                ' For example, with a processing year of 30, a linked application whose state
                ' TARGET_YEAR is '30' fails this test, and that person is excluded from the first
                ' alternative.
                _sb.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR <> '" & clsDefine._intShoriNendo & "') ")
                _sb.AppendLine(") ")

                _sb.AppendLine(") ")
                _sb.AppendLine(") ")


                _sb.AppendLine("OR")

                '2)前年度に休止の申請がある者
                _sb.AppendLine("( ")

                '1-休止 の申請がある者(復帰の場合は1ではない)
                _sb.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
                _sb.AppendLine("AND ")
                _sb.AppendLine("( ")

                '処理年度内に復帰申請がない
                _sb.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NULL) ")
                _sb.AppendLine("OR ")
                _sb.AppendLine("( ")

                _sb.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
                _sb.AppendLine("AND ")
                _sb.AppendLine("NOT ( ")
                '処理年度内に復帰申請があり、処理年度に復帰していないもの
                _sb.AppendLine("(T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
                _sb.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
                _sb.AppendLine(") ")
                _sb.AppendLine(") ")

                _sb.AppendLine(") ")
                _sb.AppendLine(") ")
                _sb.AppendLine(") ")
                '2015/01/22 15年度新規対応 end

                '2017/02/08 18年度新規対応 start
                _sb.AppendLine("AND ")
                _sb.AppendLine("( ")
                ' A person is kept when there is no matching '01' application, or when every
                ' matching one has a SETVALUE other than '99'. A '99' match removes that joined
                ' row.
                _sb.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NULL) ")
                _sb.AppendLine("OR ")
                _sb.AppendLine("( ")
                _sb.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NOT NULL) ")
                _sb.AppendLine("AND (T_SHINSEIINFO_JUKYU.SETVALUE <> '99') ")
                _sb.AppendLine(") ")
                _sb.AppendLine(") ")
                '2017/02/08 18年度新規対応 end

                '加算区分(請求書の加算(別紙明細)の印刷は、29年度施行の加算区分のみを対象)
                _sb.AppendLine("AND ")
                _sb.AppendLine("( ")
                ' Only income records with KASAN_KBN '2' through '5' are listed. Any other value,
                ' including null, excludes the row.
                _sb.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
                _sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
                _sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
                _sb.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
                _sb.AppendLine(") ")

                ' This closes the parenthesis opened after WHERE, so the person, '99' and
                ' KASAN_KBN conditions all combine with the school and year keys.
                _sb.AppendLine(") ")

                _sb.AppendLine("ORDER BY ")
                _sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                _sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            End If
        Catch ex As Exception
            ' Any error raised while the text is being built is passed to the caller, so no partly
            ' built SQL is returned.
            Throw ex
        End Try

        ' The caller receives the builder itself and must call ToString on it before running the
        ' query.
        Return _sb
    End Function
#End Region
End Class
