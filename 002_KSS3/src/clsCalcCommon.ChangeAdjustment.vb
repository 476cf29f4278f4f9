' Rebuilds a person's per-year, per-month tables after a category change and works out the
' resulting end month. Each Hashtable maps a year key to a 13-slot array whose slots 1 to 12 hold
' one value per month. funcModJKSDaityoTeishiForHenkou rewrites the reduction flags in pHtTe for
' the change window. funcModJKSDaityoStateForHenkou derives states in pHtSt from pHtKa and from
' those flags, so it sees the new flags only if the flag update ran first.
' funcGetJukyuEndDateForHenkou counts flagged months to push the end month later. Option Strict
' Off lets the Object values from the tables be indexed and compared late-bound.
Option Strict Off
Option Explicit On

Partial Public Class clsCalcCommon

    ''' <summary>
    ''' Updates the state table in place. Months from pStartYm through pJukyuEndDateTeishi are
    ''' recomputed, later months are blanked, and earlier months are left as they are. Years missing
    ''' from pHtSt are created, and years beyond the end year are removed afterwards.
    ''' </summary>
    Public Shared Function funcModJKSDaityoStateForHenkou(ByVal pJukyuStartDate As Date, _
                                ByVal pJukyuEndDateTeishi As Date, _
                                ByVal pStartYm As Date, _
                                ByVal pStrApplyKubun As String, _
                                ByRef pHtSt As Hashtable, _
                                ByRef pHtKa As Hashtable, _
                                ByRef pHtTe As Hashtable) As Boolean
        ' Cleared only just before the exception is rethrown, so a normal return always yields
        ' True.
        Dim rtn As Boolean = True
        ' Holds the keys to delete, because a Hashtable cannot be changed while its Keys are being
        ' enumerated.
        Dim SakujoYmList As ArrayList = New ArrayList()

        Try
            ' Year keys come from funcDate2year, the same form the tables use as keys. Both ends
            ' are inclusive, so a partly covered first or last year is still visited.
            For i As Integer = funcDate2year(pStartYm) To funcDate2year(pJukyuEndDateTeishi)

                If pHtSt.ContainsKey(i) = True Then
                    '前マイグレ（pHTでキーが存在する場合）
                    For j As Integer = 1 To 12

                        ' Comparison is by whole months. A month counts as inside the window when
                        ' it is no earlier than pStartYm and no later than the stop month.
                        If DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) <= 0 Then

                            ''喪失の場合、開始日以降の期間は81をセットする。
                            If pStrApplyKubun = "06" Then
                                ' Kubun "06" overrides every month in the window, whatever state
                                ' or addition the month had.
                                pHtSt(i)(j) = JUKYU_STATE_SHOMETSU
                            Else
                                '該当年月の状態が空白の場合、加算区分から状態遷移を作る
                                If clsCommon.CheckSetValue(pHtSt(i)(j)) = False Then
                                    '計算対象月に加算が存在する場合
                                    If pHtKa.ContainsKey(i) = True Then
                                        ' A blank month takes its state from the addition category
                                        ' of the same month when one is set.
                                        If clsCommon.CheckSetValue(pHtKa(i)(j)) = True Then
                                            pHtSt(i)(j) = funcCnvKasanKbnToJukyuState(pHtKa(i)(j))
                                            ' Skips the default "0" so the derived state still
                                            ' goes through the reduction check below.
                                            GoTo STateConvert
                                        End If
                                    End If
                                    '計算対象月に加算が存在しない場合
                                    pHtSt(i)(j) = "0"
STateConvert:
                                    ' A state of "0" is not converted further. The label is
                                    ' reached both after the default "0" and after the GoTo.
                                    If pHtSt(i)(j) <> "0" Then
                                        '該当年月の状態コードが0でも1でもない場合、適用区分から状態遷移を作る
                                        If pHtSt(i)(j) <> "1" Then
                                            If pHtTe.ContainsKey(i) = True Then
                                                ' A month flagged 1 in the reduction table is
                                                ' converted as if kubun "02" applied, whatever
                                                ' pStrApplyKubun is.
                                                If pHtTe(i)(j) = 1 Then
                                                    pHtSt(i)(j) = funcCnvApplyKubunToJukyuState("02", pHtSt(i)(j))
                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    '該当年月の状態コードが0でも1でもない場合、適用区分から状態遷移を作る
                                    If pHtSt(i)(j) <> "0" Then
                                        If pHtSt(i)(j) <> "1" Then
                                            ' A month that already has a state other than "0" or
                                            ' "1" is converted with the caller's kubun, not with
                                            ' the reduction flag.
                                            pHtSt(i)(j) = funcCnvApplyKubunToJukyuState(pStrApplyKubun, pHtSt(i)(j))
                                        End If
                                    End If

                                End If
                            End If
                        ElseIf DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) > 0 Then
                            ' Months after the stop month are blanked, so no state survives past
                            ' the end.
                            pHtSt(i)(j) = String.Empty
                        End If
                    Next
                Else
                    '前マイグレ
                    Dim NewJuykuState(12) As String

                    ' Slot 0 is never used, and every month starts blank. Months before pStartYm
                    ' or after the stop month stay blank, and window months follow the blank-state
                    ' rules above.
                    For j As Integer = 1 To 12
                        NewJuykuState(j) = String.Empty
                        If DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) <= 0 Then
                            If pStrApplyKubun = "06" Then
                                NewJuykuState(j) = JUKYU_STATE_SHOMETSU
                            Else
                                If pHtKa.ContainsKey(i) = True Then
                                    If clsCommon.CheckSetValue(pHtKa(i)(j)) = True Then
                                        NewJuykuState(j) = funcCnvKasanKbnToJukyuState(pHtKa(i)(j))
                                        GoTo StateConvert2
                                    End If
                                End If
                                NewJuykuState(j) = "0"
StateConvert2:
                                If NewJuykuState(j) <> "0" AndAlso NewJuykuState(j) <> "1" Then
                                    If pHtTe.ContainsKey(i) = True Then
                                        If pHtTe(i)(j) = 1 Then
                                            NewJuykuState(j) = funcCnvApplyKubunToJukyuState("02", NewJuykuState(j))
                                        End If
                                    End If
                                End If

                            End If
                        ElseIf DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) > 0 Then
                            NewJuykuState(j) = String.Empty
                        End If
                    Next

                    ' Adds the year only after all 12 months are filled, so a year is never added
                    ' half built.
                    pHtSt.Add(i, NewJuykuState)

                End If
            Next

            '表示終年月or支給停止年月より後のレコードを削除
            For Each key As Object In pHtSt.Keys
                ' Years later than the stop year are dropped from the table entirely.
                If CInt(key) > funcDate2year(pJukyuEndDateTeishi) Then
                    SakujoYmList.Add(key)
                End If
            Next
            For Each remKey As Object In SakujoYmList
                pHtSt.Remove(remKey)
            Next
            SakujoYmList.Clear()
        Catch ex As Exception
            rtn = False
            ' The exception propagates to the caller, so failure is reported by the exception
            ' rather than by the return value.
            Throw ex
        End Try

        Return rtn
    End Function


    ''' <summary>
    ''' 日数割追加に応じた支給停止年月の補正を行う
    ''' </summary>
    ''' <param name="pJukyuStartDate">支給開始日</param>
    ''' <param name="pJukyuEndDateTeishi">支給停止年月</param>
    ''' <param name="pStartYm">区分適用開始年月</param>
    ''' <param name="pStrApplyKubun">適用区分</param>
    ''' <param name="pHtTe">該当管理対象者の減額期間ハッシュテーブル</param>
    ''' <returns>True:正常終了, False:異常終了</returns>
    ''' <remarks>
    ''' 日数割計算で換算した日数に応じて支給停止日の補正を実施する
    ''' </remarks>
    Public Shared Function funcModJKSDaityoTeishiForHenkou(ByVal pJukyuStartDate As Date, _
                                ByVal pJukyuEndDateTeishi As Date, _
                                ByVal pStartYm As Date, _
                                ByVal pStrApplyKubun As String, _
                                ByRef pHtTe As Hashtable) As Boolean
        Dim rtn As Boolean = True
        Dim SakujoYmList As ArrayList = New ArrayList()
        ' Reused for each window month. It is set on every path before it is written.
        Dim intGengakuMonths As Integer = 0

        Try
            '日数割追加に応じた支給停止年月の補正を行う
            For i As Integer = funcDate2year(pStartYm) To funcDate2year(pJukyuEndDateTeishi)
                If pHtTe.ContainsKey(i) = True Then
                    '前マイグレ（pHTでキーが存在する場合）
                    For j As Integer = 1 To 12
                        If DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) <= 0 Then

                            ' Kubun "02" flags each window month as reduced, and "03" clears it.
                            ' Any other kubun writes back the month's existing flag unchanged.
                            If pStrApplyKubun = "02" Then
                                intGengakuMonths = 1
                            ElseIf pStrApplyKubun = "03" Then
                                intGengakuMonths = 0
                            Else
                                intGengakuMonths = pHtTe(i)(j)
                            End If
                            ' 適用区分の休職月セット
                            pHtTe(i)(j) = intGengakuMonths
                        ElseIf DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) > 0 Then
                            ' 減額期間のクリア
                            pHtTe(i)(j) = 0
                        End If
                    Next
                Else
                    '前マイグレ
                    Dim NewGengakuKikan(12) As Integer

                    For j As Integer = 1 To 12
                        ' For a new year, months outside the window are 0. Any kubun other than
                        ' "02" also yields 0 inside the window, since there is no existing flag to
                        ' keep.
                        NewGengakuKikan(j) = 0
                        If DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) <= 0 Then
                            If pStrApplyKubun = "02" Then
                                intGengakuMonths = 1
                            ElseIf pStrApplyKubun = "03" Then
                                intGengakuMonths = 0
                            Else
                                intGengakuMonths = 0
                            End If
                            ' 適用区分の休職月セット
                            NewGengakuKikan(j) = intGengakuMonths
                        ElseIf DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) > 0 Then
                            ' 減額期間のクリア
                            NewGengakuKikan(j) = 0
                        End If
                    Next
                    ' The new year is added with its months already set, and the loop does not
                    ' revisit it.
                    pHtTe.Add(i, NewGengakuKikan)
                End If
            Next

            '表示終年月or支給停止年月より後のレコードを削除
            For Each key As Object In pHtTe.Keys
                ' Drops years after the stop year, as is done for the state table.
                If CInt(key) > funcDate2year(pJukyuEndDateTeishi) Then
                    SakujoYmList.Add(key)
                End If
            Next
            For Each remKey As Object In SakujoYmList
                pHtTe.Remove(remKey)
            Next
            SakujoYmList.Clear()

        Catch ex As Exception
            rtn = False
            Throw ex
        End Try

        Return rtn
    End Function

    ''' <summary>
    ''' 年月手当区分設定
    ''' </summary>
    ''' <param name="pJukyuStartDate">支給開始日</param>
    ''' <param name="pJukyuEndDateTeishi">支給停止年月</param>
    ''' <param name="pStartYm">区分適用開始年月</param>
    ''' <param name="pIntGendoKikan">限度期間</param>
    ''' <param name="pStrApplyKubun">適用区分</param>
    ''' <param name="pHtTe">該当管理対象者の減額期間ハッシュテーブル</param>
    ''' <returns>支給終了年月</returns>
    ''' <remarks>
    ''' 年月手当区分設定
    ''' </remarks>
    Public Shared Function funcGetJukyuEndDateForHenkou(ByVal pJukyuStartDate As Date, _
                                 ByVal pJukyuEndDateTeishi As Date, _
                                 ByVal pStartYm As Date, _
                                ByVal pIntGendoKikan As String, _
                                ByVal pStrApplyKubun As String, _
                                ByRef pHtTe As Hashtable) As Date

        Dim targetDate As Date
        Dim targetDateAdd As Integer = 0
        Dim juykuEndDateHokan As Integer = 0
        Dim gengaku As Integer = 0
        Try
            ' Kubun "03" counts flags only in months before pStartYm. Every other kubun counts
            ' flags from the start date across all stored years and then trims the result.
            If pStrApplyKubun = "03" Then
                '支給開始日
                For i As Integer = funcDate2year(pJukyuStartDate) To funcDate2year(pStartYm)
                    If pHtTe.ContainsKey(i) = True Then
                        '前マイグレ（pHTでキーが存在する場合）
                        For j As Integer = 1 To 12
                            If DateDiff(DateInterval.Month, pJukyuStartDate, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) < 0 Then
                                ' Months past the stop month copy the flag of the month before
                                ' them, so a reduction still in force at the stop carries forward
                                ' up to pStartYm.
                                If DateDiff(DateInterval.Month, pJukyuEndDateTeishi, funcYearMhNo2Date(i, j)) > 0 Then
                                    '範囲外の月は直前の値(gengaku)で補完
                                    pHtTe(i)(j) = gengaku
                                End If
                                If pHtTe(i)(j) = 1 Then
                                    juykuEndDateHokan = juykuEndDateHokan + 1
                                End If
                                ' Remembers this month's flag so it can fill the next gap. It
                                ' starts at 0, so gaps before any stored month count as not
                                ' reduced.
                                gengaku = pHtTe(i)(j)
                            End If
                        Next

                    Else
                        ' A missing year is filled for months from the start date up to before
                        ' pStartYm with the last carried flag, which stays constant in this
                        ' branch. It is then added to pHtTe, so the table gains years as a side
                        ' effect.
                        Dim NewGengakuKikan(12) As Integer
                        '前マイグレ
                        For j As Integer = 1 To 12
                            If DateDiff(DateInterval.Month, pJukyuStartDate, funcYearMhNo2Date(i, j)) >= 0 And DateDiff(DateInterval.Month, pStartYm, funcYearMhNo2Date(i, j)) < 0 Then
                                '存在しない年の月は直前の値(gengaku)で補完
                                NewGengakuKikan(j) = gengaku
                                If NewGengakuKikan(j) = 1 Then
                                    juykuEndDateHokan = juykuEndDateHokan + 1
                                End If
                            End If
                        Next
                        pHtTe.Add(i, NewGengakuKikan)
                    End If
                Next

                ' pIntGendoKikan is a String converted implicitly. For example, a start of
                ' 2020-04, a limit of "12" and 3 flagged months give 2020-04 plus 14 months, which
                ' is 2021-06.
                targetDate = DateAdd(DateInterval.Month, (pIntGendoKikan - 1) + juykuEndDateHokan, pJukyuStartDate)

            Else

                ' First estimate, with no reduced months. It is used only to bound the year range
                ' scanned next.
                targetDate = DateAdd(DateInterval.Month, (pIntGendoKikan - 1), pJukyuStartDate)

                Dim GengakuKikanLastYm As Integer = -1

                ' Finds the largest year key. It stays -1 when the table is empty, and then the
                ' estimate's year is the bound.
                For j As Integer = 0 To pHtTe.Count - 1
                    If pHtTe.Keys(j) > GengakuKikanLastYm Then
                        GengakuKikanLastYm = pHtTe.Keys(j)
                    End If
                Next

                ' The scan runs to whichever is later, the estimate's year or the last stored
                ' year, so flags past the estimate are counted too.
                Dim GengakuKikanLastDate As Integer = funcDate2year(targetDate)
                If GengakuKikanLastDate < GengakuKikanLastYm Then
                    GengakuKikanLastDate = GengakuKikanLastYm
                End If
                '支給開始日
                For i As Integer = funcDate2year(pJukyuStartDate) To GengakuKikanLastDate
                    If pHtTe.ContainsKey(i) = True Then
                        '前マイグレ（pHTでキーが存在する場合）
                        For j As Integer = 1 To 12
                            If DateDiff(DateInterval.Month, pJukyuStartDate, funcYearMhNo2Date(i, j)) >= 0 Then
                                If pHtTe(i)(j) = 1 Then
                                    juykuEndDateHokan = juykuEndDateHokan + 1
                                End If
                            End If
                        Next

                    End If

                Next

                ' Extends the limit by every flagged month from the start date on. Flags lying
                ' beyond the true end can make this too long, and the walk below corrects that.
                targetDate = DateAdd(DateInterval.Month, (pIntGendoKikan - 1) + juykuEndDateHokan, pJukyuStartDate)

                Dim GengakuWork As Integer = 0

                Dim GengakuKikanWork As Date = targetDate
                Dim addkikan As Boolean = False

                ' Walks the months from the start to the extended target and counts only months
                ' not flagged 1. Years missing from the table count every month.
                For i As Integer = funcDate2year(pJukyuStartDate) To funcDate2year(targetDate)
                    For j As Integer = 1 To 12
                        If DateDiff(DateInterval.Month, pJukyuStartDate, funcYearMhNo2Date(i, j)) >= 0 _
                        And DateDiff(DateInterval.Month, targetDate, funcYearMhNo2Date(i, j)) <= 0 Then
                            If pHtTe.ContainsKey(i) = True Then
                                If pHtTe(i)(j) = 1 Then
                                    ' 減額月はカウントしない
                                Else
                                    ' For example, with a start of 2020-04, a limit of 12, flags
                                    ' in 2020-06, 2020-07 and 2022-01, and a target of 2021-06,
                                    ' the twelfth unflagged month is 2021-05.
                                    GengakuWork = GengakuWork + 1
                                End If
                            Else
                                GengakuWork = GengakuWork + 1
                            End If

                            ' Compares an Integer with the String limit through implicit
                            ' conversion. Exit For leaves only the month loop, so addkikan is
                            ' needed to leave the year loop.
                            If GengakuWork = pIntGendoKikan Then
                                GengakuKikanWork = funcYearMhNo2Date(i, j)
                                addkikan = True
                                Exit For
                            End If

                        End If
                    Next
                    If addkikan = True Then Exit For
                Next
                ' If the limit is never reached within the walk, GengakuKikanWork still equals
                ' targetDate and the extended target stands.
                If DateDiff(DateInterval.Month, GengakuKikanWork, targetDate) <> 0 Then targetDate = GengakuKikanWork

            End If

        Catch ex As Exception
            Throw ex
        Finally
        End Try

        Return targetDate
    End Function


End Class
