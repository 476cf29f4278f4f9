' Builds the text of one INSERT statement for T_SHINSEIINFO_BEF_KINGAKU, holding the amounts
' before the payment decision period for one certification and serial number. The function first
' asks clsCalcCommon for five monthly figures at the start month and five yearly figures for the
' year taken from that month, picking each figure by a code from 1 to 5. It then writes them, with
' key, flag and audit values, into a fixed column list in matching order. It returns the SQL
' string without running it, so the caller runs it.
Partial Public Class frmSCRA050001
    Inherits Form


#Region "INSERT SQL (支給決定期間前の金額)"

    ''' <summary>
    ''' INSERT SQL (支給決定期間前の金額)
    ''' </summary>
    ''' <param name="dtDetail"></param>
    ''' <param name="strCertificationId"></param>
    ''' <param name="iSerialNo"></param>
    ''' <param name="dtStartYm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertSinseiInfoBefKingaku( _
                        ByVal dtDetail As DataTable _
                      , ByVal strCertificationId As String _
                      , ByVal iSerialNo As Integer _
                      , ByVal dtStartYm As DateTime) As String
        ' All ten lookups run before any SQL text is built, so a failing lookup leaves no partial
        ' statement; codes 1 to 5 pick fees, reduction, recovery, addition and payment, in the
        ' same order as the columns below.
        Try
            '支給額(月額一般)
            Dim curFeesAmount1 As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 1, strCertificationId)
            '減額額(月額一般)
            Dim curReduceAmount1 As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 2, strCertificationId)
            '還収額(月額一般)
            Dim curPayAmount1 As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 3, strCertificationId)
            '追給額(月額一般)
            Dim curAddAmount1 As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 4, strCertificationId)
            '支払額(月額一般)
            Dim curTotalAmount1 As Decimal = clsCalcCommon.funcGetSikyuGetsugaku(dtStartYm, dtDetail, 5, strCertificationId)

            '対象年
            Dim iYear As Integer = clsCalcCommon.funcDate2year(dtStartYm)

            '支給額(年額一般)
            Dim curFeesTotal As Decimal = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 1, strCertificationId)
            '減額額(年額一般)
            Dim curReduceTotal As Decimal = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 2, strCertificationId)
            '還収額(年額一般)
            Dim curPayTotal As Decimal = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 3, strCertificationId)
            '追給額(年額一般)
            Dim curAddTotal As Decimal = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 4, strCertificationId)
            '支払額(年額一般)
            Dim curAllTotal As Decimal = clsCalcCommon.funcGetSikyuNendogaku(iYear, dtDetail, 5, strCertificationId)

            Dim sbSQL As New System.Text.StringBuilder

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
            sbSQL.AppendLine(" , CREATE_DATE ")
            sbSQL.AppendLine(" , CREATE_USER_ID ")
            sbSQL.AppendLine(" , UPDATE_DATE ")
            sbSQL.AppendLine(" , UPDATE_USER_ID ")
            sbSQL.AppendLine(" ) ")
            sbSQL.AppendLine("VALUES ")
            sbSQL.AppendLine(" ( ")
            ' The certification id goes through clsDBCommon.RpKg and is quoted, while the serial
            ' number is written bare as an integer literal.
            sbSQL.AppendLine("  '" & clsDBCommon.RpKg(strCertificationId) & "' ")
            sbSQL.AppendLine(" , " & iSerialNo)
            ' TARGET_YEAR gets the year as quoted text, so a year of 2020 is written as '2020'.
            sbSQL.AppendLine(" , '" & iYear.ToString() & "' ")
            ' DELETE_FLG is fixed at 0 for every row this function builds.
            sbSQL.AppendLine(" ,0 ")

            '支給額(月額一般)
            '減額額(月額一般)
            '還収額(月額一般)
            '追給額(月額一般)
            '支払額(月額一般)
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curFeesAmount1))
            ' Values are matched to columns by position only, so adding or moving a column means
            ' editing the column list and this VALUES list together.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curReduceAmount1))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curPayAmount1))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curAddAmount1))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curTotalAmount1))

            '支給額(年額一般)
            '減額額(年額一般)
            '還収額(年額一般)
            '追給額(年額一般)
            '支払額(年額一般)
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curFeesTotal))
            ' The yearly totals are keyed by iYear rather than by the start month itself.
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curReduceTotal))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curPayTotal))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curAddTotal))
            sbSQL.AppendLine(" , " & clsCommon.funcCnvToDBData(curAllTotal))

            ' datetime('now', 'localtime') is SQLite syntax that the database evaluates when the
            ' statement runs, so the create and update times come from the database clock at
            ' execution, not from when this string was built.
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            ' Single quotes in the user id are doubled so they cannot close the literal early; a'b
            ' becomes 'a''b'.
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ,  datetime('now' , 'localtime') ")
            sbSQL.AppendLine(" ,  '" & Replace(clsDefine._strUserID, "'", "''") & "' ")
            sbSQL.AppendLine(" ) ")

            ' Only the text is returned; nothing is executed here.
            Return sbSQL.ToString()
        Catch ex As Exception
            ' Any error from the lookups or conversions goes up to the caller, and no SQL is
            ' returned.
            Throw ex
        End Try
    End Function

#End Region

End Class
