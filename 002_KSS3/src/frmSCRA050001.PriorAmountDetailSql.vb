' Builds two SQL statements as text without running them: an INSERT that copies one DataRow of
' amount figures into T_SHINSEIINFO_BEF_KINGAKU_DTL under a given certification ID and serial
' number, and a SELECT that fetches T_JKSDAITYO_SYUNYU rows for a certification ID that come after
' a given target year and period code. Values are spliced into the text by concatenation, with
' inputs first passed through clsDBCommon.RpKg or clsCommon.funcCnvToDBData. The datetime('now',
' 'localtime') calls are SQLite syntax, so the INSERT expects a SQLite database. Neither method
' keeps state between calls, so they can be called in any order.
Option Explicit On

Partial Public Class frmSCRA050001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 日常生活支援加算全額算出履歴明細台帳入力SQL文字列を生成
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfoBefKingakuDtl(ByVal dtRow As DataRow _
                                                             , ByVal strCertificationId As String _
                                                             , ByVal iSerialNo As Integer _
                                                                ) As String
        ' The statement is assembled one line at a time, and the caller receives a single
        ' multi-line string to execute.
        Dim sql As String

        Try

            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("")
            '--------------------------------------------------
            ' 日常生活支援加算全額履歴明細台帳テーブル
            '--------------------------------------------------
            sb.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            ' The column list and the VALUES list below are matched only by position: 73 columns
            ' against 73 values (4 key and flag columns, 12 numbered groups of 5 amounts, 5
            ' totals, 4 audit columns). Adding, removing or reordering a column here needs the
            ' same change at the matching place in VALUES.
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , DELETE_FLG ")
            ' Each numbered group repeats the same five columns in the order FEES, REDUCE, PAY,
            ' ADD, TOTAL. Counting from 1, group n fills columns 5n to 5n+4, so group 1 is columns
            ' 5 to 9 and group 12 is columns 60 to 64.
            sb.AppendLine(" , FEES_AMOUNT_1 ")
            sb.AppendLine(" , REDUCE_AMOUNT_1 ")
            sb.AppendLine(" , PAY_AMOUNT_1 ")
            sb.AppendLine(" , ADD_AMOUNT_1 ")
            sb.AppendLine(" , TOTAL_AMOUNT_1 ")
            sb.AppendLine(" , FEES_AMOUNT_2 ")
            sb.AppendLine(" , REDUCE_AMOUNT_2 ")
            sb.AppendLine(" , PAY_AMOUNT_2 ")
            sb.AppendLine(" , ADD_AMOUNT_2 ")
            sb.AppendLine(" , TOTAL_AMOUNT_2 ")
            sb.AppendLine(" , FEES_AMOUNT_3 ")
            sb.AppendLine(" , REDUCE_AMOUNT_3 ")
            sb.AppendLine(" , PAY_AMOUNT_3 ")
            sb.AppendLine(" , ADD_AMOUNT_3 ")
            sb.AppendLine(" , TOTAL_AMOUNT_3 ")
            sb.AppendLine(" , FEES_AMOUNT_4 ")
            sb.AppendLine(" , REDUCE_AMOUNT_4 ")
            sb.AppendLine(" , PAY_AMOUNT_4 ")
            sb.AppendLine(" , ADD_AMOUNT_4 ")
            sb.AppendLine(" , TOTAL_AMOUNT_4 ")
            sb.AppendLine(" , FEES_AMOUNT_5 ")
            sb.AppendLine(" , REDUCE_AMOUNT_5 ")
            sb.AppendLine(" , PAY_AMOUNT_5 ")
            sb.AppendLine(" , ADD_AMOUNT_5 ")
            sb.AppendLine(" , TOTAL_AMOUNT_5 ")
            sb.AppendLine(" , FEES_AMOUNT_6 ")
            sb.AppendLine(" , REDUCE_AMOUNT_6 ")
            sb.AppendLine(" , PAY_AMOUNT_6 ")
            sb.AppendLine(" , ADD_AMOUNT_6 ")
            sb.AppendLine(" , TOTAL_AMOUNT_6 ")
            sb.AppendLine(" , FEES_AMOUNT_7 ")
            sb.AppendLine(" , REDUCE_AMOUNT_7 ")
            sb.AppendLine(" , PAY_AMOUNT_7 ")
            sb.AppendLine(" , ADD_AMOUNT_7 ")
            sb.AppendLine(" , TOTAL_AMOUNT_7 ")
            sb.AppendLine(" , FEES_AMOUNT_8 ")
            sb.AppendLine(" , REDUCE_AMOUNT_8 ")
            sb.AppendLine(" , PAY_AMOUNT_8 ")
            sb.AppendLine(" , ADD_AMOUNT_8 ")
            sb.AppendLine(" , TOTAL_AMOUNT_8 ")
            sb.AppendLine(" , FEES_AMOUNT_9 ")
            sb.AppendLine(" , REDUCE_AMOUNT_9 ")
            sb.AppendLine(" , PAY_AMOUNT_9 ")
            sb.AppendLine(" , ADD_AMOUNT_9 ")
            sb.AppendLine(" , TOTAL_AMOUNT_9 ")
            sb.AppendLine(" , FEES_AMOUNT_10 ")
            sb.AppendLine(" , REDUCE_AMOUNT_10 ")
            sb.AppendLine(" , PAY_AMOUNT_10 ")
            sb.AppendLine(" , ADD_AMOUNT_10 ")
            sb.AppendLine(" , TOTAL_AMOUNT_10 ")
            sb.AppendLine(" , FEES_AMOUNT_11 ")
            sb.AppendLine(" , REDUCE_AMOUNT_11 ")
            sb.AppendLine(" , PAY_AMOUNT_11 ")
            sb.AppendLine(" , ADD_AMOUNT_11 ")
            sb.AppendLine(" , TOTAL_AMOUNT_11 ")
            sb.AppendLine(" , FEES_AMOUNT_12 ")
            sb.AppendLine(" , REDUCE_AMOUNT_12 ")
            sb.AppendLine(" , PAY_AMOUNT_12 ")
            sb.AppendLine(" , ADD_AMOUNT_12 ")
            sb.AppendLine(" , TOTAL_AMOUNT_12 ")
            ' The five grand-total columns are read straight from the row. Nothing here adds up
            ' the twelve groups, so whatever totals the row holds are stored, even if they
            ' disagree with the group amounts.
            sb.AppendLine(" , FEES_TOTAL ")
            sb.AppendLine(" , REDUCE_TOTAL ")
            sb.AppendLine(" , PAY_TOTAL ")
            sb.AppendLine(" , ADD_TOTAL ")
            sb.AppendLine(" , ALL_TOTAL ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' The certification ID and serial number come from the parameters, not from dtRow, so
            ' the same row data can be stored under any key the caller chooses. The ID is written
            ' as a quoted text literal.
            sb.AppendLine("  '" & clsDBCommon.RpKg(strCertificationId) & "' ")
            ' The Integer serial is written as a bare number, so a serial of 3 produces the line "
            ' , 3".
            sb.AppendLine(" , " & iSerialNo)
            ' TARGET_YEAR is the only row value wrapped in quotes, so it is stored as text. The
            ' amount values below are appended without quotes, so their converted text must
            ' already be something the database accepts in that position.
            sb.AppendLine(" , '" & clsCommon.funcCnvToDBData(dtRow.Item("TARGET_YEAR")) & "' ")
            ' DELETE_FLG is fixed at 0 for every inserted row, whatever dtRow holds.
            sb.AppendLine(" ,0 ")
            ' DataRow.Item throws if the row's table has no column with the given name, so the
            ' source DataTable must carry every amount and total column named below. That
            ' exception reaches the caller through the rethrow.
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_1")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_2")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_3")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_4")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_5")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_6")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_7")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_8")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_9")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_10")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_11")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_AMOUNT_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_AMOUNT_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_AMOUNT_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_AMOUNT_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("TOTAL_AMOUNT_12")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("FEES_TOTAL")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("REDUCE_TOTAL")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_TOTAL")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_TOTAL")))
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow.Item("ALL_TOTAL")))
            ' CREATE_DATE and UPDATE_DATE both take SQLite's current local time when the statement
            ' executes, not when the string is built. CREATE_USER_ID and UPDATE_USER_ID both take
            ' the shared clsDefine._strUserID, so a new row starts with identical create and
            ' update stamps.
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ) ")

            ' This is the only assignment to sql, so a normal return always carries the complete
            ' statement.
            sql = sb.ToString

        Catch ex As Exception
            ' Any failure while building, such as a missing column, is passed on to the caller
            ' rather than handled, so a partly built statement is never returned.
            Throw ex
        End Try

        Return sql

    End Function

    ''' <summary>
    ''' 指定の対象年・期間区分より後の自立支援台帳収入情報を取得するSQL文字列を生成
    ''' </summary>
    ''' <param name="pStrCertificationId">認定調査ID</param>
    ''' <param name="pStrTargetYear">対象年</param>
    ''' <param name="pStrKikanKbn">期間区分</param>
    Private Function CreateSQL_SearchFutureJksSyunyu(ByVal pStrCertificationId As String _
                                                     , ByVal pStrTargetYear As String _
                                                     , ByVal pStrKikanKbn As String _
                                                             ) As String
        Dim sql As String

        Try
            ' Every column of T_JKSDAITYO_SYUNYU is returned, and the query has no ORDER BY, so
            ' callers must not rely on the order of the result rows.
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("select ")
            sb.AppendLine("  T_JKSDAITYO_SYUNYU.* ")
            sb.AppendLine("FROM ")
            sb.AppendLine("  T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("WHERE ")
            ' Rows for other certification IDs are excluded first; the nested condition below then
            ' keeps only entries strictly after the given year and period.
            sb.AppendLine("  T_JKSDAITYO_SYUNYU.CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            sb.AppendLine("  AND ( ")
            ' A row passes when its year is greater than pStrTargetYear, or when its year is equal
            ' and its KIKAN_KBN is greater than pStrKikanKbn. For example, with year '10' and
            ' period '2', rows '11'/'1' and '10'/'3' pass, while '10'/'2' and '09'/'4' do not.
            ' Both tests are strict, so the given period itself is never returned.
            sb.AppendLine("       T_JKSDAITYO_SYUNYU.TARGET_YEAR > '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            sb.AppendLine("       OR ( ")
            ' The year appears twice, once in each branch. Because both comparisons use quoted
            ' literals, ordering follows how the database compares these columns against text.
            ' Years and period codes therefore need a format in which that comparison matches
            ' their real order.
            sb.AppendLine("           T_JKSDAITYO_SYUNYU.TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")
            sb.AppendLine("           AND T_JKSDAITYO_SYUNYU.KIKAN_KBN > '" & clsDBCommon.RpKg(pStrKikanKbn) & "' ")
            sb.AppendLine("          ) ")
            sb.AppendLine("      ) ")

            ' As in the INSERT builder, this is the only assignment to sql, reached only after
            ' every line has been appended.
            sql = sb.ToString

        Catch ex As Exception
            ' A failure is passed on to the caller unchanged, so callers see either the full query
            ' or an exception.
            Throw ex
        End Try

        ' The returned text is only a query string; the caller must execute it.
        Return sql

    End Function

End Class
