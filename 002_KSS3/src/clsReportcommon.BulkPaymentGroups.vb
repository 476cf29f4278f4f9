' Builds the text of a SELECT DISTINCT query that returns the distinct pairs of SETVALUE5 and
' KIKAN_KBN for one school selection, sorted by both. getPrintSQL_46_Kyotu_Distinct takes no
' arguments. It reads its filters from param1 and param2 and the processing year from
' clsDefine._intShoriNendo, so these must be set before the call. The value in param1(5) picks one
' of two query shapes, "01" or "04", and both filter by the prefecture, school type, school and
' course in param1(0) to param1(3). The caller gets the StringBuilder back and runs its text.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.SectionReportModel
Imports GrapeCity.ActiveReports.Document

Partial Public Class clsReportcommon

    ''' <summary>
    ''' The result is a StringBuilder, not a string. When param1(5) holds neither "01" nor "04", no
    ''' branch appends anything and the builder comes back empty, so callers must be ready for empty
    ''' text.
    ''' </summary>
    Public Shared Function getPrintSQL_46_Kyotu_Distinct() As System.Text.StringBuilder

        Dim strSQL As New System.Text.StringBuilder

        Try

            ' param1(5) picks the query shape and is reused below as the SYORI_KBN filter value,
            ' so the chosen branch and that filter always agree.
            If param1(5).ToString = "01" Then

                '44:【48未】未入力一覧

                strSQL.AppendLine("SELECT DISTINCT ")
                ' The grouping values come from the second T_SHINSEIINFO alias, the APPLY_KUBUN
                ' '04' row. The main alias is limited to APPLY_KUBUN '01' by the WHERE clause.
                strSQL.AppendLine("IFNULL(SHINSEI_SYUNYU.SETVALUE5,'') AS SETVALUE5, ")
                ' KIKAN_KBN is exposed only when SETVALUE5 is '1' and is blanked otherwise, so
                ' DISTINCT folds those rows together. Example: ('', 'A') and ('', 'B') both become
                ' ('', ''), while ('1', 'A') and ('1', 'B') stay as two rows.
                strSQL.AppendLine("CASE WHEN IFNULL(SHINSEI_SYUNYU.SETVALUE5,'')='1' THEN T_JKSDAITYO_SYUNYU.KIKAN_KBN ELSE '' END AS KIKAN_KBN ")
                strSQL.AppendLine("FROM ")

                ' These opening parentheses are matched by the ") " lines that follow the joins,
                ' so adding or removing a join means adjusting this run as well.
                strSQL.AppendLine("(((((((((( ")
                strSQL.AppendLine("T_JKSDAITYO_BASE ")
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")
                ' This alias ties an APPLY_KUBUN '04' record to the same certification and the
                ' same state-management serial as the main record. Because the join is inner, a
                ' certification without such a record drops out entirely.
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO AS SHINSEI_SYUNYU ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=SHINSEI_SYUNYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_STATE_MANAGE.SERIAL_NUMBER=SHINSEI_SYUNYU.SCHOOL_SERIAL_NUMBER) ")
                strSQL.AppendLine("AND ((SHINSEI_SYUNYU.APPLY_KUBUN)='04') ")
                strSQL.AppendLine(") ")
                ' The income row is matched on both certification ID and the '04' record's own
                ' serial number, so KIKAN_KBN belongs to that specific record.
                strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                strSQL.AppendLine("ON (SHINSEI_SYUNYU.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (SHINSEI_SYUNYU.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                ' The master joins are inner joins, so a row is excluded when its school,
                ' prefecture or SETTISYA codes have no master entry.
                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                ' The processing year is concatenated as text. The next-year joins add 1 before
                ' concatenating, because + binds tighter than &; for example, 2024 gives '2025'.
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")

                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("( ")
                ' Single quotes in each filter value are doubled, so a value A'B becomes 'A''B'
                ' and stays inside the literal.
                strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' The credit-flag filter is optional: an empty param1(6) keeps all flags. The "04"
                ' branch applies no credit-flag filter at all.
                If Not String.IsNullOrEmpty(param1(6).ToString) Then
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString.Replace("'", "''") & "') ")
                End If

                ' In this branch param1(5) is always "01", so this condition always holds and
                ' SYORI_KBN is always restricted to '01'.
                If Not String.IsNullOrEmpty(param1(5).ToString) Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString.Replace("'", "''") & "') ")
                End If

                ' When param2 is true, the list narrows to the single state-management serial in
                ' param1(4). Otherwise it covers every serial for the school, course and year.
                If param2 Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "') ")
                End If

                ' The main T_SHINSEIINFO row must be APPLY_KUBUN '01' with STATUS '2' and SETVALUE
                ' '2'. Together with the '04' join, this keeps only certifications that hold both
                ' records.
                strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2') ")
                strSQL.AppendLine(") ")

                ' Sorting on the output aliases gives the groups a fixed order; a blank SETVALUE5
                ' sorts ahead of '1' under ordinary string ordering.
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("SETVALUE5, ")
                strSQL.AppendLine("KIKAN_KBN; ")

            ElseIf param1(5).ToString = "04" Then

                '54：【57未】未入力一覧

                strSQL.AppendLine("SELECT DISTINCT ")
                ' Here the main T_SHINSEIINFO alias is itself the APPLY_KUBUN '04' record, as the
                ' WHERE clause requires, so the grouping values come straight from it.
                strSQL.AppendLine("IFNULL(T_SHINSEIINFO.SETVALUE5,'') AS SETVALUE5, ")
                strSQL.AppendLine("CASE WHEN IFNULL(T_SHINSEIINFO.SETVALUE5,'')='1' THEN T_JKSDAITYO_SYUNYU.KIKAN_KBN ELSE '' END AS KIKAN_KBN ")
                strSQL.AppendLine("FROM ")
                ' There are seventeen openers, one for each join down to
                ' T_STATE_MANAGE_LAST_KIKAN. The derived-table join after them takes no
                ' parenthesis.
                strSQL.AppendLine("((((((((((((((((( ")
                strSQL.AppendLine("T_JKSDAITYO_BASE ")
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine(") ")
                ' Unlike the "01" branch, the income row hangs directly off the main record,
                ' matched by certification ID and serial number.
                strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                strSQL.AppendLine(") ")

                ' The inner joins to M_CODE under categories '0005' and '0007' drop any row whose
                ' course or school type has no code in that category.
                strSQL.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
                strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
                strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")

                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
                strSQL.AppendLine(") ")

                ' T_SHINSEIINFO_LAST is the record whose SERIAL_NUMBER equals SETVALUE8 of the
                ' main record. Its state-management row supplies the year tested in the first
                ' WHERE case.
                strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
                strSQL.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                ' T_SHINSEIINFO_LAST_KIKAN is found the same way through SETVALUE7. It brings its
                ' own income row and state-management row for the year and KIKAN_KBN comparison in
                ' the second WHERE case.
                strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
                strSQL.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
                strSQL.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")

                ' This derived table holds the STATUS '2', APPLY_KUBUN '01' records for the same
                ' certification and school serial. Several matches repeat output rows, which
                ' DISTINCT folds back into one.
                strSQL.AppendLine("LEFT JOIN ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("T_SHINSEIINFO ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("((T_SHINSEIINFO.STATUS)='2') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                strSQL.AppendLine(") AS T_SHINSEIINFO_JUKYU ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_JUKYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_SHINSEIINFO_JUKYU.SCHOOL_SERIAL_NUMBER) ")

                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")

                strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

                ' Always true here, since param1(5) is "04", so SYORI_KBN is restricted to '04'.
                If Not String.IsNullOrEmpty(param1(5).ToString) Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString.Replace("'", "''") & "') ")
                End If

                If param2 Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "') ")
                End If

                strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")

                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("( ")
                ' First case: SETVALUE5 is blank or NULL, and either no SETVALUE8 record exists or
                ' that record's state year differs from the processing year.
                strSQL.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")

                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NULL) ")
                strSQL.AppendLine("OR ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
                ' If the SETVALUE8 record exists but has no state-management row, TARGET_YEAR is
                ' NULL. The <> test is then unknown and the row is excluded.
                strSQL.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR <> '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("OR")

                strSQL.AppendLine("( ")
                ' Second case: SETVALUE5 is '1', and the SETVALUE7 record is absent or does not
                ' match on both year and period. Example: a SETVALUE7 record in the processing
                ' year with the same KIKAN_KBN excludes the row, while one with a different
                ' KIKAN_KBN or from another year keeps it. Any other SETVALUE5 value fails both
                ' cases and is never listed.
                strSQL.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NULL) ")
                strSQL.AppendLine("OR ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")

                strSQL.AppendLine("AND ")
                strSQL.AppendLine("NOT ( ")
                strSQL.AppendLine("(T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")

                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                ' A row passes when no matching '01' record exists or that record's SETVALUE is
                ' anything but '99'. A NULL SETVALUE makes the <> unknown and drops the row.
                strSQL.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NULL) ")
                strSQL.AppendLine("OR ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NOT NULL) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO_JUKYU.SETVALUE <> '99') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                ' Only income rows with KASAN_KBN '2', '3', '4' or '5' qualify; any other value,
                ' or NULL, is excluded.
                strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("SETVALUE5, ")
                strSQL.AppendLine("KIKAN_KBN; ")

            End If

        Catch ex As Exception
            ' Any exception reaches the caller, such as the one raised when ToString is called on
            ' a Nothing element of param1. No partly built SQL is returned.
            Throw ex
        End Try

        Return strSQL

    End Function

End Class
