' Builds the SQL text for a report query, one row per CERTIFICATION_ID, choosing between two query
' shapes by the SYORI_KBN value held in param1(5): "01" or "04". Both shapes join the T_JKSDAITYO
' ledger, application, state-management and master tables. Both return twelve processing-year
' amount and state columns plus three following-year ones renamed as slots 13 to 15. Both filter
' on TDFK_ID, SCHOOL_SYU, SCHOOL_ID, COURSE and the processing year, and sort by state-management
' serial number, then CERTIFICATION_ID. Filter values come from the shared param1 and param2
' members and the year from clsDefine._intShoriNendo, so these must be set before the call.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports GrapeCity.ActiveReports.PageReportModel
Imports System.Text

Partial Public Class clsReportcommon


#Region "コスモスシステム用"


#Region "SQLの定義 add info PDF cosmos 2017/03/14"


    ''' <summary>承認情報帳票SQL作成</summary>
    ''' <param name="strKey">都道府県ID</param>
    ''' <param name="strKey2">学校種</param>
    ''' <returns>作成SQL</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL_47_Kyotu(ByVal strKey As String, ByVal strKey2 As String) As StringBuilder
        Dim strSQL As New StringBuilder
        ' The builder is bound to the function's return value before any text is added, so the
        ' branches fill the very instance that is returned; when param1(5) is neither "01" nor
        ' "04", nothing is appended and an empty builder comes back.
        getPrintSQL_47_Kyotu = strSQL
        Try
            ' Only the exact strings "01" and "04" select a branch; a Nothing element or a param1
            ' too short to have index 5 throws here instead.
            If param1(5).ToString = "01" Then
                '処理区分
                strSQL.AppendLine("SELECT ")
                ' Name and document-number columns come from the base ledger, while start month,
                ' decision day and SETVALUE5/6 come from the '04' application aliased
                ' SHINSEI_SYUNYU, not from the '01' application that the WHERE clause filters.
                strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                strSQL.AppendLine("SHINSEI_SYUNYU.START_YM, ")
                strSQL.AppendLine("SHINSEI_SYUNYU.DECIDE_DAY, ")
                strSQL.AppendLine("SHINSEI_SYUNYU.SETVALUE5, ")
                strSQL.AppendLine("SHINSEI_SYUNYU.SETVALUE6, ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                Dim intNo As Integer
                ' Appends the processing-year columns in pairs, so the list runs TOTAL_AMOUNT_1,
                ' JUKYU_STATE_1, TOTAL_AMOUNT_2 and so on to JUKYU_STATE_12; every line ends in a
                ' comma, so another column must follow the loops.
                For intNo = 1 To 12
                    strSQL.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & intNo.ToString & ", ")
                    strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & intNo.ToString & ", ")
                Next

                Dim intNo2 As Integer
                For intNo2 = 1 To 3
                    ' Following-year rows expose their first three slots under new names: with
                    ' intNo2 = 2 the line reads T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_2 AS
                    ' TOTAL_AMOUNT_14, so the result holds slots 1 to 15 without clashing with the
                    ' processing-year names.
                    strSQL.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" & intNo2.ToString & " AS TOTAL_AMOUNT_" & (intNo2 + 12).ToString & ", ")
                    strSQL.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" & intNo2.ToString & " AS JUKYU_STATE_" & (intNo2 + 12).ToString & ", ")
                Next
                strSQL.AppendLine("M_TDFK.TDFK_NAME, ")
                strSQL.AppendLine("M_TDFK.CHIJI, ")
                strSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
                strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
                strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
                ' Last select column, written without a trailing comma so FROM can follow
                ' directly.
                strSQL.AppendLine("T_STATE_MANAGE.TARGET_YEAR ")

                strSQL.AppendLine("FROM ")
                ' One opening parenthesis per join after the first: this branch has eleven joins
                ' and ten parentheses, each closed by a ') ' line after a join's ON clause, so
                ' adding or removing a join means changing this count to keep the nesting
                ' balanced.
                strSQL.AppendLine("(((((((((( ")

                strSQL.AppendLine("T_JKSDAITYO_BASE ")
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine(") ")
                ' T_STATE_MANAGE is reached only through the application's SCHOOL_SERIAL_NUMBER,
                ' so the WHERE filters on T_STATE_MANAGE also decide which applications, and thus
                ' which certifications, appear.
                strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")


                ' Second copy of T_SHINSEIINFO for the '04' application of the same certification
                ' at the same school serial number; as an inner join it drops a certification
                ' without such an application, and two such applications give two output rows.
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO AS SHINSEI_SYUNYU ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=SHINSEI_SYUNYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_STATE_MANAGE.SERIAL_NUMBER=SHINSEI_SYUNYU.SCHOOL_SERIAL_NUMBER) ")
                strSQL.AppendLine("AND ((SHINSEI_SYUNYU.APPLY_KUBUN)='04') ")
                strSQL.AppendLine(") ")
                ' The income row must match both the certification and the '04' application's
                ' serial number; an application with no income record removes the row.
                strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
                strSQL.AppendLine("ON (SHINSEI_SYUNYU.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (SHINSEI_SYUNYU.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")


                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
                strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")

                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
                ' The founder is matched within the school's prefecture as well as by KBN and ID.
                ' The '04' branch matches the same way.
                strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
                strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")

                strSQL.AppendLine(") ")
                ' Left joins keep a certification that has no detail or state row for the year;
                ' its amount and state columns then come back NULL.
                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
                ' The year test sits in the ON clause rather than in WHERE, which is what keeps
                ' the join outer; in WHERE it would discard rows whose detail is missing.
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")


                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
                ' Same tables one year later: with a processing year of 2019, these joins match
                ' TARGET_YEAR '2020'.
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")



                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("( ")

                ' Each text value has its single quotes doubled before it is placed between
                ' quotes, so ab'c is written as 'ab''c'; param1(0) to param1(3) supply TDFK_ID,
                ' SCHOOL_SYU, SCHOOL_ID and COURSE in that order.
                strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
                ' CREDIT_FLAG is filtered only when param1(6) is non-empty, so an empty value
                ' leaves every flag in; the "04" branch never reads param1(6).
                If String.IsNullOrEmpty(param1(6).ToString) = False Then

                    '2019/02/06 ダウンロード不可時の呼び出し条件変更 開始
                    strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG)='" & param1(6).ToString.Replace("'", "''") & "') ")
                    '2019/02/06 ダウンロード不可時の呼び出し条件変更 終了
                End If

                ' Inside this branch param1(5) is "01", so this test always passes and adds
                ' SYORI_KBN = '01'.
                If String.IsNullOrEmpty(param1(5).ToString) = False Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString.Replace("'", "''") & "') ")
                End If
                ' When param2 is true, the query narrows to the one state-management serial number
                ' in param1(4); otherwise every serial number that passes the other filters is
                ' returned.
                If param2 Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "') ")
                End If

                '2019/02/05 総額　表示順変更対応　開始
                strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
                ' The primary T_SHINSEIINFO row must be an '01' application with STATUS '3' and
                ' SETVALUE '2'; a certification whose only applications fail these tests yields no
                ' row.
                strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.SETVALUE)='2') ")
                '2019/02/05 総額　表示順変更対応　終了

                strSQL.AppendLine(") ")
                ' Rows are grouped by state-management serial number and ordered by certification
                ' within each group.
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            ElseIf param1(5).ToString = "04" Then
                '処理区分
                strSQL.AppendLine("SELECT ")
                ' Here the application columns come from T_SHINSEIINFO itself, which the WHERE
                ' clause limits to '04' applications; SETVALUE9/10 are added, and TARGET_YEAR
                ' comes before the amount columns instead of last.
                strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
                strSQL.AppendLine("T_SHINSEIINFO.START_YM, ")
                strSQL.AppendLine("T_SHINSEIINFO.DECIDE_DAY, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE5, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE6, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
                strSQL.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
                ' Same column sequence as the "01" branch, giving slots 1 to 15.
                Dim intNo As Integer
                For intNo = 1 To 12
                    strSQL.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & intNo.ToString & ", ")
                    strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & intNo.ToString & ", ")
                Next
                Dim intNo2 As Integer
                For intNo2 = 1 To 3
                    strSQL.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" & intNo2.ToString & " AS TOTAL_AMOUNT_" & (intNo2 + 12).ToString & ", ")
                    strSQL.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" & intNo2.ToString & " AS JUKYU_STATE_" & (intNo2 + 12).ToString & ", ")
                Next
                strSQL.AppendLine("M_TDFK.TDFK_NAME, ")
                strSQL.AppendLine("M_TDFK.CHIJI, ")
                strSQL.AppendLine("M_TDFK.CHIJI_NAME, ")
                strSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")

                ' The SHIRITSU and KOURITSU name and telephone columns are returned only by this
                ' branch.
                strSQL.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
                strSQL.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
                strSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
                strSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")


                strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
                strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
                strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
                strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
                strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
                strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")
                ' Both code lookups return a CODE_NAME column: the first for COURSE, the second
                ' for SCHOOL_SYU, per the joins below.
                strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
                strSQL.AppendLine("M_CODE_2.CODE_NAME ")

                strSQL.AppendLine("FROM ")
                ' Seventeen opening parentheses for the eighteen joins below (seventeen tables and
                ' one derived table); each is closed after its ON clause, except for the last
                ' join.
                strSQL.AppendLine("((((((((((((((((( ")

                strSQL.AppendLine("T_JKSDAITYO_BASE ")
                strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
                strSQL.AppendLine(") ")


                ' Income row of this same '04' application, matched on certification and
                ' application serial number; its KASAN_KBN and KIKAN_KBN drive the filters at the
                ' end.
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


                ' Inner joins on M_CODE, using CATEGORY_CODE '0005' for COURSE and '0007' for
                ' SCHOOL_SYU; a value with no entry in its category drops the row, and duplicate
                ' entries duplicate it.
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
                strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
                strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
                strSQL.AppendLine(") ")
                ' T_SHINSEIINFO_LAST is the application whose SERIAL_NUMBER equals this
                ' application's SETVALUE8, and T_STATE_MANAGE_LAST supplies its year; both stay
                ' NULL when SETVALUE8 matches nothing.
                strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
                strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
                strSQL.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
                strSQL.AppendLine(") ")
                ' In the same way, T_SHINSEIINFO_LAST_KIKAN is found through SETVALUE7, with its
                ' own income row and state-management year, for the KIKAN_KBN test in WHERE.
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

                ' Derived table of '01' applications with STATUS '3', matched on certification and
                ' school serial number so WHERE can test its SETVALUE; with no match, its columns
                ' are NULL. No closing parenthesis follows because this is the last join.
                strSQL.AppendLine("LEFT JOIN ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("SELECT ")
                strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
                strSQL.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
                strSQL.AppendLine("T_SHINSEIINFO.SETVALUE ")
                strSQL.AppendLine("FROM ")
                strSQL.AppendLine("T_SHINSEIINFO ")
                strSQL.AppendLine("WHERE ")
                strSQL.AppendLine("((T_SHINSEIINFO.STATUS)='3') ")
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
                ' Always passes here, because param1(5) is "04".
                If String.IsNullOrEmpty(param1(5).ToString) = False Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SYORI_KBN)='" & param1(5).ToString.Replace("'", "''") & "') ")
                End If
                ' Same optional serial-number filter as in the "01" branch.
                If param2 Then
                    strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "') ")
                End If


                ' Unlike the "01" branch, the primary application is the '04' one, and neither
                ' SETVALUE nor CREDIT_FLAG is tested on it.
                strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")

                'add start 20170714 CommentNo.48
                strSQL.AppendLine("AND ")
                ' A row passes this block in one of two ways. When SETVALUE5 is NULL or empty,
                ' there must be either no application under SETVALUE8 or one whose
                ' state-management year differs from the processing year; if that application
                ' exists but has no state-management row, the <> test is unknown and the row is
                ' dropped. Any SETVALUE5 other than empty, NULL or '1' fails the whole block.
                strSQL.AppendLine("( ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NULL) ")
                strSQL.AppendLine("OR ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
                strSQL.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR <> '" & clsDefine._intShoriNendo & "') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine("OR")
                strSQL.AppendLine("( ")
                ' With SETVALUE5 = '1', the row is removed when the SETVALUE7 application is in
                ' the processing year and shares this KIKAN_KBN: for year 2019, such a 2019
                ' application with an equal KIKAN_KBN removes the row, while a different KIKAN_KBN
                ' or year 2018 keeps it. A NULL year or KIKAN_KBN drops the row unless the other
                ' comparison is false.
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
                ' Keeps the row when no '01' application with STATUS '3' matches, or when that
                ' application's SETVALUE is not '99'; a NULL SETVALUE fails the <> test and drops
                ' the row.
                strSQL.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NULL) ")
                strSQL.AppendLine("OR ")
                strSQL.AppendLine("( ")
                strSQL.AppendLine("(T_SHINSEIINFO_JUKYU.CERTIFICATION_ID IS NOT NULL) ")
                strSQL.AppendLine("AND (T_SHINSEIINFO_JUKYU.SETVALUE <> '99') ")
                strSQL.AppendLine(") ")
                strSQL.AppendLine(") ")

                'add end 20170714 CommentNo.48


                strSQL.AppendLine("AND ")
                strSQL.AppendLine("( ")
                ' Only income rows with KASAN_KBN '2' to '5' are reported; '1', any other value
                ' and NULL are excluded.
                strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
                strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
                strSQL.AppendLine(") ")


                strSQL.AppendLine(") ")
                strSQL.AppendLine("ORDER BY ")
                strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
                strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
            End If


        Catch ex As Exception
            ' Passes any failure to the caller, such as an index past the end of param1 or a
            ' Nothing element, so a failed build returns no SQL text.
            Throw ex
        End Try
    End Function


#End Region

#End Region

End Class
