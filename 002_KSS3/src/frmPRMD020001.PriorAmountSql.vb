' Builds the text of one SQL INSERT statement that adds a single row to
' T_SHINSEIINFO_BEF_KINGAKU_DTL, taking every value from a DataRow the caller supplies. The values
' are written into the statement as literals, not as command parameters, so the caller only needs
' to run the returned string. A row holds four identifying and flag values, five amounts for each
' of twelve numbered periods, five totals and four audit columns. The audit date values come from
' SQLite's own datetime function when the statement runs. The user values come from the shared
' clsDefine._strUserID.
Option Explicit On

Imports Common
Imports Common.clsDefine
Imports System.Data.SQLite
Imports GrapeCity.ActiveReports.Export
Imports GrapeCity.ActiveReports.Export.Excel
Imports GrapeCity.ActiveReports.Export.Pdf

Partial Public Class frmPRMD020001

#Region "変数"
#End Region

#Region "SQL文"

    ''' <summary>前回請求額詳細情報インサート文作成
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfo_BefKingakuDtl(ByVal p_drRow As DataRow) As String

        ' The function reads the named columns from p_drRow and returns the finished statement
        ' without touching the database. The row must hold every column read below. A missing
        ' column makes the DataRow indexer throw, and that exception reaches the caller through
        ' the Catch block.
        Try
            ' A StringBuilder collects the statement line by line. Each AppendLine adds a line
            ' break, and SQLite treats that as ordinary whitespace between tokens.
            Dim strSQL As New System.Text.StringBuilder

            ' This only adds a leading line break to the statement text. It has no effect on how
            ' SQLite parses it.
            strSQL.AppendLine("")

            strSQL.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU_DTL ")

            ' The column list and the VALUES list are matched by position only. Both hold 73
            ' entries in the same order: 4 key and flag columns, 60 period amounts, 5 totals and 4
            ' audit columns. Adding, removing or moving a column means making the same change in
            ' both lists.
            strSQL.AppendLine("(")
            strSQL.AppendLine("   CERTIFICATION_ID ")
            strSQL.AppendLine(" , SERIAL_NUMBER ")
            strSQL.AppendLine(" , TARGET_YEAR ")
            strSQL.AppendLine(" , DELETE_FLG ")
            ' Each numbered period takes five columns in a fixed order: FEES, REDUCE, PAY, ADD,
            ' TOTAL. Periods 1 through 12 follow one after another.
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
            ' These five totals come after all twelve periods. They are read from the row as they
            ' are and are not summed here.
            strSQL.AppendLine(" , FEES_TOTAL ")
            strSQL.AppendLine(" , REDUCE_TOTAL ")
            strSQL.AppendLine(" , PAY_TOTAL ")
            strSQL.AppendLine(" , ADD_TOTAL ")
            strSQL.AppendLine(" , ALL_TOTAL ")
            ' The create and update pairs get the same values on insert, so a new row starts with
            ' matching audit data.
            strSQL.AppendLine(" , CREATE_DATE ")
            strSQL.AppendLine(" , CREATE_USER_ID ")
            strSQL.AppendLine(" , UPDATE_DATE ")
            strSQL.AppendLine(" , UPDATE_USER_ID ")
            strSQL.AppendLine(" ) ")
            strSQL.AppendLine("VALUES ")
            strSQL.AppendLine(" ( ")
            ' CERTIFICATION_ID is converted to text and passed through clsDBCommon.RpKg before
            ' being placed between single quotes. Its value is therefore stored as a quoted string
            ' literal.
            strSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString) & "' ")
            ' SERIAL_NUMBER is appended with no quotes and no conversion helper. It goes into the
            ' SQL as a bare value, so the row must hold something that prints as a valid SQL
            ' number.
            strSQL.AppendLine(" , " & p_drRow("SERIAL_NUMBER"))
            ' Any single quote in TARGET_YEAR is doubled before the value is wrapped in quotes.
            ' For example, A'B becomes 'A''B', which SQLite reads back as A'B. Without this, a
            ' quote would end the literal early.
            strSQL.AppendLine(" , '" & p_drRow("TARGET_YEAR").ToString.Replace("'", "''") & "' ")
            ' DELETE_FLG is always inserted as 0. The row's own value for this column, if it has
            ' one, is never read.
            strSQL.AppendLine(" ,0 ")
            ' Each amount goes through clsCommon.funcCnvToDBData, and its result is appended with
            ' no quotes around it. That function therefore decides how each amount value is
            ' written into the SQL.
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
            ' Periods 7 to 12 use the same conversion as periods 1 to 6. Each line's column name
            ' must match the name at the same position in the column list above.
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
            ' The totals use the same conversion as the period amounts.
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL")))
            strSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL")))
            ' datetime('now', 'localtime') is worked out by SQLite when the statement runs, not
            ' when the text is built. The stored time is the database host's local time, in the
            ' form YYYY-MM-DD HH:MM:SS.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The user ID is read from clsDefine._strUserID. Its single quotes are doubled in the
            ' same way as TARGET_YEAR before it is quoted.
            strSQL.AppendLine(" ,  '" & Convert.ToString(clsDefine._strUserID).Replace("'", "''") & "' ")
            ' The update date uses the same SQLite expression as the create date. Both are worked
            ' out within the same statement run.
            strSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The update user is the same user ID as the create user, escaped in the same way.
            strSQL.AppendLine(" ,  '" & Convert.ToString(clsDefine._strUserID).Replace("'", "''") & "' ")
            strSQL.AppendLine(" ) ")

            ' The result is returned by assigning to the function name. The caller gets the whole
            ' statement as one string, with line breaks left in.
            CreateSQL_InsertSinseiInfo_BefKingakuDtl = strSQL.ToString

        Catch ex As Exception
            ' Any exception raised while building the statement is passed on to the caller. A
            ' missing column or a failing conversion helper is not caught here, so the caller must
            ' handle it.
            Throw ex
        End Try

    End Function

#End Region

End Class
