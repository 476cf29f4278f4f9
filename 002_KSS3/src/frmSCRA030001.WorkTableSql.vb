' Builds the SQLite statements for the W_JKSDAITYO work tables and clears those tables. The four
' insert builders each turn one DataRow into a single INSERT string and leave running it to the
' caller; the base builder also reads dstData's T_JKSDAITYO_SYUNYU table, so that table must be
' filled before it is called. The three search builders share one join of W_JKSDAITYO_BASE to
' W_JKSDAITYO_SYUNYU, one filter on CREDIT_FLAG and the processing year's START_DT range, and
' ordering by REGISTER_ID, and each returns the base ROWID as ROW_ID, so their results share a
' key. DeleteWorkTable is the only method here that opens the database, and it empties all five
' work tables in one transaction.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports GrapeCity.ActiveReports.Export.Pdf.Section
Imports System.Text

Partial Public Class frmSCRA030001
    Inherits Form

    '---------------------------------------------------------------'
    ' 機能： 定数
    '---------------------------------------------------------------'
    'ワークテーブル使用

    '---------------------------------------------------------------'
    ' 機能： 変数
    '---------------------------------------------------------------'
    'データテーブル格納データもっこ

    '---------------------------------------------------------------'
    ' 機能：
    ' 引数: dtRow データロウ
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_InsertWorkDaityouBase(ByVal dtRow As DataRow) As String
        ' Makes one INSERT for W_JKSDAITYO_BASE from dtRow. The KASAN_KBN of the matching syunyu
        ' row is passed into the conversion of all three plan amounts.
        Try
            Dim drSc As DataRow()
            ' DataTable.Select takes a filter expression, so each single quote in the ID is
            ' doubled to keep the literal intact; for example, an ID of A'1 becomes 'A''1'.
            drSc = dstData.Tables(T_JKSDAITYO_SYUNYU).Select("CERTIFICATION_ID= '" & dtRow("CERTIFICATION_ID").ToString.Replace("'", "''") & "'")
            ' Only the first matching syunyu row is used. If no row matches, drSc(0) throws, and
            ' the exception goes back to the caller before any SQL is built.
            Dim strKasanKbn As String = drSc(0)("KASAN_KBN").ToString
            Dim sbSQL As New System.Text.StringBuilder
            '追加クエリ作成処理
            sbSQL.AppendLine("INSERT INTO W_JKSDAITYO_BASE")
            ' Lists 34 columns. The VALUES block below must keep exactly this order and count,
            ' because the two lists are paired only by position.
            sbSQL.AppendLine("(")
            sbSQL.AppendLine(" CERTIFICATION_ID ")
            sbSQL.AppendLine(" ,NAME ")
            sbSQL.AppendLine(" ,NAME_KANA ")
            sbSQL.AppendLine(" ,BIRTHDAY ")
            sbSQL.AppendLine(" ,ADDRESS ")
            sbSQL.AppendLine(" ,COURSE ")
            sbSQL.AppendLine(" ,APPLY_DAY ")
            sbSQL.AppendLine(" ,CREDIT_UNIT_FEES ")
            sbSQL.AppendLine(" ,CREDIT_REDUCE_FEES ")
            sbSQL.AppendLine(" ,CREDIT_REGISTER_KIKAN ")
            sbSQL.AppendLine(" ,CREDIT_REGISTER_UNITS ")
            sbSQL.AppendLine(" ,FEES ")
            sbSQL.AppendLine(" ,REDUCE_AMOUNT ")
            sbSQL.AppendLine(" ,PLAN_PAY_AMOUNT ")
            sbSQL.AppendLine(" ,ZANKIKAN ")
            sbSQL.AppendLine(" ,BIKOU ")
            sbSQL.AppendLine(" ,SCHOOL_SYU ")
            sbSQL.AppendLine(" ,SCHOOL_ID ")
            sbSQL.AppendLine(" ,DELETE_FLG ")
            sbSQL.AppendLine(" ,CREDIT_FLAG ")
            sbSQL.AppendLine(" ,REGISTER_ID ")
            sbSQL.AppendLine(" ,CERTIFICATE_STATUS ")

            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , PLAN_BASE_AMOUNT ")
            sbSQL.AppendLine(" , PLAN_ADD_AMOUNT ")
            sbSQL.AppendLine(" , START_DT ")


            sbSQL.AppendLine(" , CERTIFICATION_ID_FLG ")
            sbSQL.AppendLine(" , YEAR_UNITS_KIKANSTART ")
            sbSQL.AppendLine(" , YEAR_UNITS_KIKANEND ")
            sbSQL.AppendLine(" , RUISEKI_UNITS ")
            sbSQL.AppendLine(" , ALL_UNITS ")

            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME")) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("NAME_KANA")) & "' ")
            ' Date columns take the string form of the row value and are appended without the
            ' surrounding quotes used for text columns, so the whole literal comes from the
            ' helper's result.
            sbSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("BIRTHDAY").ToString))
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("ADDRESS")) & "' ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("COURSE")) & "' ")
            sbSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("APPLY_DAY").ToString))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_UNIT_FEES")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REDUCE_FEES")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_KIKAN")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CREDIT_REGISTER_UNITS")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("FEES")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT")))
            ' ConvAllowDBData takes the row's amount, the KASAN_KBN found above, and a third
            ' argument of 0 here and for PLAN_BASE_AMOUNT, but 1 for PLAN_ADD_AMOUNT.
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_PAY_AMOUNT").ToString, strKasanKbn, 0, ""))) '計画支払額
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ZANKIKAN")))
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("BIKOU")) & "' ")
            ' The school type and school code come from shared clsDefine values, not from the row,
            ' so every row inserted in a session gets the same school.
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(clsDefine._strSchoolShu) & "' ")
            sbSQL.AppendLine(" ,'" & clsDefine._strSchoolCode & "' ")
            ' Fixed literals fill DELETE_FLG with 0, CREDIT_FLAG with 1 and, after REGISTER_ID,
            ' CERTIFICATE_STATUS with 1. The search queries below keep only CREDIT_FLAG = '1', so
            ' rows inserted here pass that filter.
            sbSQL.AppendLine(" ,0 ")
            sbSQL.AppendLine(" ,1 ")
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(dtRow("REGISTER_ID")) & "' ")
            sbSQL.AppendLine(" ,1 ")
            ' SQLite's datetime('now','localtime') is evaluated inside the statement, so the
            ' create and update stamps get the database's local time, not the client's.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")

            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_BASE_AMOUNT").ToString, strKasanKbn, 0, ""))) '基本給

            ' This is the only plan amount converted with a third argument of 1; the other two use
            ' 0.
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow("PLAN_ADD_AMOUNT").ToString, strKasanKbn, 1, ""))) '各種加算額

            ' START_DT is parsed with CDate, so an empty or unparseable value throws here. The
            ' parsed date goes through funcStMonthFirst before it is formatted for the database.
            sbSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(clsCommon.funcStMonthFirst(CDate(dtRow("START_DT").ToString))))

            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("CERTIFICATION_ID_FLG").ToString))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANSTART").ToString))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvDateToDBDate(dtRow("YEAR_UNITS_KIKANEND").ToString))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("RUISEKI_UNITS")))
            sbSQL.AppendLine(" ," & clsCommon.funcCnvToDBData(dtRow("ALL_UNITS")))

            sbSQL.AppendLine(" ) ")

            ' Only returns the text; running it and any transaction around it are up to the
            ' caller.
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '---------------------------------------------------------------'
    ' 機能：
    ' 引数: 授給データ登録
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_IncWorkJyuState(ByVal dtRow As DataRow) As String
        ' Builds one INSERT for W_JKSDAITYO_STATE keyed by CERTIFICATION_ID and TARGET_YEAR, with
        ' one column for each of twelve months.
        Try
            Dim sbSQL As New StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO W_JKSDAITYO_STATE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Seven fixed columns plus JUKYU_STATE_1 to JUKYU_STATE_12 give 19 columns, in the
            ' same order as the values appended below.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , JUKYU_STATE_" & i.ToString)
            Next
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" , 0 ")

            ' Every month value is written as a quoted string. dtRow must have all twelve
            ' JUKYU_STATE_n columns, or the DataRow indexer throws ArgumentException.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("JUKYU_STATE_" & i.ToString)) & "' ")
            Next
            sbSQL.AppendLine(" ) ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '---------------------------------------------------------------'
    ' 機能：
    ' 引数: 科目区分登録
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_IncWorkJyuKasan(ByVal dtRow As DataRow) As String
        ' Same layout as the state insert, but fills W_JKSDAITYO_KASAN with KASAN_KBN_1 to
        ' KASAN_KBN_12 taken from dtRow.
        Try
            Dim sbSQL As New StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO W_JKSDAITYO_KASAN")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , KASAN_KBN_" & i.ToString)
            Next
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,0 ")

            ' The values are quoted text in month order, matching the column loop above, which
            ' also runs from 1 to 12.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & i.ToString)) & "' ")
            Next
            sbSQL.AppendLine(" ) ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '---------------------------------------------------------------'
    ' 機能：
    ' 引数: 授給データ登録
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_IncWorkJyuDtl(ByVal dtRow As DataRow) As String
        ' Builds one INSERT for W_JKSDAITYO_DETAIL holding five amounts for each month plus five
        ' yearly totals.
        Try
            Dim sbSQL As New StringBuilder
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO W_JKSDAITYO_DETAIL ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Columns are grouped by month, not by kind. For i = 1 the loop gives FEES_AMOUNT_1,
            ' REDUCE_AMOUNT_1, PAY_AMOUNT_1, ADD_AMOUNT_1 and TOTAL_AMOUNT_1 before starting i =
            ' 2. That is 60 columns, or 72 in all with the seven fixed columns and five totals.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , FEES_AMOUNT_" & i.ToString)
                sbSQL.AppendLine(" , REDUCE_AMOUNT_" & i.ToString)
                sbSQL.AppendLine(" , PAY_AMOUNT_" & i.ToString)
                sbSQL.AppendLine(" , ADD_AMOUNT_" & i.ToString)
                sbSQL.AppendLine(" , TOTAL_AMOUNT_" & i.ToString)
            Next
            sbSQL.AppendLine(" , FEES_TOTAL ")
            sbSQL.AppendLine(" , REDUCE_TOTAL ")
            sbSQL.AppendLine(" , PAY_TOTAL ")
            sbSQL.AppendLine(" , ADD_TOTAL ")
            sbSQL.AppendLine(" , ALL_TOTAL ")
            sbSQL.AppendLine(" ) ")

            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID")) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR")) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sbSQL.AppendLine(" ,0 ")

            ' The value loop must follow the same month-then-kind order as the column loop.
            ' Amounts are appended unquoted after funcCnvToDBData.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_AMOUNT_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_AMOUNT_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_AMOUNT_" & i.ToString)))
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & i.ToString)))
            Next
            ' The totals are copied from dtRow as they are; nothing here sums the monthly values
            ' or checks them against these totals.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("FEES_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("REDUCE_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")))
            sbSQL.AppendLine(" ) ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' 受給資格ワークテーブル削除
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Private Function DeleteWorkTable() As Boolean

        'デフォルトFalse
        Dim bolRet As Boolean = False

        'DBオープン
        Using db As New clsDBCommon
            ' All five deletes share one transaction, so a failure in any of them rolls back the
            ' earlier ones and leaves the work tables as they were.
            Try
                'オープン
                db.Open(strSchoolFile)

                'トランザクション開始
                db.BeginTransaction()

                Dim strSQL As String = ""

                '受給資格ベーステーブルの削除
                strSQL = "DELETE FROM W_JKSDAITYO_BASE"
                db.Execute(strSQL)

                '受給資格就入力テーブルの削除
                strSQL = "DELETE FROM W_JKSDAITYO_SYUNYU"
                ' The syunyu work table is cleared too, although no insert for it is built in this
                ' file.
                db.Execute(strSQL)

                '受給資格明細テーブルの削除
                strSQL = "DELETE FROM W_JKSDAITYO_DETAIL"
                db.Execute(strSQL)

                '受給資格科目区分テーブルの削除
                strSQL = "DELETE FROM W_JKSDAITYO_KASAN"
                db.Execute(strSQL)

                '受給資格受給状態テーブルの削除
                strSQL = "DELETE FROM W_JKSDAITYO_STATE"
                db.Execute(strSQL)

                '正常終了
                db.Commit()
                ' Returns True only after Commit succeeds. An exception at any step leaves bolRet
                ' False.
                bolRet = True

            Catch ex As Exception
                ' The exception is logged and not rethrown, so callers learn of a failure only
                ' from the False result.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_ERROR, "[例外処理]", ex)

                'ロールバック
                db.Rollback()

            Finally
                ' Close runs on both success and failure. The Using block then disposes db after
                ' the Try block ends.
                db.Close()
            End Try
        End Using

        Return bolRet
    End Function


    '　機能：
    ' 引数: 受給資格情報検索用ＳＱＬ
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_JksBaseSinseiData_WorkSearch() As String
        ' Builds the query that lists the base work rows for the processing year; it returns the
        ' SQL without running it. The trace lines at start and end label it
        ' CreateSQL_JksDataSearch.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sbSQL As New System.Text.StringBuilder


            sbSQL.AppendLine("select ")
            sbSQL.AppendLine("  W_JKSDAITYO_BASE.* ")
            ' SQLite's ROWID of the base row is returned as ROW_ID. The syunyu and state queries
            ' below return the same key, so their rows can be matched to these.
            sbSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            ' Every returned row carries the constant STATUS '0' as a starting value for the grid
            ' or list that receives it.
            sbSQL.AppendLine("  ,'0' AS STATUS ")
            sbSQL.AppendLine("from ")
            sbSQL.AppendLine("      W_JKSDAITYO_BASE ")
            ' The inner join drops base rows that have no syunyu row. A certification with several
            ' syunyu rows would appear once for each of them.
            sbSQL.AppendLine("      INNER JOIN ")
            sbSQL.AppendLine("      W_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("          ON ")
            sbSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' Only rows flagged CREDIT_FLAG = '1' are returned, which includes every row built by
            ' the base insert above.
            sbSQL.AppendLine("WHERE  W_JKSDAITYO_BASE.CREDIT_FLAG = '1' ")
            ' The date range runs from funcStartDay to funcEndDay of clsDefine._intShoriNendo.
            ' BETWEEN includes both ends, so a START_DT equal to either boundary is selected.
            sbSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            ' The end trace is written in Finally, so it is logged even when building the SQL
            ' throws.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function


    '　機能：
    ' 引数: 受給資格情報検索用ＳＱＬ
    ' 戻値:
    '---------------------------------------------------------------'
    Private Function CreateSQL_JksSyuSinseiData_WorkSearch() As String
        ' Uses the same join, filter and order as the base query, but returns the syunyu columns,
        ' so its rows line up with the base results one for one through ROW_ID.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：開始", Nothing)

            Dim sbSQL As New System.Text.StringBuilder


            sbSQL.AppendLine("select ")
            sbSQL.AppendLine("  W_JKSDAITYO_SYUNYU.* ")
            ' ROW_ID here is the base table's ROWID, not the syunyu table's, so it can be matched
            ' directly to the base query's ROW_ID.
            sbSQL.AppendLine("  ,  W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("from ")
            sbSQL.AppendLine("      W_JKSDAITYO_BASE ")
            sbSQL.AppendLine("      INNER JOIN ")
            sbSQL.AppendLine("      W_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("          ON ")
            sbSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSQL.AppendLine("WHERE  W_JKSDAITYO_BASE.CREDIT_FLAG = '1' ")
            sbSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID")

            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]CreateSQL_JksDataSearch：終了", Nothing)
        End Try
    End Function


    '　機能： 受給資格情報(受給状態)検索する
    '　引数:
    '　戻値:
    Private Function Search_JksDaityo_WorkState() As String
        ' Builds the query for the state rows under the same base filter; despite the Search name
        ' it only returns the SQL text.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_State：開始", Nothing)

            Dim sbSQL As New System.Text.StringBuilder

            sbSQL.AppendLine("select ")
            sbSQL.AppendLine("  W_JKSDAITYO_STATE.* ")
            sbSQL.AppendLine("  ,W_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("from ")
            sbSQL.AppendLine("        W_JKSDAITYO_BASE ")
            sbSQL.AppendLine("      INNER JOIN ")
            sbSQL.AppendLine("        W_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("          ON ")
            sbSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            ' The left join keeps base rows that have no state row, and their W_JKSDAITYO_STATE
            ' columns come back null. A certification with several TARGET_YEAR rows returns one
            ' row for each year.
            sbSQL.AppendLine("      LEFT JOIN W_JKSDAITYO_STATE ")
            sbSQL.AppendLine("          ON ")
            sbSQL.AppendLine("            W_JKSDAITYO_BASE.CERTIFICATION_ID = W_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSQL.AppendLine(" ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("    W_JKSDAITYO_BASE.CREDIT_FLAG = '1'")
            sbSQL.AppendLine("       AND W_JKSDAITYO_BASE.START_DT BETWEEN " & clsCommon.funcCnvDateToDBDate(clsCommon.funcStartDay(clsDefine._intShoriNendo)) & " AND " & clsCommon.funcCnvDateToDBDate(clsCommon.funcEndDay(clsDefine._intShoriNendo)) & " ")
            sbSQL.AppendLine("ORDER BY ")
            ' Sorting by REGISTER_ID and then TARGET_YEAR keeps each certification's years
            ' together and in year order.
            sbSQL.AppendLine("    W_JKSDAITYO_BASE.REGISTER_ID,W_JKSDAITYO_STATE.TARGET_YEAR")

            Return sbSQL.ToString

        Catch ex As Exception
            Throw ex

        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCRA030001][受給資格申請(単位制)]Search_JksDaityo_State：終了", Nothing)
        End Try

    End Function

End Class
