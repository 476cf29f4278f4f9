Imports System.Data.SQLite
Imports System.Text
Imports GrapeCity.ActiveReports.Extensibility

Imports GrapeCity.ActiveReports

Partial Public Class frmPRMD020001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 事業状況（月別）テーブル　CREATE
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_State(ByVal p_drRow As DataRow) As String

        ' Builds one INSERT for T_JKSDAITYO_STATE from a single DataRow. The column list and the
        ' VALUES list are appended in the same order, so a column added to one must be added at
        ' the same position in the other.
        Try

            Dim sbSQL As New StringBuilder()

            ' The text starts with a line break, and each AppendLine ends its piece with one, so
            ' the returned string is multi-line SQL with no trailing semicolon.
            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_STATE")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Adds JUKYU_STATE_1 through JUKYU_STATE_12, so the statement names 19 columns: 7
            ' fixed ones plus 12 monthly ones.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , JUKYU_STATE_" & i.ToString())
            Next
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' Each text value here is passed through clsDBCommon.RpKg and wrapped in single
            ' quotes. A DBNull column becomes an empty string through ToString first. Reading a
            ' column name the row lacks throws, and the Catch passes that exception on to the
            ' caller.
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString()) & "' ")
            ' Both dates are SQLite expressions rather than values computed in .NET, so they take
            ' the local time at the moment the statement runs.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            ' New rows always start with DELETE_FLG 0.
            sbSQL.AppendLine(" , 0 ")
            ' The monthly states are quoted as text, unlike the amounts in the other builders, so
            ' each is stored as whatever string the row holds.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("JUKYU_STATE_" & i.ToString()).ToString()) & "' ")
            Next
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 事業状況（明細）テーブル　CREATE
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_Detail(ByVal p_drRow As DataRow) As String

        ' Builds the INSERT for T_JKSDAITYO_DETAIL. It names 72 columns: 7 fixed, five amounts for
        ' each of 12 months, and five yearly totals.
        Try

            Dim sbSQL As New StringBuilder()

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_DETAIL ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            ' Columns are interleaved by month (FEES_AMOUNT_1, REDUCE_AMOUNT_1, PAY_AMOUNT_1,
            ' ADD_AMOUNT_1, TOTAL_AMOUNT_1, then FEES_AMOUNT_2 and so on), and the value loop
            ' below must keep exactly that order.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , FEES_AMOUNT_" & i.ToString())
                sbSQL.AppendLine(" , REDUCE_AMOUNT_" & i.ToString())
                sbSQL.AppendLine(" , PAY_AMOUNT_" & i.ToString())
                sbSQL.AppendLine(" , ADD_AMOUNT_" & i.ToString())
                sbSQL.AppendLine(" , TOTAL_AMOUNT_" & i.ToString())
            Next
            sbSQL.AppendLine(" , FEES_TOTAL ")
            sbSQL.AppendLine(" , REDUCE_TOTAL ")
            sbSQL.AppendLine(" , PAY_TOTAL ")
            sbSQL.AppendLine(" , ADD_TOTAL ")
            sbSQL.AppendLine(" , ALL_TOTAL ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,0 ")

            ' Amounts are not quoted here. The text that clsCommon.funcCnvToDBData returns is
            ' spliced into the statement as the literal itself, so that function decides how an
            ' empty or null amount appears in the SQL.
            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_" & i.ToString()))) '報酬
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_" & i.ToString()))) '減額
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_" & i.ToString()))) '実支給
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_" & i.ToString()))) '加算
                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_" & i.ToString()))) '支給額合計
            Next

            ' The totals are copied from the row as they are; nothing here checks that they equal
            ' the sum of the twelve monthly amounts.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL"))) '報酬
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL"))) '減額
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL"))) '実支給
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL"))) '加算
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL"))) '支給額合計
            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 事業状況（停止届）テーブル　CREATE
    ''' </summary>
    Private Function CreateSQL_InsertJksDaityo_Teishi(ByVal p_drRow As DataRow) As String

        ' Builds the INSERT for T_JKSDAITYO_TEISHI with 19 columns, 12 of them monthly stop flags,
        ' in the same fixed-column layout as the other two yearly tables.
        Try

            Dim sbSQL As New StringBuilder()


            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_JKSDAITYO_TEISHI ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" , DELETE_FLG ")

            For i As Integer = 1 To 12
                sbSQL.AppendLine(" , TEISHI_FLG_" & i.ToString())
            Next

            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("   '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            sbSQL.AppendLine(" , '" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString()) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,0 ")

            ' Each flag is read as a string, and "0" is replaced by an empty string before
            ' conversion. For example, TEISHI_FLG_3 = "0" is written the same way as an empty
            ' flag, while "1" passes through unchanged.
            For i As Integer = 1 To 12
                Dim Teishi_Flg As String = p_drRow("TEISHI_FLG_" & i.ToString()).ToString
                If Teishi_Flg = "0" Then
                    Teishi_Flg = ""
                End If

                sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(Teishi_Flg))
            Next

            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 事業者情報の支給決定前の過去賃支給額をスナップショット保存
    ''' </summary>
    Private Function CreateSQL_InsertSinseiInfo_BefKingaku(ByVal p_drRow As DataRow) As String

        ' Builds the INSERT for T_SHINSEIINFO_BEF_KINGAKU from one row. Only the month-1 amount
        ' columns and the five totals are copied, and the row must also carry SERIAL_NUMBER.
        Try

            Dim sbSQL As New StringBuilder()

            sbSQL.AppendLine("")
            sbSQL.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU ")
            sbSQL.AppendLine("(")
            sbSQL.AppendLine("   CERTIFICATION_ID ")
            sbSQL.AppendLine(" , SERIAL_NUMBER ")
            sbSQL.AppendLine(" , TARGET_YEAR ")
            sbSQL.AppendLine(" , DELETE_FLG ")
            sbSQL.AppendLine(" , FEES_AMOUNT_1 ")
            sbSQL.AppendLine(" , REDUCE_AMOUNT_1 ")
            sbSQL.AppendLine(" , PAY_AMOUNT_1 ")
            sbSQL.AppendLine(" , ADD_AMOUNT_1 ")
            sbSQL.AppendLine(" , TOTAL_AMOUNT_1 ")
            sbSQL.AppendLine(" , FEES_TOTAL ")
            sbSQL.AppendLine(" , REDUCE_TOTAL ")
            sbSQL.AppendLine(" , PAY_TOTAL ")
            sbSQL.AppendLine(" , ADD_TOTAL ")
            sbSQL.AppendLine(" , ALL_TOTAL ")
            ' Unlike the other three builders, the audit columns come last in this list, and the
            ' values at the end of the VALUES list follow that same order.
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(p_drRow("CERTIFICATION_ID").ToString()) & "' ")
            ' SERIAL_NUMBER is appended without quotes or conversion, so its string form becomes a
            ' bare literal in the statement.
            sbSQL.AppendLine(" , " & p_drRow("SERIAL_NUMBER"))
            sbSQL.AppendLine(" ,'" & clsDBCommon.RpKg(p_drRow("TARGET_YEAR").ToString()) & "' ")
            ' DELETE_FLG is fixed at 0 here as in the other builders, and sits fourth to match its
            ' position in the column list.
            sbSQL.AppendLine(" ,0 ")
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_AMOUNT_1"))) '報酬
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_AMOUNT_1"))) '減額
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_AMOUNT_1"))) '実支給
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_AMOUNT_1"))) '加算
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("TOTAL_AMOUNT_1"))) '支給額合計

            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("FEES_TOTAL"))) '報酬
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("REDUCE_TOTAL"))) '減額
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("PAY_TOTAL"))) '実支給
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ADD_TOTAL"))) '加算
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(p_drRow("ALL_TOTAL"))) '支給額合計
            ' Creation and update times again come from SQLite when the statement runs, with the
            ' current user ID written for both.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")

            sbSQL.AppendLine(" ) ")

            Return sbSQL.ToString()
        Catch ex As Exception
            ' Rethrowing means the caller never receives a partly built statement; the Return
            ' above is reached only when every column was read.
            Throw ex
        End Try
    End Function
End Class
