Option Strict On
Option Explicit On

Partial Public Class clsCalcCommon

#Region "定数定義"
    ' 受給状態定数

#End Region

#Region "関数名:funcGetJukyuLastDate"
    '********************************************************************************
    '関 数 名：funcGetJukyuLastDate
    '機能概要：支給停止終期日の決定
    '引    数：
    '戻 り 値：
    '備    考：
    '********************************************************************************
    Public Shared Function funcGetJukyuLastDate(ByVal p_dstData As DataSet, ByVal p_strCertificationId As String) As Date
        Try
            ' Rows are sorted by TARGET_YEAR descending, so drw(0) is the latest year for the
            ' certification ID. Only that one row is examined: if all its month columns are empty,
            ' earlier years are not searched.
            Dim drw() As DataRow
            ' Steps from 12 down to 0 over the columns JUKYU_STATE_12 through JUKYU_STATE_0, so
            ' the first filled column found is the last month that has a status.
            Dim intMonth As Integer

            ' 認定IDでの受給状況レコード
            drw = p_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = " & _
                        "'" & If(p_strCertificationId, "").Replace("'", "''") & "'", "TARGET_YEAR DESC")

            ' If there is no matching row, or no month column is filled, nothing is assigned. The
            ' function then returns Date's default value, 1/1/0001.
            If drw.Count > 0 Then
                ' レコード最終行
                For intMonth = 12 To 0 Step -1
                    ' AndAlso makes the DBNull test run first, so CStr is never applied to DBNull,
                    ' which would throw an InvalidCastException. A column holding an empty string
                    ' counts as unfilled, the same as a null column.
                    If Not IsDBNull(drw(0)("JUKYU_STATE_" & intMonth.ToString)) AndAlso _
                            Not String.IsNullOrEmpty(CStr(drw(0)("JUKYU_STATE_" & intMonth.ToString))) Then
                        ' Example: if columns 0 through 7 hold codes and columns 8 through 12 are
                        ' null or empty, the loop stops at 7 and passes that row's TARGET_YEAR
                        ' with month 7.
                        funcGetJukyuLastDate = funcYearMhNo2Date(CInt(drw(0)("TARGET_YEAR")), intMonth)
                        ' Leaving at the first hit keeps the highest filled month; without the
                        ' exit, a lower month would overwrite the result.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure, such as a missing table, a missing JUKYU_STATE_n column, or a
            ' non-numeric TARGET_YEAR, is passed back to the caller instead of producing a default
            ' date.
            Throw ex
        End Try
    End Function
#End Region

#Region "関数名:funcCnvApplyKubunToJukyuState"
    '********************************************************************************
    '関 数 名：funcCnvApplyKubunToJukyuState
    '機能概要：申請区分を受給状態に変換
    '引    数：
    '戻 り 値：
    '備    考：
    '********************************************************************************
    Public Shared Function funcCnvApplyKubunToJukyuState( _
                        ByVal p_strApplyKubun As String, _
                        ByVal p_strJukyuState As String) As String

        ' An application type outside 02, 03, 05, 06 and 07 returns an empty string.
        funcCnvApplyKubunToJukyuState = ""

        Try
            ' Matching is exact text, so an application type of "2" without the leading zero falls
            ' through to Case Else, as does Nothing.
            Select Case p_strApplyKubun
                Case "02"

                    ' Type 02 maps each status to its stopped form. 21 becomes 22, 23 becomes 24,
                    ' 99 becomes 98, and anything else becomes 11.
                    If p_strJukyuState = JUKYU_STATE_SASHITOME Then
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_SASHITOME_TEISHI
                    ElseIf p_strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN Then
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                    ElseIf p_strJukyuState = JUKYU_STATE_FUNINKA Then
                        funcCnvApplyKubunToJukyuState = "98"
                    Else
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_TEISHI
                    End If

                Case "03"

                    ' Type 03 reverses type 02 for 22, 24 and 98. Every other status, 11 included,
                    ' becomes "2", so the round trip 21 to 22 to 21 restores the code but 0 to 11
                    ' to 2 does not.
                    If p_strJukyuState = JUKYU_STATE_SASHITOME_TEISHI Then
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_SASHITOME
                    ElseIf p_strJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI Then
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN
                    ElseIf p_strJukyuState = "98" Then
                        funcCnvApplyKubunToJukyuState = JUKYU_STATE_FUNINKA
                    Else
                        ' The literal "2" also covers the active codes "0" and "1", so reversing a
                        ' stop always yields "2" unless the status is one of the three stopped
                        ' pair codes.
                        funcCnvApplyKubunToJukyuState = "2"
                    End If

                ' An amount change leaves the status as passed in, including Nothing or codes this
                ' method does not know.
                Case "05"   ' 支給額変更

                    funcCnvApplyKubunToJukyuState = p_strJukyuState

                Case "06"   ' 消滅

                    ' Extinction ignores the incoming status and always yields 81.
                    funcCnvApplyKubunToJukyuState = JUKYU_STATE_SHOMETSU

                Case "07"   ' 資格喪失

                    ' Loss of eligibility behaves like 05 and passes the status through unchanged.
                    funcCnvApplyKubunToJukyuState = p_strJukyuState

                Case Else

            End Select

        Catch ex As Exception
            Throw ex
        Finally

        End Try

    End Function

#End Region

#Region "関数名:funcCnvKasanKbnToJukyuState"
    '********************************************************************************
    '関 数 名：funcCnvKasanKbnToJukyuState
    '機能概要：加算区分を受給状態に変換
    '引    数：
    '戻 り 値：
    '備    考：
    '********************************************************************************
    Public Shared Function funcCnvKasanKbnToJukyuState( _
                ByVal p_strJukyuSutate As String, _
                ByVal p_strKasanKbn As String, _
                ByVal p_intTeishiFlg As Integer, _
                Optional ByVal p_strNinkaStatus As String = "2") As String

        ' Starting from the incoming status means a status outside every listed case comes back
        ' unchanged.
        funcCnvKasanKbnToJukyuState = p_strJukyuSutate

        ' There are two stages. First the status is mapped from the approval status, the current
        ' status and the surcharge class. Then the stop flag is applied to that mapped result, so
        ' the flag sees the new code rather than the caller's.
        Try
            ' The approval status is compared with the non-approval code 99. Because the optional
            ' default is "2", callers that omit it take the normal mapping.
            If p_strNinkaStatus = JUKYU_STATE_FUNINKA Then

                ' 不認可の場合
                Select Case p_strJukyuSutate
                    ' Under non-approval the active codes "1" and "0" both collapse to 99. The
                    ' surcharge class is ignored except for 23 and 24.
                    Case "1"

                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                    Case "0"

                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                    Case JUKYU_STATE_FUNINKA

                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                    ' An already stopped non-approval code (98) stays stopped under non-approval
                    ' rather than becoming 99.
                    Case "98"

                        funcCnvKasanKbnToJukyuState = "98"

                    ' Under non-approval, the income-limit codes survive only when the surcharge
                    ' class is "1". Otherwise 23 falls to 99 and 24 falls to its stopped form 98.
                    Case JUKYU_STATE_SHOTOKUSEIGEN

                        If p_strKasanKbn = "1" Then
                            funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN
                        Else
                            funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA
                        End If

                    Case JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                        If p_strKasanKbn = "1" Then
                            funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                        Else
                            funcCnvKasanKbnToJukyuState = "98"
                        End If

                    ' Under non-approval, any status not listed here, including 11, 21, 22 and 81,
                    ' becomes 99.
                    Case Else

                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                End Select
            Else

                ' In the normal path, the three active codes "0", "1" and "2" share one pattern.
                ' Class 1 gives 23, classes 2 to 5 give "2", and class 99 gives 21. Any other
                ' class, such as "" or "6", returns the original code.
                Select Case p_strJukyuSutate
                    Case "0"
                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            ' Classes 2 to 5 give "2" from every status that is not stopped.
                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            ' A surcharge class equal to the non-approval code 99 turns an active
                            ' status into 21.
                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME

                            ' Example: status "0" with class "6" stays "0", while status "0" with
                            ' class "3" becomes "2".
                            Case Else
                                funcCnvKasanKbnToJukyuState = "0"
                        End Select

                    Case "1"

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME

                            Case Else

                                funcCnvKasanKbnToJukyuState = "1"

                        End Select

                    Case "2"

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME

                            Case Else

                                funcCnvKasanKbnToJukyuState = "2"

                        End Select

                    ' For the stopped statuses 11, 22, 24 and 98, each surcharge class maps to the
                    ' stopped form of its usual result. Class 1 gives 24, classes 2 to 5 give 11,
                    ' and class 99 gives 22, except that 24 and 98 keep their own codes for class
                    ' 99.
                    Case JUKYU_STATE_TEISHI

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME_TEISHI

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI

                        End Select

                    ' For 21, only classes 1 and 2 to 5 change the code (to 23 and "2"). Class 99
                    ' and unlisted classes keep 21.
                    Case JUKYU_STATE_SASHITOME

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME

                        End Select

                    ' Status 22 mirrors 21 in stopped form. Class 1 gives 24, classes 2 to 5 give
                    ' 11, and anything else keeps 22.
                    Case JUKYU_STATE_SASHITOME_TEISHI

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME_TEISHI

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME_TEISHI

                        End Select

                    ' For 23, only classes 2 to 5 move it, to "2". Class 99 and unlisted classes
                    ' keep 23.
                    Case JUKYU_STATE_SHOTOKUSEIGEN

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN
                        End Select

                    Case JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI

                        End Select

                    ' An extinguished status (81) is kept whatever the surcharge class.
                    Case JUKYU_STATE_SHOMETSU

                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOMETSU

                    Case "98"

                        Select Case p_strKasanKbn
                            ' For status 98, class 1 keeps 98 rather than giving 24. Only classes
                            ' 2 to 5 change it, to 11.
                            Case "1"

                                funcCnvKasanKbnToJukyuState = "98"

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = "98"

                            Case Else

                                funcCnvKasanKbnToJukyuState = "98"

                        End Select

                    ' This is status 99 reached while the approval status is not 99. Class 1 and
                    ' unlisted classes keep 99, and only classes 2 to 5 turn it into "2".
                    Case JUKYU_STATE_FUNINKA

                        Select Case p_strKasanKbn
                            Case "1"

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                            Case "2", "3", "4", "5"

                                funcCnvKasanKbnToJukyuState = "2"

                            Case JUKYU_STATE_FUNINKA

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                            Case Else

                                funcCnvKasanKbnToJukyuState = JUKYU_STATE_FUNINKA

                        End Select

                    ' An unknown status is returned unchanged. It still goes through the stop-flag
                    ' stage below, which leaves it alone unless it is one of that stage's five
                    ' codes.
                    Case Else

                        funcCnvKasanKbnToJukyuState = p_strJukyuSutate

                        Exit Select

                End Select

            End If

            ' 停止フラグが１の場合
            If p_intTeishiFlg = 1 Then
                ' Only a flag of exactly 1 applies the stop. Codes 1 and 2 become 11, 21 becomes
                ' 22, 23 becomes 24 and 99 becomes 98. "0", 81 and codes that are already stopped
                ' pass through unchanged. Example: status "0" with class "1" maps to 23, and flag
                ' 1 then turns it into 24.
                Select Case funcCnvKasanKbnToJukyuState
                    Case "1"
                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI
                    Case "2"
                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_TEISHI
                    Case JUKYU_STATE_SASHITOME
                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_SASHITOME_TEISHI
                    Case JUKYU_STATE_SHOTOKUSEIGEN
                        funcCnvKasanKbnToJukyuState = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                    Case JUKYU_STATE_FUNINKA
                        ' This also catches the 99 produced in the non-approval path. Under
                        ' non-approval, status "1" with flag 1 ends as 98.
                        funcCnvKasanKbnToJukyuState = "98"
                End Select
            End If

        Catch ex As Exception
            ' Exceptions are not turned into a default status; the caller receives them.
            Throw ex
        End Try

    End Function
#End Region

End Class
