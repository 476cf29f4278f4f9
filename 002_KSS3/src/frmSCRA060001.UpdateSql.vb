' Builds SQL statement strings for this form from DataRow values, a few screen controls and the
' current user ID; none of the functions runs a statement, each only returns text. Every UPDATE
' stamps UPDATE_DATE with the database's local time and UPDATE_USER_ID with clsDefine._strUserID.
' The state, addition, detail and unit builders share one rule that picks a range of
' month-numbered columns from a start date and the row's TARGET_YEAR, so only those months are
' rewritten. CreateSQL_UpdateJksBase writes CERTIFICATION_ID_FLG back into the passed row before
' reading it again, so the row is changed as a side effect. Monthly numeric amounts go through
' ToSqlNumber, and text values go through clsDBCommon.RpKg inside single quotes.
Imports KSS3
#Region "Option"

Imports GrapeCity.ActiveReports

#End Region

Partial Public Class frmSCRA060001

    Inherits System.Windows.Forms.Form
#Region "定数"
#End Region


#Region "メソッド"

    ''' <summary>
    ''' Jks収入更新文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJKsSyunyu(ByVal dtRow As DataRow _
                                               , ByVal iSerialNo As Integer) As String
        ' Builds the UPDATE for T_JKSDAITYO_SYUNYU. Every SET value except the timestamp and user
        ' ID is read from the row, passed through clsDBCommon.RpKg and quoted, so each column,
        ' income included, is written as a text literal. The row must contain every named column,
        ' or DataRow.Item throws ArgumentException.
        Dim sSQL As String

        Try
            Dim Build As New System.Text.StringBuilder

            Build.AppendLine("UPDATE T_JKSDAITYO_SYUNYU ")
            Build.AppendLine(" SET ")
            Build.AppendLine(" KIKAN_KBN ='" + clsDBCommon.RpKg(dtRow.Item("KIKAN_KBN")) + "' ")
            Build.AppendLine(" ,GUARDIAN_1_KAKUNIN ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_KAKUNIN")) + "' ")
            Build.AppendLine(" ,GUARDIAN_1_INCOME ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME")) + "' ")
            Build.AppendLine(" ,GUARDIAN_2_KAKUNIN ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_KAKUNIN")) + "' ")
            Build.AppendLine(" ,GUARDIAN_2_INCOME ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME")) + "' ")
            Build.AppendLine(" ,KASAN_KBN ='" + clsDBCommon.RpKg(dtRow.Item("KASAN_KBN")) + "' ")
            ' datetime('now','localtime') is evaluated by the database (SQLite syntax), so the
            ' timestamp reflects the database host's local clock, not the client's.
            Build.AppendLine(" ,UPDATE_DATE = datetime('now' , 'localtime') ")
            Build.AppendLine(" ,UPDATE_USER_ID ='" + clsDefine._strUserID + "' ")
            Build.AppendLine(" ,SHINSEI_SHINAI_FLG ='" + clsDBCommon.RpKg(dtRow.Item("SHINSEI_SHINAI_FLG")) + "' ")
            Build.AppendLine(" ,GUARDIAN_1_INCOME_2 ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_1_INCOME_2")) + "' ")
            Build.AppendLine(" ,GUARDIAN_2_INCOME_2 ='" + clsDBCommon.RpKg(dtRow.Item("GUARDIAN_2_INCOME_2")) + "' ")
            ' The target row is chosen by CERTIFICATION_ID together with SERIAL_NUMBER, both read
            ' from the DataRow.
            Build.AppendLine(" WHERE CERTIFICATION_ID = '" + clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID")) + "' ")
            Build.AppendLine(" AND SERIAL_NUMBER = '" + clsDBCommon.RpKg(dtRow.Item("SERIAL_NUMBER")) + "'")

            sSQL = Build.ToString


        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Jksベース更新（区分）文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksBase(ByVal dtRow As DataRow _
                                              , ByVal pStrCurrentApplyKubun As String _
                                              , ByVal pStrFutureJukyuExistsFlg As String _
                                              , ByVal pStrKasanKbn As String) As String
        ' Builds the UPDATE for T_JKSDAITYO_BASE. The three plan amounts are always written.
        ' Status, flag and suspension dates are written only when pStrFutureJukyuExistsFlg is
        ' numerically zero, and the notice date and document number only when
        ' pStrCurrentApplyKubun equals C_REPORT_KBN.
        Dim sSQL As String

        Try
            Dim Build As New System.Text.StringBuilder

            Build.AppendLine("UPDATE T_JKSDAITYO_BASE ")
            Build.AppendLine("SET ")
            Build.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            Build.AppendLine(" , UPDATE_USER_ID  = '" + clsDefine._strUserID + "'")
            ' Each plan amount is passed with the addition category and the row's
            ' CERTIFICATE_STATUS to clsCommon.ConvAllowDBData, then to funcCnvToDBData, and is
            ' placed without quotes. So the result must already be a complete SQL literal. Only
            ' PLAN_ADD_AMOUNT passes 1 as the third argument; the base and pay amounts pass 0.
            Build.AppendLine(" , PLAN_BASE_AMOUNT = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_BASE_AMOUNT").ToString, pStrKasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))
            Build.AppendLine(" , PLAN_ADD_AMOUNT  = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_ADD_AMOUNT").ToString, pStrKasanKbn, 1, dtRow.Item("CERTIFICATE_STATUS").ToString)))
            Build.AppendLine(" , PLAN_PAY_AMOUNT  = " & clsCommon.funcCnvToDBData(clsCommon.ConvAllowDBData(dtRow.Item("PLAN_PAY_AMOUNT").ToString, pStrKasanKbn, 0, dtRow.Item("CERTIFICATE_STATUS").ToString)))

            '確定前
            If CDbl(pStrFutureJukyuExistsFlg) = 0 Then
                Build.AppendLine(" , CERTIFICATE_STATUS = '" + clsDBCommon.RpKg(dtRow.Item("CERTIFICATE_STATUS").ToString) + "' ")
                ' The flag becomes 0 for statuses "2", "11", "21" and "22" and 1 for anything
                ' else. For example, status "11" gives 0 and status "3" gives 1. The comparisons
                ' are made against the row's value as stored.
                If dtRow.Item("CERTIFICATE_STATUS") <> "2" AndAlso dtRow.Item("CERTIFICATE_STATUS") <> "11" AndAlso dtRow.Item("CERTIFICATE_STATUS") <> "21" AndAlso dtRow.Item("CERTIFICATE_STATUS") <> "22" Then
                    ' The flag is stored into the caller's DataRow, not just the SQL, so the check
                    ' on it further down and any later reader of the row see this value.
                    dtRow.Item("CERTIFICATION_ID_FLG") = 1
                Else
                    dtRow.Item("CERTIFICATION_ID_FLG") = 0
                End If
                Build.AppendLine(" , CERTIFICATION_ID_FLG = " & dtRow.Item("CERTIFICATION_ID_FLG"))
                ' A suspension date column is added only when the row's value is not DBNull. A
                ' null in the row therefore leaves the existing database value untouched instead
                ' of clearing it.
                If Not IsDBNull(dtRow.Item("SASHITOME_START_DT")) Then
                    Build.AppendLine(" , SASHITOME_START_DT = " + clsCommon.funcCnvDateToDBDate(dtRow.Item("SASHITOME_START_DT")))
                End If
                If Not IsDBNull(dtRow.Item("SASHITOME_END_DT")) Then
                    Build.AppendLine(" , SASHITOME_END_DT = " + clsCommon.funcCnvDateToDBDate(dtRow.Item("SASHITOME_END_DT")))
                End If
            End If

            '画面の通知書確定日・文章番号は、区分が新規のみ更新する
            '更新条件が適用する区分の"02"（訂正処理）の条件と不一致
            If pStrCurrentApplyKubun = C_REPORT_KBN Then

                ' Reads the flag set above. When the future flag was nonzero that block was
                ' skipped, so this test uses whatever CERTIFICATION_ID_FLG the row already held.
                ' Only one of CBUNSYO_NO_OK and CBUNSYO_NO_NG is written, and the other keeps its
                ' stored value.
                If dtRow.Item("CERTIFICATION_ID_FLG") = 0 Then
                    '不受給以外の場合
                    Build.AppendLine(" , CERTIFICATE_DAY = " + clsCommon.funcCnvDateToDBDate(dtRow.Item("CERTIFICATE_DAY").ToString))
                    Build.AppendLine(" , CBUNSYO_NO_OK = '" + clsDBCommon.RpKg(txtCBunSyoNoOk.Text) + "' ")
                Else
                    '不受給の場合
                    Build.AppendLine(" , CERTIFICATE_DAY = Null ")
                    Build.AppendLine(" , CBUNSYO_NO_NG = '" + clsDBCommon.RpKg(txtCBunSyoNoNg.Text) + "' ")
                End If
            End If

            ' The key is CERTIFICATION_ID alone, so every T_JKSDAITYO_BASE row with that ID
            ' receives the same values.
            Build.AppendLine("WHERE ")
            Build.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "'")

            sSQL = Build.ToString


        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Jks状態更新文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksState(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String
        ' Builds the UPDATE for T_JKSDAITYO_STATE. Only the JUKYU_STATE_n columns inside the month
        ' range chosen below are written, each as a quoted text value from the row.
        Dim sSQL As String
        Dim Build As New System.Text.StringBuilder

        Try
            Build = New System.Text.StringBuilder
            Build.AppendLine("")
            Build.AppendLine("UPDATE T_JKSDAITYO_STATE ")
            Build.AppendLine("SET ")
            Build.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            Build.AppendLine(" , UPDATE_USER_ID  = '" + clsDefine._strUserID + "'")
            ' iTargetYear is the year clsCalcCommon.funcDate2year derives from the start date. The
            ' row's TARGET_YEAR is compared with it and with the year after it.
            Dim iTargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim istMhno As Integer = 0
            Dim iedMhno As Integer = 0
            ' For a start month of 1 to 3, a row of iTargetYear covers the start month through
            ' month 3. A row of iTargetYear + 1 covers months 4 to 6, each converted by
            ' funcMh2MhNo. For example, a start month of 2 and a row of iTargetYear select
            ' funcMh2MhNo(2) through funcMh2MhNo(3).
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If
            ' Both numbers stay 0 when TARGET_YEAR matches neither year. The statement then only
            ' touches the timestamp and user columns. Integer.Parse above throws if TARGET_YEAR is
            ' not an integer string.
            If istMhno <> 0 AndAlso iedMhno <> 0 Then
                ' Column names are formed by appending the number, so the row must hold
                ' JUKYU_STATE_n for every n in the range, or DataRow.Item throws.
                For i As Integer = istMhno To iedMhno
                    Build.AppendLine(" , " _
                                     & "JUKYU_STATE_" & i.ToString _
                                     & " = '" & clsDBCommon.RpKg(dtRow.Item("JUKYU_STATE_" & i.ToString).ToString) & "' ")
                Next
            End If

            Build.AppendLine("WHERE ")
            Build.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "'")
            ' The key is CERTIFICATION_ID plus TARGET_YEAR, so one statement covers one year's
            ' row.
            Build.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "'")

            sSQL = Build.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' 加算登録件数取得文字列
    ''' </summary>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_CountJksKasan(ByVal pStrCertificationId As String _
                                             , ByVal pStrTargetYear As String) As String
        ' Builds a SELECT returning the number of T_JKSDAITYO_KASAN rows, in a column named COUNT,
        ' for the given CERTIFICATION_ID and TARGET_YEAR. These are the same two columns the
        ' insert writes and the update below keys on.
        Dim sSQL As String

        Try
            Dim Build As New System.Text.StringBuilder

            Build.AppendLine("SELECT COUNT(*) AS COUNT")
            Build.AppendLine("FROM T_JKSDAITYO_KASAN ")
            Build.AppendLine("WHERE ")
            Build.AppendLine("  CERTIFICATION_ID = '" & clsDBCommon.RpKg(pStrCertificationId) & "' ")
            Build.AppendLine("   AND TARGET_YEAR = '" & clsDBCommon.RpKg(pStrTargetYear) & "' ")

            sSQL = Build.ToString
        Catch ex As Exception
            Throw ex
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Jks加算Insert文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_InsertJksKasan(ByVal dtRow As DataRow _
                                             ) As String
        ' Builds an INSERT for T_JKSDAITYO_KASAN. It sets the key, identical create and update
        ' stamps, DELETE_FLG 0, and all twelve KASAN_KBN columns from the row as text.
        Dim sSQL As String

        Try
            Dim Build As New System.Text.StringBuilder
            Build.AppendLine("")
            Build.AppendLine("INSERT INTO T_JKSDAITYO_KASAN")
            Build.AppendLine("(")
            Build.AppendLine("   CERTIFICATION_ID ")
            Build.AppendLine(" , TARGET_YEAR ")
            Build.AppendLine(" , CREATE_DATE ")
            Build.AppendLine(" , CREATE_USER_ID ")
            Build.AppendLine(" , UPDATE_DATE ")
            Build.AppendLine(" , UPDATE_USER_ID ")
            Build.AppendLine(" , DELETE_FLG ")
            ' The column list and the VALUES list use the same 1 to 12 loop, so the twelve names
            ' and twelve values line up by position.
            For i As Integer = 1 To 12
                Build.AppendLine(" , KASAN_KBN_" & i.ToString)
            Next
            Build.AppendLine(" ) ")
            Build.AppendLine("VALUES ")
            Build.AppendLine(" ( ")
            Build.AppendLine("   '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "' ")
            Build.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "' ")
            Build.AppendLine(" ,  datetime('now' , 'localtime') ")
            Build.AppendLine(" ,  '" + clsDefine._strUserID + "' ")
            Build.AppendLine(" ,  datetime('now' , 'localtime') ")
            Build.AppendLine(" ,  '" + clsDefine._strUserID + "' ")
            ' A newly inserted row always starts with DELETE_FLG 0.
            Build.AppendLine(" ,0 ")
            For i As Integer = 1 To 12
                Build.AppendLine(" , '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN_" & i.ToString).ToString) & "' ")
            Next
            Build.AppendLine(" ) ")

            sSQL = Build.ToString

        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Jks加算更新文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksKasan(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String
        ' Builds the UPDATE for T_JKSDAITYO_KASAN. It uses the same month-range rule as the state
        ' update and rewrites only KASAN_KBN_n within that range, each as quoted text.
        Dim sSQL As String

        Dim Build As System.Text.StringBuilder


        Try
            Build = New System.Text.StringBuilder
            Build.AppendLine("")
            Build.AppendLine("UPDATE T_JKSDAITYO_KASAN ")
            Build.AppendLine("SET ")
            Build.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            Build.AppendLine(" , UPDATE_USER_ID  = '" + clsDefine._strUserID + "'")
            Dim iTargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim istMhno As Integer = 0
            Dim iedMhno As Integer = 0
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If
            If istMhno <> 0 AndAlso iedMhno <> 0 Then
                For i As Integer = istMhno To iedMhno
                    Build.AppendLine(" , " _
                                     & "KASAN_KBN_" & i.ToString _
                                     & " = '" & clsDBCommon.RpKg(dtRow.Item("KASAN_KBN_" & i.ToString).ToString) & "' ")
                Next
            End If
            ' The key is CERTIFICATION_ID plus TARGET_YEAR, matching the insert above.
            Build.AppendLine("WHERE ")
            Build.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "'")
            Build.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "'")

            sSQL = Build.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' JKs明細更新文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksDetail(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String
        ' Builds the UPDATE for T_JKSDAITYO_DETAIL. The three totals are always written, and the
        ' PAY, ADD and TOTAL amount for each month in the range are written as numbers or Null.
        Dim sSQL As String

        Dim Build As System.Text.StringBuilder

        Try
            Build = New System.Text.StringBuilder
            Build.AppendLine("")
            Build.AppendLine("UPDATE T_JKSDAITYO_DETAIL ")
            Build.AppendLine("SET ")
            Build.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            Build.AppendLine(" , UPDATE_USER_ID  = '" + clsDefine._strUserID + "'")
            ' The totals are written on every call, whatever month range is chosen. Their literal
            ' form comes from clsCommon.funcCnvToDBData.
            Build.AppendLine(" , PAY_TOTAL = " & clsCommon.funcCnvToDBData(dtRow.Item("PAY_TOTAL")))
            Build.AppendLine(" , ADD_TOTAL = " & clsCommon.funcCnvToDBData(dtRow.Item("ADD_TOTAL")))
            Build.AppendLine(" , ALL_TOTAL = " & clsCommon.funcCnvToDBData(dtRow.Item("ALL_TOTAL")))

            Dim iTargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim istMhno As Integer = 0
            Dim iedMhno As Integer = 0
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If
            If istMhno <> 0 AndAlso iedMhno <> 0 Then
                For i As Integer = istMhno To iedMhno
                    ' DBNull.ToString returns an empty string, so a null or blank cell becomes SQL
                    ' Null. Anything else must be parseable by ToSqlNumber, or a FormatException
                    ' reaches the caller.
                    If Not dtRow.Item("PAY_AMOUNT_" & i.ToString).ToString.Equals("") Then
                        Build.AppendLine(" , " _
                                         & "PAY_AMOUNT_" & i.ToString _
                                         & " = " & ToSqlNumber(dtRow.Item("PAY_AMOUNT_" & i.ToString)))
                    Else
                        Build.AppendLine(" , " _
                                         & "PAY_AMOUNT_" & i.ToString _
                                         & " = Null ")
                    End If
                    If Not dtRow.Item("ADD_AMOUNT_" & i.ToString).ToString.Equals("") Then
                        Build.AppendLine(" , " _
                                         & "ADD_AMOUNT_" & i.ToString _
                                         & " = " & ToSqlNumber(dtRow.Item("ADD_AMOUNT_" & i.ToString)))
                    Else
                        Build.AppendLine(" , " _
                                         & "ADD_AMOUNT_" & i.ToString _
                                         & " = Null ")
                    End If
                    If Not dtRow.Item("TOTAL_AMOUNT_" & i.ToString).ToString.Equals("") Then
                        Build.AppendLine(" , " _
                                         & "TOTAL_AMOUNT_" & i.ToString _
                                         & " = " & ToSqlNumber(dtRow.Item("TOTAL_AMOUNT_" & i.ToString)))
                    Else
                        Build.AppendLine(" , " _
                                         & "TOTAL_AMOUNT_" & i.ToString _
                                         & " = Null ")
                    End If
                Next
            End If

            Build.AppendLine("WHERE ")
            Build.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "'")
            Build.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "'")

            sSQL = Build.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' Jks単位更新文字列編集
    ''' </summary>
    ''' <param name="dtRow"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_UpdateJksUnits(ByVal dtRow As DataRow, ByVal pDtStartYm As Date) As String
        ' Builds the UPDATE for T_JKSDAITYO_UNITS. It applies the same month-range rule and writes
        ' only PAY_AMOUNT_n, with blank or null cells becoming Null.
        Dim sSQL As String

        Dim Build As System.Text.StringBuilder

        Try
            Build = New System.Text.StringBuilder
            Build.AppendLine("")
            Build.AppendLine("UPDATE T_JKSDAITYO_UNITS ")
            Build.AppendLine("SET ")
            Build.AppendLine("   UPDATE_DATE  = datetime('now' , 'localtime')")
            Build.AppendLine(" , UPDATE_USER_ID  = '" + clsDefine._strUserID + "'")

            Dim iTargetYear As Integer = clsCalcCommon.funcDate2year(pDtStartYm)
            Dim istMhno As Integer = 0
            Dim iedMhno As Integer = 0
            If pDtStartYm.Month <= 3 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 6 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            ElseIf pDtStartYm.Month <= 12 Then
                If Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear Then
                    istMhno = clsCalcCommon.funcMh2MhNo(pDtStartYm.Month)
                    iedMhno = clsCalcCommon.funcMh2MhNo(3)
                ElseIf Integer.Parse(dtRow.Item("TARGET_YEAR")) = iTargetYear + 1 Then
                    istMhno = clsCalcCommon.funcMh2MhNo(4)
                    iedMhno = clsCalcCommon.funcMh2MhNo(6)
                End If
            End If
            If istMhno <> 0 AndAlso iedMhno <> 0 Then
                For i As Integer = istMhno To iedMhno
                    If Not dtRow.Item("PAY_AMOUNT_" & i.ToString).ToString.Equals("") Then
                        Build.AppendLine(" , " _
                                         & "PAY_AMOUNT_" & i.ToString _
                                         & " = " & ToSqlNumber(dtRow.Item("PAY_AMOUNT_" & i.ToString)))
                    Else
                        Build.AppendLine(" , " _
                                         & "PAY_AMOUNT_" & i.ToString _
                                         & " = Null ")
                    End If
                Next
            End If
            Build.AppendLine("WHERE ")
            Build.AppendLine(" CERTIFICATION_ID = '" & clsDBCommon.RpKg(dtRow.Item("CERTIFICATION_ID").ToString) & "'")
            ' Unlike the other yearly tables, this key also includes GROUP_ID, so the row needs a
            ' GROUP_ID column.
            Build.AppendLine(" AND GROUP_ID = '" & clsDBCommon.RpKg(dtRow.Item("GROUP_ID").ToString) & "'")
            Build.AppendLine(" AND TARGET_YEAR = '" & clsDBCommon.RpKg(dtRow.Item("TARGET_YEAR").ToString) & "'")

            sSQL = Build.ToString
        Catch ex As Exception
            Throw ex
        End Try

        Return sSQL
    End Function

    ''' <summary>
    ''' 通知日更新文字列編集
    ''' </summary>
    ''' <param name="dCertificationID"></param>
    ''' <returns></returns>
    Private Function CreateSQL_UpdateNoticeDay(ByVal dCertificationID As String,
                                               ByVal intSchoolSerialNo As Integer, status As String) As String
        ' Builds the UPDATE for T_SHINSEIINFO. DECIDE_DAY and SETVALUE9 receive the same date from
        ' dtpNoticeDay, and SETVALUE10 receives one of the two document-number text boxes
        ' depending on status.
        Dim sSql As String

        Try
            Dim Build As New System.Text.StringBuilder
            Build.AppendLine("UPDATE T_SHINSEIINFO ")
            ' CDate parses the control text using the current culture, and Format rewrites it as
            ' yyyy/MM/dd before conversion. Text that is not a date throws here.
            Build.AppendLine("SET DECIDE_DAY = " + clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            Build.AppendLine(" , SETVALUE9 = " + clsCommon.funcCnvDateToDBDate(Format(CDate(dtpNoticeDay.Text), "yyyy/MM/dd")))
            ' Only statuses "2" and "11" take the OK document number. Every other status,
            ' including empty, takes the NG number.
            If status = "2" OrElse status = "11" Then
                Build.AppendLine(" , SETVALUE10 = '" + clsDBCommon.RpKg(txtCBunSyoNoOk.Text) + "' ")
            Else
                Build.AppendLine(" , SETVALUE10 = '" + clsDBCommon.RpKg(txtCBunSyoNoNg.Text) + "' ")
            End If

            Build.AppendLine("WHERE CERTIFICATION_ID = '" & clsDBCommon.RpKg(dCertificationID) & "'")
            ' The integer serial number is written inside quotes, so it is compared as a text
            ' literal.
            Build.AppendLine(" AND SCHOOL_SERIAL_NUMBER = '" & intSchoolSerialNo & "'")
            sSql = Build.ToString
        Catch ex As Exception
            Throw ex
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' 数値をSQLリテラルに変換
    ''' </summary>
    Private Shared Function ToSqlNumber(ByVal value As Object) As String
        ' Parses the value with any number style in the current culture and writes it back in
        ' invariant form. For example, "1,234" in a culture that uses comma for thousands becomes
        ' 1234. Output never contains group separators, and the decimal point is always ".". Empty
        ' or non-numeric text throws FormatException.
        Return Decimal.Parse(value.ToString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

End Class
