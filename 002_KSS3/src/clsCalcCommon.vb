' Shared helpers for a fiscal-year calculation in which the year runs from April to March, and
' month index 1 means April and 12 means March. Date helpers convert between calendar dates,
' fiscal years and month indexes, and the money helpers split, cap and truncate amounts, mostly to
' three decimals. Two families of builders return a Hashtable keyed by fiscal year (Integer),
' whose values are 13-slot arrays with slot 0 left unset: one family reads monthly state, stop
' flag or addition category columns from a query result, and the other fills a single value into
' each month of a date range. The range builders depend on funcDate2year and funcYearMhNo2Date to
' map each slot to a calendar month.
Option Strict On
Option Explicit On

Partial Public Class clsCalcCommon

#Region " ★【プロパティ】"

    '/// <summary>需給状態(未申請)</summary>
    Public Const JUKYU_STATE_MISHINSA As String = "0"
    '/// <summary>需給状態(申請)</summary>
    Public Const JUKYU_STATE_SHINSEI As String = "1"
    '/// <summary>需給状態(認可)</summary>
    Public Const JUKYU_STATE_NINKA As String = "2"
    '/// <summary>需給状態(停止)</summary>
    Public Const JUKYU_STATE_TEISHI As String = "11"
    '/// <summary>需給状態(差止)</summary>
    Public Const JUKYU_STATE_SASHITOME As String = "21"
    '/// <summary>需給状態(差止停止)</summary>
    Public Const JUKYU_STATE_SASHITOME_TEISHI As String = "22"
    '/// <summary>需給状態(所得制限)</summary>
    Public Const JUKYU_STATE_SHOTOKUSEIGEN As String = "23"
    '/// <summary>需給状態(所得制限停止)</summary>
    Public Const JUKYU_STATE_SHOTOKUSEIGEN_TEISHI As String = "24"
    '/// <summary>需給状態(消滅)</summary>
    Public Const JUKYU_STATE_SHOMETSU As String = "81"
    '/// <summary>需給状態(不認可)</summary>
    Public Const JUKYU_STATE_FUNINKA As String = "99"

    '停止フラグ
    Public Const TEISHI_FLG_TEISHI As Integer = 1

    '加算区分
    '/// <summary>加算(所得制限)</summary>
    Public Const KASAN_KBN_SHOTOKUSEIGEN As String = "1"
    '/// <summary>加算なし</summary>
    Public Const KASAN_KBN_KASANNASHI As String = "2"
    '/// <summary>加算(1.5)</summary>
    Public Const KASAN_KBN_1_5 As String = "3"
    '/// <summary>加算(2.0)</summary>
    Public Const KASAN_KBN_2_0 As String = "4"
    '/// <summary>加算(2.5)</summary>
    Public Const KASAN_KBN_2_5 As String = "5"

    '/// <summary>補正額</summary>
    Public Shared HOSEI_GAKU As Decimal = 0.01D


#End Region

#Region " ★【関数】"

    ''' <summary>
    ''' 日付から年度を求める
    ''' </summary>
    ''' <param name="pDate">対象日付</param>
    ''' <returns>年度</returns>
    ''' <remarks></remarks>
    Public Shared Function funcDate2year(ByVal pDate As Date) As Integer
        Try
            ' April through December return the calendar year, and January through March belong to
            ' the previous fiscal year. For example, 2024-02-10 gives 2023 and 2024-04-01 gives
            ' 2024. The upper test on Month is always true.
            If pDate.Month > 3 And pDate.Month <= 12 Then
                Return (pDate.Year)
            Else
                Return (pDate.Year - 1)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 年度と月のインデックスから対象月の1日を求める
    ''' </summary>
    ''' <param name="pYear">対象年度</param>
    ''' <param name="pMhNo">月のインデックス(1:4月～12:3月)</param>
    ''' <returns>年月日</returns>
    Public Shared Function funcYearMhNo2Date(ByVal pYear As Integer, ByVal pMhNo As Integer) As Date
        Dim strYear As String
        Try
            ' Indexes 10 to 12 are January to March, which fall in the calendar year after pYear.
            ' For example, pYear 2023 and pMhNo 11 give funcMhNo2Mh 2, so the string is
            ' "2024/2/1". The date is parsed with CDate from a year/month/1 string, so the result
            ' depends on the current culture accepting that form.
            If pMhNo >= 10 Then
                strYear = (pYear + 1).ToString & "/" & funcMhNo2Mh(pMhNo).ToString & "/1"
                Return CDate(strYear)
            Else
                Return CDate(pYear.ToString & "/" & funcMhNo2Mh(pMhNo).ToString & "/1")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 月のインデックスを月へ変換する
    ''' </summary>
    ''' <param name="pMhNo">月のインデックス(1:4月～12:3月)</param>
    ''' <returns>月値</returns>
    Public Shared Function funcMhNo2Mh(ByVal pMhNo As Integer) As Integer
        Try
            ' Indexes 10 to 12 map to months 1 to 3, and 1 to 9 map to months 4 to 12; for
            ' example, 1 gives 4 and 9 gives 12. Values outside 1 to 12 are not rejected and
            ' produce out-of-range months.
            If pMhNo >= 10 Then
                Return (pMhNo - 9)
            Else
                Return (pMhNo + 3)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 月を月のインデックスへ変換する
    ''' </summary>
    ''' <param name="pMh">対象月(1～12)</param>
    ''' <returns>月のインデックス値(1:4月～12:3月)</returns>
    Public Shared Function funcMh2MhNo(ByVal pMh As Integer) As Integer
        Try
            ' This is the inverse of funcMhNo2Mh: month 4 gives 1, month 12 gives 9, month 1 gives
            ' 10 and month 3 gives 12.
            If pMh >= 4 Then
                Return (pMh - 3)
            Else
                Return (pMh + 9)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 年度最終日を求める
    ''' </summary>
    ''' <param name="pDate">対象日付</param>
    ''' <returns>年度最終日</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetNendFinalDate(ByVal pDate As Date) As Date
        Try
            ' From April on, the fiscal year ends on March 31 of the next calendar year; in
            ' January to March, it ends on March 31 of the same year. For example, 2023-05-01
            ' gives 2024-03-31 and 2024-02-01 gives 2024-03-31.
            If pDate.Month >= 4 Then
                Return Date.Parse((pDate.Year + 1).ToString & "/03/31")
            Else
                Return Date.Parse(pDate.Year.ToString & "/03/31")
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 指定桁以下を切り捨てする
    ''' </summary>
    ''' <param name="pVal">対象値</param>
    ''' <param name="pDecPlace">切り捨て域</param>
    ''' <returns>切り捨てした値</returns>
    Public Shared Function funcRoundDown(ByVal pVal As Decimal, ByVal pDecPlace As Integer) As Decimal
        ' The scale factor is an Integer, so pDecPlace must be 0 to 9. Larger values overflow
        ' CInt, and a negative value rounds to 0, which makes the Decimal division below throw.
        Dim conversionNumber As Integer = CInt(Math.Pow(10, pDecPlace))

        ' This truncates toward zero. Floor is used for positive values and Ceiling for zero and
        ' negative values, so 12.3456 with 2 gives 12.34 and -12.3456 gives -12.34, not -12.35.
        If pVal > 0 Then
            Return (Math.Floor(pVal * conversionNumber) / conversionNumber)
        Else
            Return (Math.Ceiling(pVal * conversionNumber) / conversionNumber)
        End If
    End Function

    ''' <summary>
    ''' 授業料を単位数で按分する
    ''' </summary>
    ''' <param name="pJyugyouryouTani">授業料の単位</param>
    ''' <param name="pTaniSuu">単位数</param>
    ''' <param name="pRisyuuKikan">利用期間</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetJyugyouryouTani(ByVal pJyugyouryouTani As Decimal, ByVal pTaniSuu As Integer, ByVal pRisyuuKikan As Integer) As Decimal
        Try
            ' The fee is multiplied by the unit count before dividing, and the result is
            ' truncated, not rounded, to three decimals. For example, 100000 times 10 divided by
            ' 30 is 33333.333…, which gives 33333.333. A pRisyuuKikan of 0 makes the Decimal
            ' division throw, and the exception is rethrown.
            Return (Math.Floor((pJyugyouryouTani * pTaniSuu / pRisyuuKikan) * 1000) / 1000)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 減免額を単位数で按分する
    ''' </summary>
    ''' <param name="pGenmengakuTani">減免額の単位</param>
    ''' <param name="pTaniSuu">単位数</param>
    ''' <param name="pRisyuuKikan">利用期間</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetGenmengakuTani(ByVal pGenmengakuTani As Decimal, ByVal pTaniSuu As Integer, ByVal pRisyuuKikan As Integer) As Decimal
        Try
            ' This uses the same formula and truncation as funcGetJyugyouryouTani, applied to the
            ' reduction amount. For example, 30000 times 4 divided by 12 gives 10000.
            Return (Math.Floor((pGenmengakuTani * pTaniSuu / pRisyuuKikan) * 1000) / 1000)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 対象単位数に応じた一律分の算出
    ''' </summary>
    ''' <param name="pJyugyouryouTani">授業料の単位</param>
    ''' <param name="pGenmengakuTani">減免額の単位</param>
    ''' <param name="pSikyuGendogaku">自己負担上限額</param>
    ''' <param name="pRisyuuKikan">利用期間</param>
    ''' <param name="pTaisyouTaniSuu">対象単位数</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetRitubunJyugyouryouTani(ByVal pJyugyouryouTani As Decimal, ByVal pGenmengakuTani As Decimal, ByVal pSikyuGendogaku As Decimal, ByVal pRisyuuKikan As Integer, ByVal pTaisyouTaniSuu As Integer) As Decimal
        Try
            ' The fee left after the reduction is capped at pSikyuGendogaku, and the capped amount
            ' is divided by the period before it is scaled by the target units. Unlike
            ' funcGetJyugyouryouTani, the division comes first here. For example, 120000 minus
            ' 20000 is 100000, which is below a cap of 118800, so 100000 divided by 12 times 6
            ' gives 50000.
            If (pJyugyouryouTani - pGenmengakuTani) < pSikyuGendogaku Then
                Return (Math.Floor((pJyugyouryouTani - pGenmengakuTani) / pRisyuuKikan * pTaisyouTaniSuu * 1000) / 1000)
            Else
                Return (Math.Floor(pSikyuGendogaku / pRisyuuKikan * pTaisyouTaniSuu * 1000) / 1000)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 授業料、減免額から一律分を求める
    ''' </summary>
    ''' <param name="pJyugyouryou">授業料</param>
    ''' <param name="pGenmengaku">減免額</param>
    ''' <param name="pSikyuGendogaku">算定上限額</param>
    ''' <returns>一律分の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetRitubun(ByVal pJyugyouryou As Decimal, ByVal pGenmengaku As Decimal, ByVal pSikyuGendogaku As Decimal) As Decimal
        Try
            ' This returns the smaller of the net fee and the cap. For example, 300000 minus
            ' 100000 is 200000 against a cap of 118800, which gives 118800. A negative net fee is
            ' returned unchanged.
            If (pJyugyouryou - pGenmengaku) < pSikyuGendogaku Then
                Return (pJyugyouryou - pGenmengaku)
            Else
                Return (pSikyuGendogaku)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 2.5加算処理
    ''' </summary>
    ''' <param name="pJyugyouRyou">授業料</param>
    ''' <param name="pGenmenGaku">減免額</param>
    ''' <param name="pIchiritubun">一律分</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGet25Kasan(ByVal pJyugyouRyou As Decimal, ByVal pGenmenGaku As Decimal, ByVal pIchiritubun As Decimal) As Decimal
        Try
            ' Decimal times a Double literal yields a Double, so the test runs in Double. If the
            ' net fee exceeds 2.5 times the flat portion, the addition is 1.5 times the flat
            ' portion, which makes the total 2.5 times; otherwise the addition is whatever remains
            ' after the flat portion. For example, with a flat portion of 118800, a fee of 400000
            ' gives 178200 and a fee of 250000 gives 131200.
            If (CDbl(pJyugyouRyou - pGenmenGaku) > CDbl(pIchiritubun * 2.5)) Then
                ' This branch is computed in Double, floored and then converted back to Decimal,
                ' while the other branch stays in Decimal throughout.
                Return CDec(Math.Floor(pIchiritubun * 1.5 * 1000) / 1000)
            Else
                Return (Math.Floor((pJyugyouRyou - pGenmenGaku - pIchiritubun) * 1000) / 1000)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 2.0加算処理
    ''' </summary>
    ''' <param name="pJyugyouRyou">授業料</param>
    ''' <param name="pGenmenGaku">減免額</param>
    ''' <param name="pIchiritubun">一律分</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGet20Kasan(ByVal pJyugyouRyou As Decimal, ByVal pGenmenGaku As Decimal, ByVal pIchiritubun As Decimal) As Decimal
        Try
            ' The factor is 2.0 and the addition is 1.0 times the flat portion. With a flat
            ' portion of 118800, the threshold is 237600, so a fee of 300000 gives 118800 and a
            ' fee of 200000 gives 81200.
            If (CDbl(pJyugyouRyou - pGenmenGaku) > CDbl(pIchiritubun * 2.0)) Then
                Return CDec(Math.Floor(pIchiritubun * 1.0 * 1000) / 1000)
            Else
                Return (Math.Floor((pJyugyouRyou - pGenmenGaku - pIchiritubun) * 1000) / 1000)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 1.5加算処理
    ''' </summary>
    ''' <param name="pJyugyouRyou">授業料</param>
    ''' <param name="pGenmenGaku">減免額</param>
    ''' <param name="pIchiritubun">一律分</param>
    ''' <returns>小数点以下3桁切り捨て後の値</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGet15Kasan(ByVal pJyugyouRyou As Decimal, ByVal pGenmenGaku As Decimal, ByVal pIchiritubun As Decimal) As Decimal
        Try
            ' The factor is 1.5 and the addition is 0.5 times the flat portion. With a flat
            ' portion of 118800, the threshold is 178200, so a fee of 200000 gives 59400 and a fee
            ' of 150000 gives 31200.
            If (CDbl(pJyugyouRyou - pGenmenGaku) > CDbl(pIchiritubun * 1.5)) Then
                Return CDec(Math.Floor(pIchiritubun * 0.5 * 1000) / 1000)
            Else
                Return (Math.Floor((pJyugyouRyou - pGenmenGaku - pIchiritubun) * 1000) / 1000)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 自己負担上限額(月額)を取得する
    ''' </summary>
    ''' <param name="pSikyugendogakuTani">自己負担上限額(年額)</param>
    ''' <param name="pRisyuuKikan">利用期間</param>
    ''' <param name="pTaisyouTaniSuu">対象単位数</param>
    ''' <returns>自己負担上限額(月額)</returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetSikyuGendogakuTsuki(ByVal pSikyugendogakuTani As Decimal, ByVal pRisyuuKikan As Integer, ByVal pTaisyouTaniSuu As Integer) As Decimal
        Try
            ' A zero or negative period returns 0 before any division, so the
            ' DivideByZeroException handler is only a second guard.
            If pRisyuuKikan <= 0 Then
                Return 0
            End If

            ' The unit count is capped at 30, and the result is floored to a whole number rather
            ' than to three decimals. For example, an annual amount of 118800 with period 12 gives
            ' 297000 for 40 units and 59400 for 6 units.
            If pTaisyouTaniSuu > 30 Then
                Return Math.Floor(pSikyugendogakuTani / pRisyuuKikan * 30)
            Else
                Return Math.Floor(pSikyugendogakuTani / pRisyuuKikan * pTaisyouTaniSuu)
            End If

        Catch ex As DivideByZeroException
            '0での除算は0でOK
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="DBFILE">DBファイル名称</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の需給状態パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoState( _
        ByVal DBFILE As String, ByVal pCertificationId As String _
    ) As Hashtable
        ' This overload opens and disposes its own clsDBCommon, so the query runs on a separate
        ' connection for each call.
        Dim ret As New Hashtable
        Dim ds As New DataSet
        Try
            Using dbCom As New clsDBCommon
                dbCom.Open(DBFILE)
                ' The result is loaded into the table name "T_JKSDAITYO_STATE", and the loop below
                ' reads that same name back.
                dbCom.Fill(CreateSQL_JKSDatyoStateSearch(pCertificationId), ds, "T_JKSDAITYO_STATE")
                dbCom.Close()
            End Using

            ' Each returned row becomes one Hashtable entry keyed by its TARGET_YEAR. If no rows
            ' are returned, the Hashtable is empty.
            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_STATE").Rows.Count - 1
                Dim rowState As DataRow = ds.Tables("T_JKSDAITYO_STATE").Rows(recCnt)
                ' New String(12) allocates 13 slots, numbered 0 to 12, so the index matches the
                ' month index where 1 is April.
                Dim stateArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    stateArray(idx) = String.Empty
                    ' DBNull and empty text both leave String.Empty, so callers cannot tell the
                    ' two apart.
                    If IsDBNull(rowState("JUKYU_STATE_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowState("JUKYU_STATE_" & idx.ToString))) = False Then
                            stateArray(idx) = CStr(rowState("JUKYU_STATE_" & idx.ToString))
                        End If
                    End If
                Next
                ' Hashtable.Add throws on a key that is already present, so two rows with the same
                ' TARGET_YEAR make the whole call fail.
                ret.Add(CInt(rowState("TARGET_YEAR")), stateArray)
                rowState = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="pDBAcr">DBアクセス子クラス</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の需給状態パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoState( _
        ByRef pDBAcr As clsDBCommon, _
        ByVal pCertificationId As String _
    ) As Hashtable
        ' This overload neither opens nor closes pDBAcr, so the caller owns the connection and
        ' must have it ready for Fill.
        Dim ret As New Hashtable
        Dim ds As New DataSet
        Try
            Call pDBAcr.Fill(CreateSQL_JKSDatyoStateSearch(pCertificationId), ds, "T_JKSDAITYO_STATE")

            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_STATE").Rows.Count - 1
                Dim rowState As DataRow = ds.Tables("T_JKSDAITYO_STATE").Rows(recCnt)
                Dim stateArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    stateArray(idx) = String.Empty
                    If IsDBNull(rowState("JUKYU_STATE_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowState("JUKYU_STATE_" & idx.ToString))) = False Then
                            stateArray(idx) = CStr(rowState("JUKYU_STATE_" & idx.ToString))
                        End If
                    End If
                Next
                ' As in the other overload, a duplicate TARGET_YEAR throws from Add.
                ret.Add(CInt(rowState("TARGET_YEAR")), stateArray)
                rowState = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="DBFILE">DBファイル名称</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の停止フラグパラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoTeishi( _
        ByVal DBFILE As String, ByVal pCertificationId As String _
    ) As Hashtable
        ' This follows the same flow as funcCreateJKSDaityoState but reads the TEISHI_FLG columns
        ' into Integer arrays.
        Dim ret As New Hashtable
        Dim ds As New DataSet
        Try
            Using dbCom As New clsDBCommon
                dbCom.Open(DBFILE)
                dbCom.Fill(CreateSQL_JKSDatyoTeishiSearch(pCertificationId), ds, "T_JKSDAITYO_TEISHI")
                dbCom.Close()
            End Using

            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_TEISHI").Rows.Count - 1
                Dim rowTeishi As DataRow = ds.Tables("T_JKSDAITYO_TEISHI").Rows(recCnt)
                Dim teishiArray As Integer() = New Integer(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    ' An unset month stays 0, which is distinct from TEISHI_FLG_TEISHI (1).
                    teishiArray(idx) = 0
                    If IsDBNull(rowTeishi("TEISHI_FLG_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowTeishi("TEISHI_FLG_" & idx.ToString))) = False Then
                            ' The flag is converted with CInt after the text check, so a
                            ' non-numeric value throws and aborts the whole build.
                            teishiArray(idx) = CInt(rowTeishi("TEISHI_FLG_" & idx.ToString))
                        End If
                    End If
                Next
                ' A duplicate TARGET_YEAR makes Add throw.
                ret.Add(CInt(rowTeishi("TARGET_YEAR")), teishiArray)
                rowTeishi = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="pDBAcr">DBアクセス子クラス</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の停止フラグパラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoTeishi( _
        ByRef pDBAcr As clsDBCommon, _
        ByVal pCertificationId As String _
    ) As Hashtable
        ' This uses the caller's open clsDBCommon and does not close it.
        Dim ret As New Hashtable
        Dim ds As New DataSet
        Try
            Call pDBAcr.Fill(CreateSQL_JKSDatyoTeishiSearch(pCertificationId), ds, "T_JKSDAITYO_TEISHI")

            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_TEISHI").Rows.Count - 1
                Dim rowTeishi As DataRow = ds.Tables("T_JKSDAITYO_TEISHI").Rows(recCnt)
                Dim teishiArray As Integer() = New Integer(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    teishiArray(idx) = 0
                    If IsDBNull(rowTeishi("TEISHI_FLG_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowTeishi("TEISHI_FLG_" & idx.ToString))) = False Then
                            ' Non-numeric flag text makes CInt throw.
                            teishiArray(idx) = CInt(rowTeishi("TEISHI_FLG_" & idx.ToString))
                        End If
                    End If
                Next
                ret.Add(CInt(rowTeishi("TARGET_YEAR")), teishiArray)
                rowTeishi = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="DBFILE">DBファイル名称</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の加算区分パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoKasan( _
        ByVal DBFILE As String, ByVal pCertificationId As String _
    ) As Hashtable
        ' This follows the same flow as the state builder but reads the KASAN_KBN columns into
        ' String arrays.
        Dim ret As New Hashtable
        Dim ds As New DataSet

        Try
            Using dbCom As New clsDBCommon
                dbCom.Open(DBFILE)
                dbCom.Fill(CreateSQL_JKSDatyoKasanSearch(pCertificationId), ds, "T_JKSDAITYO_KASAN")
                dbCom.Close()
            End Using

            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_KASAN").Rows.Count - 1
                Dim rowTeishi As DataRow = ds.Tables("T_JKSDAITYO_KASAN").Rows(recCnt)
                Dim teishiArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    teishiArray(idx) = String.Empty
                    If IsDBNull(rowTeishi("KASAN_KBN_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowTeishi("KASAN_KBN_" & idx.ToString))) = False Then
                            ' The code is copied as text without being checked against the
                            ' KASAN_KBN constants.
                            teishiArray(idx) = CStr(rowTeishi("KASAN_KBN_" & idx.ToString))
                        End If
                    End If
                Next
                ' A duplicate TARGET_YEAR makes Add throw.
                ret.Add(CInt(rowTeishi("TARGET_YEAR")), teishiArray)
                rowTeishi = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する
    ''' </summary>
    ''' <param name="pDBAcr">DBアクセス子クラス</param>
    ''' <param name="pCertificationId">受給者証番号</param>
    '''
    ''' <remarks>
    ''' 年度毎の加算区分パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Overloads Shared Function funcCreateJKSDaityoKasan( _
        ByRef pDBAcr As clsDBCommon, _
        ByVal pCertificationId As String _
    ) As Hashtable
        ' This uses the caller's open clsDBCommon and does not close it.
        Dim ret As New Hashtable
        Dim ds As New DataSet
        Try
            Call pDBAcr.Fill(CreateSQL_JKSDatyoKasanSearch(pCertificationId), ds, "T_JKSDAITYO_KASAN")

            For recCnt As Integer = 0 To ds.Tables("T_JKSDAITYO_KASAN").Rows.Count - 1
                Dim rowTeishi As DataRow = ds.Tables("T_JKSDAITYO_KASAN").Rows(recCnt)
                Dim teishiArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    teishiArray(idx) = String.Empty
                    If IsDBNull(rowTeishi("KASAN_KBN_" & idx.ToString)) = False Then
                        If String.IsNullOrEmpty(CStr(rowTeishi("KASAN_KBN_" & idx.ToString))) = False Then
                            teishiArray(idx) = CStr(rowTeishi("KASAN_KBN_" & idx.ToString))
                        End If
                    End If
                Next
                ret.Add(CInt(rowTeishi("TARGET_YEAR")), teishiArray)
                rowTeishi = Nothing
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する:需給状態
    ''' </summary>
    ''' <param name="pStDt">開始日</param>
    ''' <param name="pEdDt">終了日</param>
    ''' <param name="pState">期間内の月に設定する需給状態</param>
    '''
    ''' <remarks>
    ''' 年度毎の需給状態パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Shared Function funcMakeJKSDaityoState( _
        ByVal pStDt As Date, ByVal pEdDt As Date, ByVal pState As String _
        ) As Hashtable
        Dim ret As New Hashtable
        Try
            ' The loop runs over every fiscal year from the one containing pStDt to the one
            ' containing pEdDt. If pEdDt's fiscal year comes earlier, the loop never runs and an
            ' empty Hashtable is returned.
            For yrCnt As Integer = funcDate2year(pStDt) To funcDate2year(pEdDt)
                Dim stateArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    stateArray(idx) = String.Empty
                    ' DateDiff by month compares only year and month, so days are ignored and
                    ' partial months at either end are included. For example, a start of
                    ' 2023-06-15 and an end of 2024-01-10 give fiscal year 2023, with indexes 3
                    ' (June) to 10 (January) set to pState and all other slots left empty.
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(yrCnt, idx)) >= 0 And _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(yrCnt, idx)) <= 0 Then
                        stateArray(idx) = pState
                    End If
                Next
                ret.Add(yrCnt, stateArray)
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する:停止フラグ
    ''' </summary>
    ''' <param name="pStDt">開始日</param>
    ''' <param name="pEdDt">終了日</param>
    ''' <param name="pState">期間内の月に設定する停止フラグ</param>
    '''
    ''' <remarks>
    ''' 年度毎の停止フラグパラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Shared Function funcMakeJKSDaityoTeishi( _
        ByVal pStDt As Date, ByVal pEdDt As Date, ByVal pState As Integer _
        ) As Hashtable
        Dim ret As New Hashtable
        Try
            ' This uses the same range logic as funcMakeJKSDaityoState, but months outside the
            ' range stay 0.
            For yrCnt As Integer = funcDate2year(pStDt) To funcDate2year(pEdDt)
                Dim stateArray As Integer() = New Integer(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    stateArray(idx) = 0
                    ' For example, a start of 2024-03-05 and an end of 2024-04-01 produce two
                    ' keys. In 2023, index 12 (March) is set; in 2024, index 1 (April) is set.
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(yrCnt, idx)) >= 0 And _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(yrCnt, idx)) <= 0 Then
                        stateArray(idx) = pState
                    End If
                Next
                ret.Add(yrCnt, stateArray)
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 限度管理台帳データを作成する:加算区分
    ''' </summary>
    ''' <param name="pStDt">開始日</param>
    ''' <param name="pEdDt">終了日</param>
    ''' <param name="pState">期間内の月に設定する加算区分</param>
    '''
    ''' <remarks>
    ''' 年度毎の加算区分パラメータハッシュテーブルを作成する
    ''' </remarks>
    Public Shared Function funcMakeJKSDaityoKasan( _
        ByVal pStDt As Date, ByVal pEdDt As Date, _
        ByVal pState As String _
        ) As Hashtable
        Dim ret As New Hashtable
        Try
            ' This uses the same range logic with String arrays; months outside the range stay
            ' String.Empty.
            For yrCnt As Integer = funcDate2year(pStDt) To funcDate2year(pEdDt)
                Dim stateArray As String() = New String(12) {}  '０月は未使用
                For idx As Integer = 1 To 12
                    stateArray(idx) = String.Empty
                    ' Both month bounds are inclusive, so pStDt and pEdDt in the same month set
                    ' exactly one slot.
                    If DateDiff(DateInterval.Month, pStDt, funcYearMhNo2Date(yrCnt, idx)) >= 0 And _
                       DateDiff(DateInterval.Month, pEdDt, funcYearMhNo2Date(yrCnt, idx)) <= 0 Then
                        stateArray(idx) = pState
                    End If
                Next
                ret.Add(yrCnt, stateArray)
            Next
        Catch ex As Exception
            Throw ex
        End Try
        Return ret
    End Function

#End Region

End Class
