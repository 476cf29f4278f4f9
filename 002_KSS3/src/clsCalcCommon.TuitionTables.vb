' Builds two per-year tables of monthly amounts for one certification ID, using change rows read
' from the database or caller-supplied amounts when there are none. Three helpers write a single
' value into a month range of another per-year table. Each table is a Hashtable keyed by the
' Integer that funcDate2year returns. Each entry is a 13-slot array whose slots 1 to 12 are
' matched to months through funcYearMhNo2Date. A month counts as in range by DateDiff in months:
' zero or more against the lower bound, and zero or less (or below zero for an exclusive bound)
' against the upper bound. The builder adds whole year arrays with Add, while the helpers edit
' arrays in place and add only the years that are missing.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports

Partial Public Class clsCalcCommon
  ''' <summary>
  ''' Fills p_HtJugyoryo and p_HtGenmengaku in passes, and each pass overwrites what the previous
  ''' one wrote. First comes a before-change pass from the first change row, then a pass per change
  ''' row from its START_YM to p_dtJukyuEndTeishi, then an optional pass from p_dtStartYm with the
  ''' caller's after-values. With no change rows, the whole span gets the caller's before-values
  ''' instead. This overload opens and closes its own connection on p_DBFILE.
  ''' </summary>
  Public Shared Function funcCreateShinseiInfo_JugyoryoAndGenmengaku(ByVal p_DBFILE As String, _
                                                                     ByVal p_strCertificationId As String, _
                                                                     ByVal p_dtJukyuStart As Date, _
                                                                     ByVal p_dtJukyuEndTeishi As Date, _
                                                                     ByVal p_dtStartYm As Date, _
                                                                     ByVal p_decJugyoryoBefore As Decimal, _
                                                                     ByVal p_decGenmengakuBefore As Decimal, _
                                                                     ByVal p_decJugyoryoAfter As Decimal, _
                                                                     ByVal p_decGenmengakuAfter As Decimal, _
                                                                     ByVal p_bolJugyoryoHenkou As Boolean, _
                                                                     ByRef p_HtJugyoryo As Hashtable, _
                                                                     ByRef p_HtGenmengaku As Hashtable) As Boolean

    Dim myDs As New DataSet
    Dim dtHenkouBefore As DateTime
    ' The result is True on every normal exit; failures reach the caller as exceptions.
    funcCreateShinseiInfo_JugyoryoAndGenmengaku = True

    Try
      ' The Using block disposes the connection even if Fill throws, and all later work runs on
      ' myDs with the connection already closed.
      Using dba As New clsDBCommon
        dba.Open(p_DBFILE)

        dba.Fill(CreateSQL_SelectShinseiInfo_JugyoryoHenkou(p_strCertificationId), myDs, "T_SHINSEIINFO")
        dba.Close()
      End Using

      ' Zero rows sends control to the else branch, which fills the whole span from p_dtJukyuStart
      ' through p_dtJukyuEndTeishi with the caller's before-values.
      If myDs.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
        For intRecordCnt As Integer = 0 To myDs.Tables("T_SHINSEIINFO").Rows.Count - 1
          Dim dr As DataRow = myDs.Tables("T_SHINSEIINFO").Rows(intRecordCnt)

          ' START_YM is the first month the row's SETVALUE2 and SETVALUE4 apply; months before it
          ' keep earlier values.
          dtHenkouBefore = dr("START_YM")


          ' Only the first row supplies before-values, from SETVALUE and SETVALUE3, reaching up to
          ' but not including its START_YM. Later rows only overwrite from their own START_YM
          ' onward. Rows are therefore applied in the order the query returns them, and a later
          ' row wins for the months it shares with an earlier one.
          If intRecordCnt = 0 Then
            '変更前のHtを作成
            For intYearCnt As Integer = funcDate2year(p_dtJukyuStart) To funcDate2year(dtHenkouBefore)
              ' Slots run 0 to 12 so month numbers index directly. With Option Strict Off, the
              ' Decimal from CDec is stored as its String form.
              Dim m_strMonthKasan(12) As String
              Dim m_strMonthJukyu(12) As String


              For intMonthCnt As Integer = 1 To 12
                ' The lower bound is inclusive and the upper bound exclusive. With p_dtJukyuStart
                ' in April 2020 and START_YM in October 2020, September 2020 gives 5 and -1 and is
                ' filled. October 2020 gives 6 and 0, so it is left for the after pass.
                If DateDiff(DateInterval.Month, p_dtJukyuStart, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
                   DateDiff(DateInterval.Month, dtHenkouBefore, funcYearMhNo2Date(intYearCnt, intMonthCnt)) < 0 Then
                  m_strMonthKasan(intMonthCnt) = CDec(dr("SETVALUE"))
                  m_strMonthJukyu(intMonthCnt) = CDec(dr("SETVALUE3"))
                End If
              Next

              ' Hashtable.Add throws ArgumentException if the year is already a key, so the
              ' caller's tables must not hold any year of this range on entry.
              p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
              p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
            Next
          End If


          ' The START_YM year is visited again here, so its array from the before pass is merged
          ' with the row's after-values rather than replaced.
          For intYearCnt As Integer = funcDate2year(dtHenkouBefore) To funcDate2year(p_dtJukyuEndTeishi)

            Dim m_strMonthKasan(12) As String
            Dim m_strMonthJukyu(12) As String

            ' The existing array is taken out and re-added after editing, because Add fails on a
            ' key still present. A year with no entry starts from an empty array.
            If p_HtJugyoryo.ContainsKey(intYearCnt) Then
              m_strMonthKasan = p_HtJugyoryo.Item(intYearCnt)
              p_HtJugyoryo.Remove(intYearCnt)
            End If

            If p_HtGenmengaku.ContainsKey(intYearCnt) Then
              m_strMonthJukyu = p_HtGenmengaku.Item(intYearCnt)
              p_HtGenmengaku.Remove(intYearCnt)
            End If

            For intMonthCnt As Integer = 1 To 12
              ' Both bounds are inclusive. From START_YM through the p_dtJukyuEndTeishi month,
              ' SETVALUE2 and SETVALUE4 overwrite anything an earlier row wrote.
              If DateDiff(DateInterval.Month, dtHenkouBefore, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
                 DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
                m_strMonthKasan(intMonthCnt) = CDec(dr("SETVALUE2"))
                m_strMonthJukyu(intMonthCnt) = CDec(dr("SETVALUE4"))
              End If
            Next

            p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
            p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)

          Next
          dr = Nothing
        Next

      Else
        ' With no rows, the DataSet is cleared and only the caller's before-values are used.
        myDs.Reset()
        'レコード無し
        For intYearCnt As Integer = funcDate2year(p_dtJukyuStart) To funcDate2year(p_dtJukyuEndTeishi)
          Dim m_strMonthKasan(12) As String
          Dim m_strMonthJukyu(12) As String

          For intMonthCnt As Integer = 1 To 12
            If DateDiff(DateInterval.Month, p_dtJukyuStart, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
               DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
              m_strMonthKasan(intMonthCnt) = p_decJugyoryoBefore
              m_strMonthJukyu(intMonthCnt) = p_decGenmengakuBefore
            End If
          Next

          p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
          p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
        Next

      End If

      ' When a change is requested, the caller's after-values are laid over whatever the database
      ' pass or default pass wrote.
      If p_bolJugyoryoHenkou Then
        '適用期間以降のHtを作成（変更後を書き込み）
        For intYearCnt As Integer = funcDate2year(p_dtStartYm) To funcDate2year(p_dtJukyuEndTeishi)
          Dim m_strMonthKasan(12) As String
          Dim m_strMonthJukyu(12) As String

          If p_HtJugyoryo.ContainsKey(intYearCnt) Then
            m_strMonthKasan = p_HtJugyoryo.Item(intYearCnt)
            p_HtJugyoryo.Remove(intYearCnt)
          End If

          If p_HtGenmengaku.ContainsKey(intYearCnt) Then
            m_strMonthJukyu = p_HtGenmengaku.Item(intYearCnt)
            p_HtGenmengaku.Remove(intYearCnt)
          End If

          For intMonthCnt As Integer = 1 To 12
            ' The lower bound is p_dtStartYm alone, not p_dtJukyuStart. A p_dtStartYm earlier than
            ' p_dtJukyuStart therefore also fills those earlier months.
            If DateDiff(DateInterval.Month, p_dtStartYm, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
               DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
              m_strMonthKasan(intMonthCnt) = p_decJugyoryoAfter
              m_strMonthJukyu(intMonthCnt) = p_decGenmengakuAfter
            End If
          Next

          p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
          p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
        Next
      End If

    Catch ex As Exception
      ' Marks the result as failed and passes the exception on to the caller.
      funcCreateShinseiInfo_JugyoryoAndGenmengaku = False
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Performs the same steps with the same results as the overload above, but reads through the
  ''' caller's p_dbAcr. That connection is not opened, closed or disposed here, so the caller
  ''' controls its lifetime.
  ''' </summary>
  Public Shared Function funcCreateShinseiInfo_JugyoryoAndGenmengaku(ByVal p_dbAcr As clsDBCommon, _
                                                                     ByVal p_strCertificationId As String, _
                                                                     ByVal p_dtJukyuStart As Date, _
                                                                     ByVal p_dtJukyuEndTeishi As Date, _
                                                                     ByVal p_dtStartYm As Date, _
                                                                     ByVal p_decJugyoryoBefore As Decimal, _
                                                                     ByVal p_decGenmengakuBefore As Decimal, _
                                                                     ByVal p_decJugyoryoAfter As Decimal, _
                                                                     ByVal p_decGenmengakuAfter As Decimal, _
                                                                     ByVal p_bolJugyoryoHenkou As Boolean, _
                                                                     ByRef p_HtJugyoryo As Hashtable, _
                                                                     ByRef p_HtGenmengaku As Hashtable) As Boolean

    Dim myDs As New DataSet
    Dim dtHenkouBefore As DateTime
    funcCreateShinseiInfo_JugyoryoAndGenmengaku = True

    Try
      p_dbAcr.Fill(CreateSQL_SelectShinseiInfo_JugyoryoHenkou(p_strCertificationId), myDs, "T_SHINSEIINFO")

      If myDs.Tables("T_SHINSEIINFO").Rows.Count > 0 Then
        For intRecordCnt As Integer = 0 To myDs.Tables("T_SHINSEIINFO").Rows.Count - 1
          Dim dr As DataRow = myDs.Tables("T_SHINSEIINFO").Rows(intRecordCnt)

          dtHenkouBefore = dr("START_YM")


          If intRecordCnt = 0 Then
            '変更前のHtを作成
            For intYearCnt As Integer = funcDate2year(p_dtJukyuStart) To funcDate2year(dtHenkouBefore)
              Dim m_strMonthKasan(12) As String
              Dim m_strMonthJukyu(12) As String


              For intMonthCnt As Integer = 1 To 12
                If DateDiff(DateInterval.Month, p_dtJukyuStart, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
                   DateDiff(DateInterval.Month, dtHenkouBefore, funcYearMhNo2Date(intYearCnt, intMonthCnt)) < 0 Then
                  m_strMonthKasan(intMonthCnt) = CDec(dr("SETVALUE"))
                  m_strMonthJukyu(intMonthCnt) = CDec(dr("SETVALUE3"))
                End If
              Next

              p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
              p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
            Next
          End If


          ' Each row rewrites from its own START_YM to the end of the span. This means the last
          ' returned row decides every month from its START_YM on.
          For intYearCnt As Integer = funcDate2year(dtHenkouBefore) To funcDate2year(p_dtJukyuEndTeishi)

            Dim m_strMonthKasan(12) As String
            Dim m_strMonthJukyu(12) As String

            If p_HtJugyoryo.ContainsKey(intYearCnt) Then
              m_strMonthKasan = p_HtJugyoryo.Item(intYearCnt)
              p_HtJugyoryo.Remove(intYearCnt)
            End If

            If p_HtGenmengaku.ContainsKey(intYearCnt) Then
              m_strMonthJukyu = p_HtGenmengaku.Item(intYearCnt)
              p_HtGenmengaku.Remove(intYearCnt)
            End If

            For intMonthCnt As Integer = 1 To 12
              If DateDiff(DateInterval.Month, dtHenkouBefore, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
                 DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
                m_strMonthKasan(intMonthCnt) = CDec(dr("SETVALUE2"))
                m_strMonthJukyu(intMonthCnt) = CDec(dr("SETVALUE4"))
              End If
            Next

            p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
            p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)

          Next
          dr = Nothing
        Next

      Else
        myDs.Reset()
        'レコード無し
        For intYearCnt As Integer = funcDate2year(p_dtJukyuStart) To funcDate2year(p_dtJukyuEndTeishi)
          Dim m_strMonthKasan(12) As String
          Dim m_strMonthJukyu(12) As String

          For intMonthCnt As Integer = 1 To 12
            If DateDiff(DateInterval.Month, p_dtJukyuStart, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
               DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
              m_strMonthKasan(intMonthCnt) = p_decJugyoryoBefore
              m_strMonthJukyu(intMonthCnt) = p_decGenmengakuBefore
            End If
          Next

          p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
          p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
        Next

      End If

      ' This pass runs after the database or default pass so that the caller's after-values take
      ' precedence for the months it covers.
      If p_bolJugyoryoHenkou Then
        '適用期間以降のHtを作成（変更後を書き込み）
        For intYearCnt As Integer = funcDate2year(p_dtStartYm) To funcDate2year(p_dtJukyuEndTeishi)
          Dim m_strMonthKasan(12) As String
          Dim m_strMonthJukyu(12) As String

          If p_HtJugyoryo.ContainsKey(intYearCnt) Then
            m_strMonthKasan = p_HtJugyoryo.Item(intYearCnt)
            p_HtJugyoryo.Remove(intYearCnt)
          End If

          If p_HtGenmengaku.ContainsKey(intYearCnt) Then
            m_strMonthJukyu = p_HtGenmengaku.Item(intYearCnt)
            p_HtGenmengaku.Remove(intYearCnt)
          End If

          For intMonthCnt As Integer = 1 To 12
            If DateDiff(DateInterval.Month, p_dtStartYm, funcYearMhNo2Date(intYearCnt, intMonthCnt)) >= 0 And _
               DateDiff(DateInterval.Month, p_dtJukyuEndTeishi, funcYearMhNo2Date(intYearCnt, intMonthCnt)) <= 0 Then
              m_strMonthKasan(intMonthCnt) = p_decJugyoryoAfter
              m_strMonthJukyu(intMonthCnt) = p_decGenmengakuAfter
            End If
          Next

          p_HtJugyoryo.Add(intYearCnt, m_strMonthKasan)
          p_HtGenmengaku.Add(intYearCnt, m_strMonthJukyu)
        Next
      End If

    Catch ex As Exception
      funcCreateShinseiInfo_JugyoryoAndGenmengaku = False
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Writes pState into every month from pStDt through pEdDt, both inclusive, of the per-year
  ''' arrays in pHt. A year already present is edited in place. A missing year gets a new array
  ''' holding String.Empty outside the range. If pStDt is later than pEdDt, no month passes both
  ''' tests, but when both map to the same year a missing year still gets an all-empty array.
  ''' </summary>
  Public Shared Function funcModJKSDaityoState(ByVal pStDt As Date, ByVal pEdDt As Date, ByVal pState As String, ByVal pHt As Hashtable) As Hashtable
    Dim myHt As New Hashtable
    Dim ArryState As String()
    Dim i01 As Integer
    Dim i02 As Integer
    Try

      ' myHt becomes the caller's own table, not a copy, so every change below is visible through
      ' pHt. The Hashtable created on the declaration line is dropped.
      myHt = pHt

      'ハッシュテーブルの変更
      For i01 = funcDate2year(pStDt) To funcDate2year(pEdDt)
        If myHt.ContainsKey(i01) Then
          For i02 = 1 To 12
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              ' Uses late-bound indexing, allowed by Option Strict Off. The stored array is a
              ' reference, so writing its slot changes the table's entry without re-adding it.
              myHt.Item(i01)(i02) = pState
            End If
          Next i02
        Else
          ' ReDim gives slots 0 to 12. Slot 0 stays Nothing, while slots 1 to 12 start as
          ' String.Empty.
          ReDim ArryState(12)
          For i02 = 1 To 12
            ArryState(i02) = String.Empty
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              ArryState(i02) = pState
            End If
          Next i02
          myHt.Add(i01, ArryState)
        End If
      Next i01

      ' Returns pHt itself, so callers that ignore the result still see the changes.
      funcModJKSDaityoState = myHt
    Catch ex As Exception
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Performs the same month-range rewrite as funcModJKSDaityoState but with an Integer value.
  ''' </summary>
  Public Shared Function funcModJKSDaityoTeishi(ByVal pStDt As Date, ByVal pEdDt As Date, ByVal pState As Integer, ByVal pHt As Hashtable) As Hashtable
    Dim myHt As New Hashtable
    Dim ArryState As Integer()
    Dim i01 As Integer
    Dim i02 As Integer
    Try

      myHt = pHt

      'ハッシュテーブルの変更
      For i01 = funcDate2year(pStDt) To funcDate2year(pEdDt)
        If myHt.ContainsKey(i01) Then
          For i02 = 1 To 12
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              myHt.Item(i01)(i02) = pState
            End If
          Next i02
        Else
          ' A new year's array is Integer, so months outside the range and slot 0 hold 0.
          ReDim ArryState(12)
          For i02 = 1 To 12
            ArryState(i02) = 0
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              ArryState(i02) = pState
            End If
          Next i02
          myHt.Add(i01, ArryState)
        End If
      Next i01

      funcModJKSDaityoTeishi = myHt
    Catch ex As Exception
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Performs the same steps as funcModJKSDaityoState for a String value. What changes is only the
  ''' table the caller passes in.
  ''' </summary>
  Public Shared Function funcModJKSDaityoKasan(ByVal pStDt As Date, ByVal pEdDt As Date, ByVal pState As String, ByVal pHt As Hashtable) As Hashtable
    Dim myHt As New Hashtable
    Dim ArryState As String()
    Dim i01 As Integer
    Dim i02 As Integer
    Try

      myHt = pHt

      'ハッシュテーブルの変更
      For i01 = funcDate2year(pStDt) To funcDate2year(pEdDt)
        If myHt.ContainsKey(i01) Then
          For i02 = 1 To 12
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              myHt.Item(i01)(i02) = pState
            End If
          Next i02
        Else
          ReDim ArryState(12)
          For i02 = 1 To 12
            ArryState(i02) = String.Empty
            If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(i01, i02)) >= 0 And
                DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(i01, i02)) <= 0 Then
              ArryState(i02) = pState
            End If
          Next i02
          ' A year not yet in the table is added once here; later calls covering that year edit
          ' this same array in place.
          myHt.Add(i01, ArryState)
        End If
      Next i01

      ' Returns the same instance the caller passed as pHt.
      funcModJKSDaityoKasan = myHt
    Catch ex As Exception
      Throw ex
    End Try

  End Function
End Class
