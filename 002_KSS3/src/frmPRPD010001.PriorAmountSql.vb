Imports KSS3
Imports LANMELIA.clsCommon
Imports LANMELIA.clsDBCommon
Imports System.Text


Partial Public Class frmPRPD010001
    Inherits Form

    ''' <summary>
    ''' Display modes passed as integers to the search SQL builders. Those builders add the
    ''' T_SHINSEIINFO and T_STATE_MANAGE joins only for eDecide and eDisp.
    ''' CreateSQL_SearchCommonCondition uses the same value to choose its predicates: eCsvIn filters
    ''' the base table by an ID list, eDecide by one state serial number, and eDisp by every
    ''' matching state record of the school and year.
    ''' </summary>
    Private Enum enDispMode As Integer
        eDefault = 0
        eCsvIn = 1
        eDecide = 2
        eDisp = 3
    End Enum

#Region "INSERT文作成処理"
    ''' <summary>
    ''' 過年度分金額insert文を作成する
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <param name="strCertificationId"></param>
    ''' <param name="iSerialNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoBefKingakuDtl(ByVal dtRow As DataRow, ByVal strCertificationId As String, ByVal iSerialNo As Integer) As String
        ' The built statement is assigned here only once building has finished, and the Catch
        ' rethrows before the Return, so a failed build gives the caller an exception and no
        ' string.
        Dim strResult As String

        Try
            Dim sb As New StringBuilder

            sb.AppendLine("")
            ' The column list fixes the order the VALUES list must follow position for position:
            ' four key and flag columns, five amounts for each of twelve periods, five totals,
            ' then four audit columns, which makes 73 in all. Adding or moving a column here means
            ' adding its value at the same place below, or the counts no longer match.
            sb.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , DELETE_FLG ")
            ' Each period from 1 to 12 repeats the same five columns in the same order: fees,
            ' reduction, payment, addition, total. The value block below keeps that order for each
            ' period.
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
            ' The grand totals are read from the row as they are given. Nothing here sums them
            ' from the period columns, so the row must already hold consistent totals.
            sb.AppendLine(" , FEES_TOTAL ")
            sb.AppendLine(" , REDUCE_TOTAL ")
            sb.AppendLine(" , PAY_TOTAL ")
            sb.AppendLine(" , ADD_TOTAL ")
            sb.AppendLine(" , ALL_TOTAL ")
            ' The audit columns are filled from the clock and the logged-in user ID, not from
            ' dtRow.
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" ) ")

            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' The certification ID is passed through RpKg and quoted. The serial number is written
            ' as a bare integer, so 3 becomes " , 3".
            sb.AppendLine("  '" & RpKg(strCertificationId) & "' ")
            sb.AppendLine(" , " & iSerialNo)

            ' TARGET_YEAR is wrapped in quotes around whatever funcCnvToDBData returns, so it is
            ' stored as text. The amount columns below are appended without quotes.
            sb.AppendLine(" , " & "'" & funcCnvToDBData(dtRow("TARGET_YEAR")) & "' ")
            ' New rows are always written with DELETE_FLG 0, the same value
            ' CreateSQL_InsertStateManage uses.
            sb.AppendLine(" ,0 ")

            ' Each amount is read from dtRow by column name, so the row must contain every column
            ' named here, or the lookup throws. The converted value goes into the SQL unquoted,
            ' exactly as funcCnvToDBData returns it.
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_1")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_1")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_1")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_1")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_1")))

            ' Periods 2 to 12 repeat the period 1 block exactly, changing only the numeric suffix.
            ' That suffix must match the column list above.
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_2")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_2")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_2")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_2")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_2")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_3")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_3")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_3")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_3")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_3")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_4")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_4")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_4")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_4")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_4")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_5")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_5")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_5")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_5")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_5")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_6")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_6")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_6")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_6")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_6")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_7")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_7")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_7")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_7")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_7")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_8")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_8")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_8")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_8")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_8")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_9")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_9")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_9")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_9")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_9")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_10")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_10")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_10")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_10")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_10")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_11")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_11")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_11")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_11")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_11")))

            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_AMOUNT_12")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_AMOUNT_12")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_AMOUNT_12")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_AMOUNT_12")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("TOTAL_AMOUNT_12")))

            ' The five totals follow the sixty period values in the same order as their columns:
            ' fees, reduction, payment, addition, all.
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("FEES_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("REDUCE_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("PAY_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ADD_TOTAL")))
            sb.AppendLine(" , " & funcCnvToDBData(dtRow("ALL_TOTAL")))

            'CREATE_DATE
            'CREATE_USER_ID
            'UPDATE_DATE
            'UPDATE_USER_ID
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' The creation and update columns get the same user ID and the same SQLite local-time
            ' expression. Because that expression is evaluated once when the statement runs, both
            ' timestamps are equal on insert.
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDefine._strUserID & "' ")


            ' This closes the VALUES list. The statement ends without a semicolon.
            sb.AppendLine(" ) ")

            strResult = sb.ToString()
        Catch ex As Exception
            ' The Catch only rethrows, so any error, such as a column missing from dtRow, reaches
            ' the caller unchanged.
            Throw ex
        End Try
        ' The result is the full INSERT text for one detail row. Executing it is left to the
        ' caller.
        Return strResult
    End Function

#End Region
End Class
