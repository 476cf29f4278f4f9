' Builds the text of one SQLite INSERT statement that copies a row of amount data into
' T_SHINSEIINFO_BEF_KINGAKU_DTL. Values come from the given DataRow, except for the delete flag,
' which is fixed at 0, and four audit columns filled from the current local time and
' clsDefine._strUserID. Text values are wrapped in single quotes, and the amount values are
' appended unquoted after conversion by clsCommon.funcCnvToDBData. The method only returns the
' statement, and running it is left to the caller.
Option Explicit On

Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Preview
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Excel.Section
Imports System.Data.SQLite

Partial Public Class frmPRMD030001
    Inherits System.Windows.Forms.Form

#Region "Create金額連携用テーブル(前)連携用SQL文"

    ''' <summary>金額連携用テーブル(前)連携用SQL文作成 </summary>
    ''' <param name="p_drRow">連携対象行データ</param>
    ''' <returns>連携用SQL文</returns>
    Private Function CreateSQL_InsertSinseiInfo_BefKingakuDtl(ByVal p_drRow As DataRow) As String

        ' Any failure while building the text is passed on to the caller, so a partial statement
        ' is never returned. For example, a column name missing from p_drRow's table makes the
        ' DataRow indexer throw.
        Try
            ' Each fragment goes on its own line through AppendLine. SQL ignores the extra line
            ' breaks and spaces, so the layout only helps readability when the text is logged or
            ' inspected.
            Dim strSQL As New StringBuilder

            ' The statement begins with an empty line, which is only whitespace to SQLite.
            strSQL.AppendLine("")
            ' The column list fixes the position of every value below, so the VALUES list must
            ' follow exactly the same order. There are 73 columns: 4 key and flag columns, 60
            ' monthly columns, 5 totals and 4 audit columns. Adding or moving a column here needs
            ' a matching change at the same position in VALUES.
            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' The monthly columns come in twelve blocks of five, fees, reduce, pay, add and total,
            ' with suffixes 1 to 12. That gives 12 × 5 = 60 columns.
            strSQL.AppendLine(" , FEES_AMOUNT_1 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_1 ")
            strSQL.AppendLine(" , PAY_AMOUNT_1 ")
            strSQL.AppendLine(" , ADD_AMOUNT_1 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_1 ")
            strSQL.AppendLine(" , FEES_AMOUNT_2 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_2 ")
            strSQL.AppendLine(" , PAY_AMOUNT_2 ")
            strSQL.AppendLine(" , ADD_AMOUNT_2 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_2 ")
            strSQL.AppendLine(" , FEES_AMOUNT_3 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_3 ")
            strSQL.AppendLine(" , PAY_AMOUNT_3 ")
            strSQL.AppendLine(" , ADD_AMOUNT_3 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_3 ")
            strSQL.AppendLine(" , FEES_AMOUNT_4 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_4 ")
            strSQL.AppendLine(" , PAY_AMOUNT_4 ")
            strSQL.AppendLine(" , ADD_AMOUNT_4 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_4 ")
            strSQL.AppendLine(" , FEES_AMOUNT_5 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_5 ")
            strSQL.AppendLine(" , PAY_AMOUNT_5 ")
            strSQL.AppendLine(" , ADD_AMOUNT_5 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_5 ")
            strSQL.AppendLine(" , FEES_AMOUNT_6 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_6 ")
            strSQL.AppendLine(" , PAY_AMOUNT_6 ")
            strSQL.AppendLine(" , ADD_AMOUNT_6 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_6 ")
            strSQL.AppendLine(" , FEES_AMOUNT_7 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_7 ")
            strSQL.AppendLine(" , PAY_AMOUNT_7 ")
            strSQL.AppendLine(" , ADD_AMOUNT_7 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_7 ")
            strSQL.AppendLine(" , FEES_AMOUNT_8 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_8 ")
            strSQL.AppendLine(" , PAY_AMOUNT_8 ")
            strSQL.AppendLine(" , ADD_AMOUNT_8 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_8 ")
            strSQL.AppendLine(" , FEES_AMOUNT_9 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_9 ")
            strSQL.AppendLine(" , PAY_AMOUNT_9 ")
            strSQL.AppendLine(" , ADD_AMOUNT_9 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_9 ")
            strSQL.AppendLine(" , FEES_AMOUNT_10 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_10 ")
            strSQL.AppendLine(" , PAY_AMOUNT_10 ")
            strSQL.AppendLine(" , ADD_AMOUNT_10 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_10 ")
            strSQL.AppendLine(" , FEES_AMOUNT_11 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_11 ")
            strSQL.AppendLine(" , PAY_AMOUNT_11 ")
            strSQL.AppendLine(" , ADD_AMOUNT_11 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_11 ")
            strSQL.AppendLine(" , FEES_AMOUNT_12 ")
            strSQL.AppendLine(" , REDUCE_AMOUNT_12 ")
            strSQL.AppendLine(" , PAY_AMOUNT_12 ")
            strSQL.AppendLine(" , ADD_AMOUNT_12 ")
            strSQL.AppendLine(" , TOTAL_AMOUNT_12 ")
            ' The five totals are separate stored columns. Their values are copied from the row
            ' below and are not summed from the monthly blocks here.
            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")
            ' The creation and update audit columns are filled from the database clock and the
            ' logged-in user id, not from p_drRow.
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' CERTIFICATION_ID is passed through clsDBCommon.RpKg and then enclosed in single
            ' quotes, so it is stored as a text literal.
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            ' SERIAL_NUMBER is appended without quotes, so its string form becomes a numeric
            ' literal in the statement. For example, a value of 3 produces the line " , 3".
            strSQL.AppendLine(" , " & p_drRow("SERIAL_NUMBER"))
            ' Every single quote in TARGET_YEAR is doubled so the value stays inside its literal.
            ' For example, a'b becomes 'a''b'.
            strSQL.AppendLine(" , '" & p_drRow("TARGET_YEAR").ToString().Replace("'", "''") & "' ")
            ' DELETE_FLG is written as 0 for every inserted row, whatever the source row holds.
            strSQL.AppendLine(" ,0 ")
            ' Each amount is converted by clsCommon.funcCnvToDBData and appended unquoted, so the
            ' text it returns becomes the SQL expression for that column. The order of these 60
            ' lines must match the monthly columns above, one block of five per month.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_1")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_2")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_2")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_2")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_2")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_2")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_3")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_3")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_3")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_3")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_3")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_4")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_4")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_4")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_4")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_4")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_5")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_5")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_5")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_5")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_5")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_6")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_6")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_6")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_6")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_6")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_7")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_7")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_7")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_7")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_7")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_8")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_8")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_8")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_8")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_8")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_9")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_9")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_9")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_9")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_9")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_10")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_10")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_10")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_10")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_10")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_11")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_11")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_11")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_11")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_11")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_12")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_12")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_12")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_12")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_12")))
            ' The five totals use the same conversion and follow the same column order as
            ' FEES_TOTAL through ALL_TOTAL.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))
            ' datetime('now', 'localtime') is evaluated by SQLite when the statement runs, not
            ' when the text is built. It yields local date and time as text.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The user id has its single quotes doubled, as TARGET_YEAR does, so it stays a single
            ' text literal.
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID.Replace("'", "''") & "' ")
            ' On a fresh insert the update date uses the same expression as the creation date.
            ' SQLite keeps 'now' fixed within one statement, so both columns receive the same
            ' timestamp.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The update user is the same id as the creation user, because the row is new.
            strSQL.AppendLine(" ,  '" & clsDefine._strUserID.Replace("'", "''") & "' ")
            ' This closes the VALUES list. No terminating semicolon is added, so the text is one
            ' single statement.
            strSQL.AppendLine(" ) ")


            ' Only the statement text is returned, and nothing is sent to the database in this
            ' method.
            Return strSQL.ToString

        Catch ex As Exception
            ' The caught exception is thrown again unchanged in type, so callers handle errors
            ' from building the statement themselves.
            Throw ex
        End Try

    End Function

#End Region

End Class
