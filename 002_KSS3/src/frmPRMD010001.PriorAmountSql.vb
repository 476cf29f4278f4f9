' Builds, but does not run, the text of one SQLite INSERT that copies a row's prior-amount figures
' into T_SHINSEIINFO_BEF_KINGAKU_DTL. Values go from the caller's DataRow, column by column, into
' a StringBuilder, and each is turned into a SQL literal inline, so the caller must run the
' returned string on its own connection. The row must hold every column read below, from
' CERTIFICATION_ID through ALL_TOTAL. The audit columns take the shared user ID in
' clsDefine._strUserID and SQLite's own clock, so that ID should be set before this is called.
Option Explicit On

Imports System.Data.SQLite
Imports System.Text

Partial Public Class frmPRMD010001
    Inherits System.Windows.Forms.Form

#Region "変更前金額データを申請情報変更前金額データに登録するSQLを作成"
    ''' <summary>
    ''' 変更前金額データを申請情報変更前金額データに登録するSQLを作成する
    ''' </summary>
    ''' <param name="p_drRow">申請一覧データ</param>
    ''' <returns>SQL</returns>
    Private Function CreateSQL_InsertSinseiInfo_BefKingakuDtl(ByVal p_drRow As DataRow _
                                                            ) As String

        ' Holds the finished statement. It is assigned only at the end of the Try, and the Catch
        ' rethrows, so the Return below is reached only after a complete build.
        Dim rtn As String

        Try
            ' One StringBuilder gathers all seventy-plus fragments, so no new string is made on
            ' each append; the text is read out once at the end.
            Dim sql As New StringBuilder

            ' Starts the text with a line break, so the INSERT keyword begins on its own line when
            ' the statement is logged or placed after other SQL.
            sql.AppendLine("")

            '申請情報データへ更新
            sql.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            ' The column list here and the VALUES list below are matched only by position: 4 key
            ' and flag columns, 60 amount columns (five per numbered group, groups 1 to 12), 5
            ' totals and 4 audit columns, 73 in all. Adding or moving a column on one side but not
            ' the other shifts every later value into the wrong column, or makes SQLite reject the
            ' statement because the counts differ.
            sql.AppendLine("(")
            sql.AppendLine("   CERTIFICATION_ID ")
            sql.AppendLine(" , SERIAL_NUMBER ")
            sql.AppendLine(" , TARGET_YEAR ")
            sql.AppendLine(" , DELETE_FLG ")
            sql.AppendLine(" , FEES_AMOUNT_1 ")
            sql.AppendLine(" , REDUCE_AMOUNT_1 ")
            sql.AppendLine(" , PAY_AMOUNT_1 ")
            sql.AppendLine(" , ADD_AMOUNT_1 ")
            sql.AppendLine(" , TOTAL_AMOUNT_1 ")
            sql.AppendLine(" , FEES_AMOUNT_2 ")
            sql.AppendLine(" , REDUCE_AMOUNT_2 ")
            sql.AppendLine(" , PAY_AMOUNT_2 ")
            sql.AppendLine(" , ADD_AMOUNT_2 ")
            sql.AppendLine(" , TOTAL_AMOUNT_2 ")
            sql.AppendLine(" , FEES_AMOUNT_3 ")
            sql.AppendLine(" , REDUCE_AMOUNT_3 ")
            sql.AppendLine(" , PAY_AMOUNT_3 ")
            sql.AppendLine(" , ADD_AMOUNT_3 ")
            sql.AppendLine(" , TOTAL_AMOUNT_3 ")
            sql.AppendLine(" , FEES_AMOUNT_4 ")
            sql.AppendLine(" , REDUCE_AMOUNT_4 ")
            sql.AppendLine(" , PAY_AMOUNT_4 ")
            sql.AppendLine(" , ADD_AMOUNT_4 ")
            sql.AppendLine(" , TOTAL_AMOUNT_4 ")
            sql.AppendLine(" , FEES_AMOUNT_5 ")
            sql.AppendLine(" , REDUCE_AMOUNT_5 ")
            sql.AppendLine(" , PAY_AMOUNT_5 ")
            sql.AppendLine(" , ADD_AMOUNT_5 ")
            sql.AppendLine(" , TOTAL_AMOUNT_5 ")
            sql.AppendLine(" , FEES_AMOUNT_6 ")
            sql.AppendLine(" , REDUCE_AMOUNT_6 ")
            sql.AppendLine(" , PAY_AMOUNT_6 ")
            sql.AppendLine(" , ADD_AMOUNT_6 ")
            sql.AppendLine(" , TOTAL_AMOUNT_6 ")
            sql.AppendLine(" , FEES_AMOUNT_7 ")
            sql.AppendLine(" , REDUCE_AMOUNT_7 ")
            sql.AppendLine(" , PAY_AMOUNT_7 ")
            sql.AppendLine(" , ADD_AMOUNT_7 ")
            sql.AppendLine(" , TOTAL_AMOUNT_7 ")
            sql.AppendLine(" , FEES_AMOUNT_8 ")
            sql.AppendLine(" , REDUCE_AMOUNT_8 ")
            sql.AppendLine(" , PAY_AMOUNT_8 ")
            sql.AppendLine(" , ADD_AMOUNT_8 ")
            sql.AppendLine(" , TOTAL_AMOUNT_8 ")
            sql.AppendLine(" , FEES_AMOUNT_9 ")
            sql.AppendLine(" , REDUCE_AMOUNT_9 ")
            sql.AppendLine(" , PAY_AMOUNT_9 ")
            sql.AppendLine(" , ADD_AMOUNT_9 ")
            sql.AppendLine(" , TOTAL_AMOUNT_9 ")
            sql.AppendLine(" , FEES_AMOUNT_10 ")
            sql.AppendLine(" , REDUCE_AMOUNT_10 ")
            sql.AppendLine(" , PAY_AMOUNT_10 ")
            sql.AppendLine(" , ADD_AMOUNT_10 ")
            sql.AppendLine(" , TOTAL_AMOUNT_10 ")
            sql.AppendLine(" , FEES_AMOUNT_11 ")
            sql.AppendLine(" , REDUCE_AMOUNT_11 ")
            sql.AppendLine(" , PAY_AMOUNT_11 ")
            sql.AppendLine(" , ADD_AMOUNT_11 ")
            sql.AppendLine(" , TOTAL_AMOUNT_11 ")
            sql.AppendLine(" , FEES_AMOUNT_12 ")
            sql.AppendLine(" , REDUCE_AMOUNT_12 ")
            sql.AppendLine(" , PAY_AMOUNT_12 ")
            sql.AppendLine(" , ADD_AMOUNT_12 ")
            sql.AppendLine(" , TOTAL_AMOUNT_12 ")

            ' The five totals are copied as they are stored in the row and are not recomputed here
            ' from the twelve groups, so they agree with those groups only if the caller's data
            ' already does.
            sql.AppendLine(" , FEES_TOTAL ")
            sql.AppendLine(" , REDUCE_TOTAL ")
            sql.AppendLine(" , PAY_TOTAL ")
            sql.AppendLine(" , ADD_TOTAL ")
            sql.AppendLine(" , ALL_TOTAL ")

            ' Both date columns and both user columns are filled the same way, because this
            ' statement always creates a new record and never updates one.
            sql.AppendLine(" , CREATE_DATE ")
            sql.AppendLine(" , CREATE_USER_ID ")
            sql.AppendLine(" , UPDATE_DATE ")
            sql.AppendLine(" , UPDATE_USER_ID ")
            sql.AppendLine(" ) ")
            sql.AppendLine("VALUES ")
            sql.AppendLine(" ( ")
            ' The certification ID goes through clsDBCommon.RpKg and is wrapped in single quotes,
            ' so it is written as a text literal.
            sql.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' SERIAL_NUMBER is appended without quotes, so it goes in as a numeric literal in
            ' whatever form the row value prints.
            sql.AppendLine(" , " & p_drRow("SERIAL_NUMBER"))
            ' Each single quote is doubled, which keeps the year text inside its literal: a value
            ' AB'C is written as 'AB''C', and SQLite reads it back as AB'C.
            sql.AppendLine(" , '" & p_drRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            ' DELETE_FLG takes the constant 0 whatever the row holds, so each new record starts
            ' with the same flag value.
            sql.AppendLine(" ,0 ")
            ' Each amount goes through clsCommon.funcCnvToDBData and is appended without quotes,
            ' so that helper alone decides the literal form, including how an empty or DBNull
            ' amount is written. The sixty lines keep the same FEES, REDUCE, PAY, ADD, TOTAL order
            ' within each group as the column list.
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_1")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_1")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_1")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_1")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_1")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_2")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_2")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_2")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_2")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_2")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_3")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_3")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_3")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_3")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_3")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_4")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_4")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_4")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_4")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_4")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_5")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_5")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_5")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_5")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_5")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_6")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_6")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_6")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_6")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_6")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_7")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_7")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_7")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_7")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_7")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_8")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_8")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_8")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_8")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_8")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_9")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_9")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_9")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_9")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_9")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_10")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_10")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_10")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_10")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_10")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_11")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_11")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_11")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_11")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_11")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_12")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_12")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_12")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_12")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_12")))

            ' The totals follow the same five-column order as FEES_TOTAL through ALL_TOTAL in the
            ' column list; swapping two of these lines would store each sum under the other's
            ' column.
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            sql.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))

            ' datetime('now','localtime') yields local time as text in the form YYYY-MM-DD
            ' HH:MM:SS. SQLite holds 'now' fixed for one statement, so CREATE_DATE and UPDATE_DATE
            ' receive the same value.
            sql.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The user ID has its single quotes doubled in the same way as TARGET_YEAR, and the
            ' same value fills both CREATE_USER_ID and UPDATE_USER_ID.
            sql.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sql.AppendLine(" ,  datetime('now' , 'localtime') ")
            sql.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sql.AppendLine(" ) ")

            ' Runs only after every append has worked. A lookup of a column name the row lacks
            ' raises an ArgumentException from the DataRow indexer and jumps straight to the
            ' Catch.
            rtn = sql.ToString

        Catch ex As Exception
            ' Passes the exception on to the caller, so no partial SQL is ever handed back; the
            ' caller's own handler decides how the failure is reported and whether anything else
            ' is rolled back.
            Throw ex
        End Try

        ' Returns the complete statement text with its parentheses closed; it is ready to run as
        ' one command.
        Return rtn

    End Function

#End Region

End Class
