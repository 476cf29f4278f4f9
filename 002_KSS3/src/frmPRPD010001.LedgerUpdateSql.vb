' Builds SQL statement strings for the ledger tables by concatenating values from DataRows and
' parameters, with timestamps taken from SQLite's datetime('now','localtime') inside the statement
' text. Text values pass through clsDBCommon.RpKg and are wrapped in single quotes, while amounts
' go through clsCommon.funcCnvToDBData or, for serial numbers, are appended bare. The three update
' builders share one rule that picks a range of month-numbered columns from a start month and the
' row's TARGET_YEAR, and they write only those columns plus the audit fields. None of the
' functions runs SQL; each returns the text for a caller to execute.
Partial Public Class frmPRPD010001
    Inherits System.Windows.Forms.Form

#Region "SQL生成"
    ''' <summary>
    ''' 宅養加算登録 SQL生成
    ''' </summary>
    ''' <param name="dtRow">DataTable1行</param>
    ''' <returns>宅養加算登録 SQL</returns>
    Private Function CreateSQL_InsertJksKasan(ByVal dtRow As System.Data.DataRow) As String

        ' Builds one INSERT for a kasan row that covers all twelve KASAN_KBN columns at once. Both
        ' the create and update audit fields are set to the current local time and the current
        ' user, and DELETE_FLG is set to 0.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            sb.AppendLine("(")
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , CREATE_DATE ")
            sb.AppendLine(" , CREATE_USER_ID ")
            sb.AppendLine(" , UPDATE_DATE ")
            sb.AppendLine(" , UPDATE_USER_ID ")
            sb.AppendLine(" , DELETE_FLG ")
            ' The column loop here and the value loop below both run 1 To 12 in the same order;
            ' changing one without the other would misalign VALUES with the column list or break
            ' the column count.
            For i As Integer = 1 To 12
                sb.AppendLine(" , KASAN_KBN_" & i.ToString())
            Next
            sb.AppendLine(" ) ")
            sb.AppendLine("VALUES ")
            sb.AppendLine(" ( ")
            ' CERTIFICATION_ID and TARGET_YEAR are quoted as text, and a DBNull cell reaches RpKg
            ' as the empty string from ToString rather than as SQL Null.
            sb.AppendLine("   '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "' ")
            sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ,0 ")
            For i As Integer = 1 To 12

                ' Every KASAN_KBN value is written as quoted text, even when the cell is empty, so
                ' this insert never stores Null in these columns.
                sb.AppendLine(" , '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & i.ToString()).ToString) & "' ")
            Next
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 宅養加算更新 SQL生成
    ''' </summary>
    ''' <param name="dtRow">DataTable1行</param>
    ''' <returns>宅養加算更新 SQL</returns>
    Private Function CreateSQL_UpdateJksKasan(ByVal dtRow As System.Data.DataRow, _
                                              ByVal pDtStartYm As Date) As String

        ' Updates the kasan row keyed by CERTIFICATION_ID and TARGET_YEAR. The audit fields are
        ' always written, and KASAN_KBN columns are written only for the month range chosen below.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("UPDATE T_JKSDAITYO_KASAN ")
            sb.AppendLine("SET ")
            sb.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            sb.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            ' intMF and intMT start at 0 and stay 0 when no branch matches, which tells the check
            ' below to write no month columns.
            Dim intYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim intMF As Integer = 0
            Dim intMT As Integer = 0
            ' For start months 1 to 3, a row for intYear gets the range from the start month
            ' through month 3, and a row for intYear + 1 gets months 4 to 6; any other TARGET_YEAR
            ' leaves the range empty. Integer.Parse throws if TARGET_YEAR is not an integer
            ' string, and the exception is rethrown to the caller.
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            ' Both bounds must be nonzero, or the statement updates only UPDATE_DATE and
            ' UPDATE_USER_ID. The For loop also runs zero times if intMF is greater than intMT.
            If intMF <> 0 AndAlso intMT <> 0 Then
                For i As Integer = intMF To intMT
                    ' Each month's value is copied from the same-numbered KASAN_KBN column of
                    ' dtRow, so the row must hold KASAN_KBN_n for every n in the range.
                    sb.AppendLine(" , KASAN_KBN_" & i.ToString() & " = '" & clsDBCommon.RpKg(dtRow("KASAN_KBN_" & i.ToString()).ToString) & "' ")
                Next
            End If
            sb.AppendLine("WHERE ")
            ' The WHERE clause matches on both keys, so only the row for this certification and
            ' year changes. If no row matches, the statement updates nothing.
            sb.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "'")
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "'")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 宅養明細更新 SQL生成
    ''' </summary>
    ''' <param name="dtRow">DataTable1行</param>
    ''' <returns>宅養明細更新 SQL</returns>
    Private Function CreateSQL_UpdateJksDetail(ByVal dtRow As System.Data.DataRow, _
                                              ByVal pDtStartYm As Date) As String

        ' Updates the detail row. The three totals are always overwritten, while the per-month
        ' PAY, ADD and TOTAL amounts are written only for the month range, chosen by the same rule
        ' as in CreateSQL_UpdateJksKasan.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("UPDATE T_JKSDAITYO_DETAIL ")
            sb.AppendLine("SET ")
            sb.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            sb.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            ' The totals go through funcCnvToDBData with no empty check, unlike the monthly
            ' amounts below.
            sb.AppendLine(" , PAY_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("PAY_TOTAL")))
            sb.AppendLine(" , ADD_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("ADD_TOTAL")))
            sb.AppendLine(" , ALL_TOTAL = " & clsCommon.funcCnvToDBData(dtRow("ALL_TOTAL")))
            ' Same month-range selection as CreateSQL_UpdateJksKasan and CreateSQL_UpdateJksUnits;
            ' keeping the three copies identical keeps the three tables updated for the same
            ' months.
            Dim intYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim intMF As Integer = 0
            Dim intMT As Integer = 0
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            ' For each month in the range, all three amount columns are set, so a month is never
            ' half updated.
            If intMF <> 0 AndAlso intMT <> 0 Then
                For i As Integer = intMF To intMT
                    ' DBNull.ToString returns an empty string, so a DBNull cell and an
                    ' empty-string cell both take the Null branch. Any other value goes to
                    ' funcCnvToDBData and is appended without quotes here.
                    If Not dtRow("PAY_AMOUNT_" & i.ToString()).ToString().Equals("") Then
                        sb.AppendLine(" , PAY_AMOUNT_" & i.ToString() & " = " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & i.ToString())))
                    Else
                        sb.AppendLine(" , PAY_AMOUNT_" & i.ToString() & " = Null ")
                    End If
                    If Not dtRow("ADD_AMOUNT_" & i.ToString()).ToString().Equals("") Then
                        sb.AppendLine(" , ADD_AMOUNT_" & i.ToString() & " = " & clsCommon.funcCnvToDBData(dtRow("ADD_AMOUNT_" & i.ToString())))
                    Else
                        sb.AppendLine(" , ADD_AMOUNT_" & i.ToString() & " = Null ")
                    End If
                    If Not dtRow("TOTAL_AMOUNT_" & i.ToString()).ToString().Equals("") Then
                        sb.AppendLine(" , TOTAL_AMOUNT_" & i.ToString() & " = " & clsCommon.funcCnvToDBData(dtRow("TOTAL_AMOUNT_" & i.ToString())))
                    Else
                        sb.AppendLine(" , TOTAL_AMOUNT_" & i.ToString() & " = Null ")
                    End If
                Next
            End If
            ' Keyed the same way as the kasan update, on CERTIFICATION_ID and TARGET_YEAR.
            sb.AppendLine("WHERE ")
            sb.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "'")
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "'")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 宅養単位数更新 SQL生成
    ''' </summary>
    ''' <param name="dtRow">DataTable1行</param>
    ''' <returns>宅養単位数更新 SQL</returns>
    Private Function CreateSQL_UpdateJksUnits(ByVal dtRow As System.Data.DataRow, _
                                              ByVal pDtStartYm As Date) As String

        ' Updates the units row, which unlike the other two tables is also keyed by GROUP_ID. Only
        ' the PAY_AMOUNT columns in the month range are written, and no totals.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("UPDATE T_JKSDAITYO_UNITS ")
            sb.AppendLine("SET ")
            sb.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            sb.AppendLine(" , UPDATE_USER_ID  = '" & clsDBCommon.RpKg(clsDefine._strUserID) & "'")
            ' Same month-range selection as the kasan and detail updates.
            Dim intYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim intMF As Integer = 0
            Dim intMT As Integer = 0
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow("TARGET_YEAR")) = intYear Then
                    intMF = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    intMT = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow("TARGET_YEAR")) = intYear + 1 Then
                    intMF = clsCalcCommon.funcMh2MhNo(4)
                    intMT = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If

            If intMF <> 0 AndAlso intMT <> 0 Then
                For i As Integer = intMF To intMT
                    ' An empty or DBNull cell writes Null; any other value goes through
                    ' funcCnvToDBData.
                    If Not dtRow("PAY_AMOUNT_" & i.ToString()).ToString().Equals("") Then
                        sb.AppendLine(" , PAY_AMOUNT_" & i.ToString() & " = " & clsCommon.funcCnvToDBData(dtRow("PAY_AMOUNT_" & i.ToString())))
                    Else
                        sb.AppendLine(" , PAY_AMOUNT_" & i.ToString() & " = Null ")
                    End If
                Next
            End If
            sb.AppendLine("WHERE ")
            sb.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow("CERTIFICATION_ID").ToString) & "'")
            ' GROUP_ID must exist in dtRow; it narrows the update to one group within the
            ' certification and year.
            sb.AppendLine(" AND GROUP_ID = '" & clsDBCommon.RpKg(dtRow("GROUP_ID").ToString) & "'")
            sb.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow("TARGET_YEAR").ToString) & "'")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報削除 SQL生成
    ''' </summary>
    ''' <param name="strCretificationID">認定ID</param>
    ''' <returns>申請情報削除 SQL</returns>
    Private Function CreateSQL_DeleteShinseiInfo(ByVal strCretificationID As String, _
                                                 ByVal intSerialNo As Integer) As String

        ' Deletes the application rows that match both the certification ID and the serial number,
        ' so rows for other serials under the same certification are kept.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE ")
            sb.AppendLine("FROM   T_SHINSEIINFO  ")
            sb.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCretificationID) & "' ")
            ' The serial number is appended as a bare integer literal because intSerialNo is an
            ' Integer, so it needs no quoting or RpKg.
            sb.AppendLine("AND    SERIAL_NUMBER = " & intSerialNo & " ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 宅養収入削除 SQL生成
    ''' </summary>
    ''' <param name="strCretificationID">認定ID</param>
    ''' <returns>宅養収入削除 SQL</returns>
    Private Function CreateSQL_DeleteJksSyunyu(ByVal strCretificationID As String, _
                                               ByVal intSerialNo As Integer) As String

        ' Deletes the income rows for one certification ID and serial number, using the same key
        ' shape as CreateSQL_DeleteShinseiInfo.
        Try
            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("DELETE ")
            sb.AppendLine("FROM   T_JKSDAITYO_SYUNYU ")
            sb.AppendLine("WHERE  CERTIFICATION_ID = '" & clsDBCommon.RpKg(strCretificationID) & "' ")
            sb.AppendLine("AND    SERIAL_NUMBER = " & intSerialNo & " ")
            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 申請情報_初期金額登録 SQL生成
    ''' </summary>
    ''' <param name="dtDetail">明細テーブル</param>
    ''' <param name="strCertificationId">認定ID</param>
    ''' <returns>申請情報_初期金額登録 SQL</returns>
    Private Function CreateSQL_InsertSinseiInfoBefKingaku(ByVal dtDetail As DataTable, _
                                                          ByVal strCertificationId As String, _
                                                          ByVal iSerialNo As Integer, _
                                                          ByVal dtStartYm As Date) As String

        ' Computes five monthly amounts and five year amounts from dtDetail, then writes them as
        ' one row for the certification, serial number and year. The two lists of calls run before
        ' the StringBuilder is used, so a failure in any of them produces no SQL at all.
        Try
            '月額
            Dim SikyuGetsugaku1, SikyuGetsugaku2, SikyuGetsugaku3, SikyuGetsugaku4, SikyuGetsugaku5 As Decimal
            Dim SikyuNendogaku1, SikyuNendogaku2, SikyuNendogaku3, SikyuNendogaku4, SikyuNendogaku5 As Decimal

            ' The index 1 to 5 selects which amount funcGetSikyuGetsugaku returns for the start
            ' month, and the results fill the _1 amount columns in that order.
            SikyuGetsugaku1 = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 1, strCertificationId)
            SikyuGetsugaku2 = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 2, strCertificationId)
            SikyuGetsugaku3 = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 3, strCertificationId)
            SikyuGetsugaku4 = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 4, strCertificationId)
            SikyuGetsugaku5 = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 5, strCertificationId)

            '年度額
            Dim iYear As Integer = clsCalcCommon.funcDate2year(dtStartYm)
            SikyuNendogaku1 = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 1, strCertificationId)
            SikyuNendogaku2 = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 2, strCertificationId)
            SikyuNendogaku3 = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 3, strCertificationId)
            SikyuNendogaku4 = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 4, strCertificationId)
            SikyuNendogaku5 = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 5, strCertificationId)

            Dim sb As New System.Text.StringBuilder

            sb.AppendLine("")
            sb.AppendLine("INSERT INTO T_SHINSEIINFO_BEF_KINGAKU ")
            sb.AppendLine("(")
            ' The column list and the VALUES list below must keep the same order and count; the
            ' trailing comments on the values mark which column each one fills.
            sb.AppendLine("   CERTIFICATION_ID ")
            sb.AppendLine(" , SERIAL_NUMBER ")
            sb.AppendLine(" , TARGET_YEAR ")
            sb.AppendLine(" , DELETE_FLG ")
            sb.AppendLine(" , FEES_AMOUNT_1 ")
            sb.AppendLine(" , REDUCE_AMOUNT_1 ")
            sb.AppendLine(" , PAY_AMOUNT_1 ")
            sb.AppendLine(" , ADD_AMOUNT_1 ")
            sb.AppendLine(" , TOTAL_AMOUNT_1 ")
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
            sb.AppendLine("  '" & clsDBCommon.RpKg(strCertificationId) & "' ")
            ' iSerialNo is written as a number, while the year on the next line is quoted as text,
            ' matching how the other builders compare TARGET_YEAR.
            sb.AppendLine(" , " & iSerialNo)
            sb.AppendLine(" , '" & iYear.ToString & "' ")
            ' DELETE_FLG starts at 0, as in the kasan insert.
            sb.AppendLine(" ,0 ")
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuGetsugaku1))     'FEES_AMOUNT_1
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuGetsugaku2))     'REDUCE_AMOUNT_1
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuGetsugaku3))     'PAY_AMOUNT_1
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuGetsugaku4))     'ADD_AMOUNT_1
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuGetsugaku5))     'TOTAL_AMOUNT_1
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuNendogaku1))     'FEES_TOTAL
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuNendogaku2))     'REDUCE_TOTAL
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuNendogaku3))     'PAY_TOTAL
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuNendogaku4))     'ADD_TOTAL
            sb.AppendLine(" , " & clsCommon.funcCnvToDBData(SikyuNendogaku5))     'ALL_TOTAL
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ,  datetime('now' , 'localtime') ")
            sb.AppendLine(" ,  '" & clsDBCommon.RpKg(clsDefine._strUserID) & "' ")
            sb.AppendLine(" ) ")

            Return sb.ToString

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
