' Shared helpers in clsCalcCommon work out receipt states and remaining entitlements from
' DataTables the caller has already loaded. The state and suspension tables hold one row per
' CERTIFICATION_ID and TARGET_YEAR, with month-numbered columns such as JUKYU_STATE_n and
' TEISHI_FLG_n. Two functions map an addition category onto a receipt state. The others read those
' monthly columns to get one month's state or suspension flag, subtract suspended or lapsed months
' from the remaining period, subtract past credit registrations from the unit total, and trace the
' run of stopped months back from a given month. Nothing is kept between calls, and each method
' rethrows any exception it catches.
Option Explicit On

Imports System.Data.SQLite
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class clsCalcCommon

#Region "定数定義"

#End Region

#Region "受給状態を取得"
    ''' <summary>
    ''' 受給状態の変更
    ''' </summary>
    ''' <param name="p_strBaseSutatus"></param>
    ''' <param name="p_strKasanKbn"></param>
    ''' <param name="p_strNinkaStatus"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcCnvKasanKbnToCertificateStatus(ByVal p_strBaseSutatus As String, _
    ByVal p_strKasanKbn As String, Optional ByVal p_strNinkaStatus As String = "2") As String
        ' The result starts as the base status, so any base status that no Case below matches is
        ' returned unchanged.
        Dim strStatus As String = p_strBaseSutatus

        Try
            ' The first branch runs only when the caller passes the non-approval code. The default
            ' of "2" sends callers that omit the argument to the second branch.
            If p_strNinkaStatus = JUKYU_STATE_FUNINKA Then

                Select Case p_strBaseSutatus
                    Case JUKYU_STATE_FUNINKA    '不認可
                        '************* 加算情報に関わらず、99のまま *************
                        strStatus = JUKYU_STATE_FUNINKA
                        '********************************************************
                    Case "98"
                        '過誤の場合
                        strStatus = "98"
                    ' Under non-approval, an income-limit status survives only with addition
                    ' category "1". Any other category turns it into JUKYU_STATE_FUNINKA.
                    Case JUKYU_STATE_SHOTOKUSEIGEN  '所得制限
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case Else
                                strStatus = JUKYU_STATE_FUNINKA
                        End Select
                    ' The suspended income-limit status also needs category "1" to survive.
                    ' Otherwise it becomes "98" rather than JUKYU_STATE_FUNINKA.
                    Case JUKYU_STATE_SHOTOKUSEIGEN_TEISHI   '所得制限停止
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                            Case Else
                                strStatus = "98"
                        End Select
                End Select
            Else
                ' In the approval branch the outcome depends on both the base status and the
                ' addition category. For example, base "1" with category "3" gives "2", and base
                ' "1" with category "1" gives JUKYU_STATE_SHOTOKUSEIGEN.
                Select Case p_strBaseSutatus
                    Case "1"
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case "2", "3", "4", "5"
                                strStatus = "2"
                            ' The category is compared against the same code that marks
                            ' non-approval as a state. Here that code moves an active status to
                            ' its JUKYU_STATE_SASHITOME counterpart.
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SASHITOME
                            Case Else
                                strStatus = "1"
                        End Select
                    Case "2"
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case "2", "3", "4", "5"
                                strStatus = "2"
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SASHITOME
                            Case Else
                                strStatus = "2"
                        End Select
                    ' From a stopped base, every category keeps the result within the stopped
                    ' family: TEISHI, SHOTOKUSEIGEN_TEISHI or SASHITOME_TEISHI.
                    Case JUKYU_STATE_TEISHI
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                            Case "2", "3", "4", "5"
                                strStatus = JUKYU_STATE_TEISHI
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SASHITOME_TEISHI
                            Case Else
                                strStatus = JUKYU_STATE_TEISHI
                        End Select
                    Case JUKYU_STATE_SASHITOME
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case "2", "3", "4", "5"
                                strStatus = "2"
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SASHITOME
                            Case Else
                                strStatus = JUKYU_STATE_SASHITOME
                        End Select
                    Case JUKYU_STATE_SASHITOME_TEISHI
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                            Case "2", "3", "4", "5"
                                strStatus = JUKYU_STATE_TEISHI
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SASHITOME_TEISHI
                            Case Else
                                strStatus = JUKYU_STATE_SASHITOME_TEISHI
                        End Select
                    ' An income-limit base leaves its state only for categories "2" to "5", which
                    ' give "2". Every other category keeps JUKYU_STATE_SHOTOKUSEIGEN.
                    Case JUKYU_STATE_SHOTOKUSEIGEN
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case "2", "3", "4", "5"
                                strStatus = "2"
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                            Case Else
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN
                        End Select
                    Case JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                            Case "2", "3", "4", "5"
                                strStatus = JUKYU_STATE_TEISHI
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                            Case Else
                                strStatus = JUKYU_STATE_SHOTOKUSEIGEN_TEISHI
                        End Select
                    ' "70" and JUKYU_STATE_SHOMETSU ignore the addition category entirely and are
                    ' returned as they are.
                    Case "70"
                        strStatus = "70"    '事故無報告
                    Case JUKYU_STATE_SHOMETSU
                        strStatus = JUKYU_STATE_SHOMETSU
                    ' In the approval branch a "98" base turns into JUKYU_STATE_TEISHI for
                    ' categories "2" to "5" and stays "98" for the rest.
                    Case "98"
                        '過誤の場合
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = "98"
                            Case "2", "3", "4", "5"
                                strStatus = JUKYU_STATE_TEISHI
                            Case JUKYU_STATE_FUNINKA
                                strStatus = "98"
                            Case Else
                                strStatus = "98"
                        End Select
                    ' A non-approved base becomes "2" only for categories "2" to "5". All other
                    ' categories leave it as JUKYU_STATE_FUNINKA.
                    Case JUKYU_STATE_FUNINKA    '不認可
                        Select Case p_strKasanKbn
                            Case "1"
                                strStatus = JUKYU_STATE_FUNINKA
                            Case "2", "3", "4", "5"
                                strStatus = "2"
                            Case JUKYU_STATE_FUNINKA
                                strStatus = JUKYU_STATE_FUNINKA
                            Case Else
                                strStatus = JUKYU_STATE_FUNINKA
                        End Select
                End Select
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return strStatus
    End Function

    ''' <summary>
    ''' 加算区分を受給状態に変換
    ''' </summary>
    ''' <param name="p_strKasanKubun"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcCnvKasanKbnToJukyuState(ByVal p_strKasanKubun As String) As String

        ' A category not listed below leaves the result as an empty string, not as a state code.
        Dim strRtn As String = String.Empty

        Try
            ' These mappings match the base-"1" column of funcCnvKasanKbnToCertificateStatus,
            ' apart from the fallback for unknown categories.
            Select Case p_strKasanKubun
                Case "1"
                    strRtn = JUKYU_STATE_SHOTOKUSEIGEN
                Case "2"
                    strRtn = "2"
                Case "3"
                    strRtn = "2"
                Case "4"
                    strRtn = "2"
                Case "5"
                    strRtn = "2"
                Case JUKYU_STATE_FUNINKA
                    strRtn = JUKYU_STATE_SASHITOME
            End Select
        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return strRtn

    End Function

    '******************************************************************************
    '処理名:  現況(SS9000)データの受給状態取得
    '文 数:   p_dtTargetDate        ... 入力     ... 対象年月
    '         p_dtJksState          ... 入力     ... 受給状態テーブル
    '         p_strCertificationId  ... 入力     ... 証明書ID
    '機能説明: データセットから指定された証明書IDの指定月の受給状態を返す
    '備 考:   なし
    '*******************************************************************************

    Public Shared Function funcGetJukyuState(ByVal p_dtTargetDate As Date, ByVal p_dtJksState As DataTable, ByVal p_strCertificationId As String) As String

        Dim drState() As DataRow

        Dim intYear As Integer = 0
        Dim intMhNo As Integer = 0
        Dim intRow As Integer = 0
        Dim strState As String = ""

        Try
            'パラメータチェック&初期処理
            intYear = funcDate2year(p_dtTargetDate)
            ' The month number from funcMh2MhNo picks which JUKYU_STATE_n column of the yearly row
            ' is read.
            intMhNo = funcMh2MhNo(p_dtTargetDate.Month)

            ' Only the first row matching both the certificate ID and the year number from
            ' funcDate2year is used. Any further duplicate rows are ignored.
            drState = p_dtJksState.Select("CERTIFICATION_ID = '" + p_strCertificationId + "'" + " AND TARGET_YEAR = " & intYear)
            If drState.Length > 0 Then

                ' If funcMh2MhNo yields 3, the column JUKYU_STATE_3 is read. A null cell becomes
                ' whatever DBNull.ToString gives.
                strState = drState(0).Item("JUKYU_STATE_" & intMhNo).ToString
            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        ' An empty string means there was no row for that certificate and year.
        Return strState

    End Function

    '******************************************************************************
    '処理名:  受給停止フラグ判定
    '文 数:   p_dtTargetDate        ... 入力     ... 対象年月
    '         p_dtJksTeishi         ... 入力     ... 受給停止テーブル
    '         p_strCertificationId  ... 入力     ... 証明書ID
    '機能説明: 指定された証明書IDの指定月が受給停止かどうかを返す
    '備 考:   なし
    '*******************************************************************************

    Public Shared Function funcCheckTeishiFlag(ByVal p_dtTargetDate As Date, ByVal p_dtJksTeishi As DataTable, ByVal p_strCertificationId As String) As Boolean

        ' The result stays False when there is no row for the year or when the flag cell is
        ' anything other than 1.
        Dim boolResult As Boolean = False
        Dim drTeishi() As DataRow

        Dim intYear As Integer = 0
        Dim intMhNo As Integer = 0
        Dim intRow As Integer = 0

        Try
            'パラメータチェック&初期処理
            intYear = funcDate2year(p_dtTargetDate)
            intMhNo = funcMh2MhNo(p_dtTargetDate.Month)

            drTeishi = p_dtJksTeishi.Select("CERTIFICATION_ID = '" + p_strCertificationId + "'" + " AND TARGET_YEAR = " & intYear)
            ' AndAlso stops the column read when no row exists. convNullToZero lets a null flag
            ' count as not stopped.
            If drTeishi.Length > 0 AndAlso clsCommon.convNullToZero(drTeishi(0).Item("TEISHI_FLG_" & intMhNo)) = 1 Then
                boolResult = True
            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return boolResult

    End Function
#End Region

#Region "残期間・残単位等計算"

#Region "指定法施行証明書から残期間計算"
    '******************************************************************************
    '処理名:  指定法施行証明書残期間計算
    '文 数:  p_strCertificationId  ... 入力    ... 証明書ID
    '        p_dtStartYm           ... 入力    ... 開始年月
    '機能説明: 指定ID(s)の証明書残期間を取得する
    '備 考:   なし
    '*******************************************************************************
    Public Shared Function funcGetZankikan(ByVal p_strCertificationId As String, ByVal p_dtStartYm As Date, ByVal p_dtBase As DataTable, ByVal p_dtTeishi As DataTable) As String
        ' This overload counts suspension flags only. The other overload also counts months in
        ' state JUKYU_STATE_SHOMETSU.
        Dim drBase() As DataRow
        Dim drTeishi() As DataRow

        Dim dtFirstYm As Date

        Dim intUsedTerm As Integer
        Dim intZankikan As Integer
        Dim intTeishiFlg As Integer = 0
        Dim intYear As Integer = 0
        Dim strZankikan As String = ""

        Try

            '受給資格一覧と受給停止から求める(暫定版)
            drBase = p_dtBase.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' A certificate missing from the base table gives an empty result instead of a number.
            If drBase.Length > 0 Then
                ' START_DT and ZANKIKAN must be convertible by CDate and CInt, or the conversion
                ' throws and the exception is rethrown.
                dtFirstYm = CDate(drBase(0)("START_DT").ToString())
                intZankikan = CInt(drBase(0)("ZANKIKAN").ToString)

                ' DateDiff in months counts month boundaries and ignores the day. Every month from
                ' START_DT up to, but not including, the start month counts as used at first.
                intUsedTerm = CInt(DateDiff(DateInterval.Month, dtFirstYm, p_dtStartYm))

                '受給停止かどうか
                For intYear = funcDate2year(dtFirstYm) To CInt(funcDate2year(p_dtStartYm))
                    ' Each year between the first year and the start year is fetched separately.
                    ' Only the first suspension row of a year is looked at.
                    drTeishi = p_dtTeishi.Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR='" & intYear & "'")
                    If drTeishi.Count > 0 Then
                        For intMonth As Integer = 1 To 12
                            '指定年月内ならチェック
                            If DateDiff(DateInterval.Month, dtFirstYm, funcYearMhNo2Date(intYear, intMonth)) >= 0 And DateDiff(DateInterval.Month, p_dtStartYm, funcYearMhNo2Date(intYear, intMonth)) < 0 Then
                                ' The loop index is used both as the TEISHI_FLG_ column suffix and
                                ' as the month argument to funcYearMhNo2Date, so both share the
                                ' same month numbering.
                                intTeishiFlg = CInt(clsCommon.convNullToZero(drTeishi(0)("TEISHI_FLG_" + intMonth.ToString())))
                                If intTeishiFlg = 1 Then
                                    ' A flagged month inside the window [START_DT month, start
                                    ' month) does not use up entitlement. For example, with
                                    ' START_DT in April, a start month of October in the same year
                                    ' and two flagged months between them, used = 6 - 2 = 4.
                                    intUsedTerm -= 1
                                End If
                            End If
                        Next intMonth
                    End If
                Next intYear


                ' Continuing the example, a ZANKIKAN of 12 gives "8". The result can be negative
                ' if more months have passed than were granted.
                strZankikan = (intZankikan - intUsedTerm).ToString
            Else
                ' As in the other overload, an empty string signals that the certificate has no
                ' base row.
                strZankikan = ""
            End If

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return strZankikan

    End Function
#End Region

    '******************************************************************************
    '処理名:  ＳＳ９０００残期間計算
    '文 数:   p_strCertificationId    ... 入力    ... 証明書ID
    '         p_dtStartYm             ... 入力    ... 開始年月
    '機能説明: 指定ID(s)の証明書残期間を取得する
    '備 考:   なし
    '*******************************************************************************

    Public Shared Function funcGetZankikan(ByVal p_strCertificationId As String, ByVal p_dtStartYm As Date, ByVal p_dtBase As DataTable, ByVal p_dtTeishi As DataTable, ByVal p_dtState As DataTable) As String

        '受給資格一覧と受給停止から求める(暫定版)

        Dim drBase() As DataRow
        ' This overload works like the four-argument one. The difference is that months whose
        ' state is JUKYU_STATE_SHOMETSU are also handed back to the remaining period, even when no
        ' suspension row exists for that year.
        Dim drState() As DataRow
        Dim drTeishi() As DataRow

        Dim dtFirstYm As Date

        Dim intUsedTerm As Integer
        Dim intZankikan As Integer
        Dim intTeishiFlg As Integer = 0
        Dim intYear As Integer = 0
        Dim strZankikan As String = ""
        Dim strNo As String = ""

        Try
            drBase = p_dtBase.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            If drBase.Length > 0 Then
                dtFirstYm = CDate(drBase(0)("START_DT").ToString())
                intZankikan = CInt(drBase(0)("ZANKIKAN").ToString)

                ' The initial used term is the raw month count between START_DT and the start
                ' month. The loops below only reduce it.
                intUsedTerm = CInt(DateDiff(DateInterval.Month, dtFirstYm, p_dtStartYm))

                '受給停止かどうか
                For intYear = funcDate2year(dtFirstYm) To CInt(funcDate2year(p_dtStartYm))
                    drTeishi = p_dtTeishi.Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR='" & intYear & "'")
                    ' State and suspension rows for the same year are fetched together. Either one
                    ' may be missing on its own.
                    drState = p_dtState.Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR='" & intYear & "'")
                    If drTeishi.Count > 0 Then
                        For intMonth As Integer = 1 To 12
                            '指定年月内ならチェック
                            If DateDiff(DateInterval.Month, dtFirstYm, funcYearMhNo2Date(intYear, intMonth)) >= 0 And DateDiff(DateInterval.Month, p_dtStartYm, funcYearMhNo2Date(intYear, intMonth)) < 0 Then
                                intTeishiFlg = CInt(clsCommon.convNullToZero(drTeishi(0)("TEISHI_FLG_" + intMonth.ToString())))
                                ' When a suspension row exists for a year, a missing state row
                                ' for that year or a null cell is treated as not in state 81.
                                strNo = If(drState.Length > 0, CStr(clsCommon.convNullToZero(drState(0)("JUKYU_STATE_" + intMonth.ToString()))), "")
                                ' ElseIf makes a month that is both flagged and lapsed reduce the
                                ' used term only once.
                                If intTeishiFlg = 1 Then
                                    intUsedTerm -= 1
                                ElseIf strNo = JUKYU_STATE_SHOMETSU Then '消滅は減んない)
                                    ' A lapsed month is treated like a suspended month and is not
                                    ' counted as used.
                                    intUsedTerm -= 1
                                End If
                            End If
                        Next intMonth
                    Else
                        ' With no suspension row for the year, only the lapsed-state check
                        ' applies. A year with neither row changes nothing.
                        If drState.Length > 0 Then
                            For intMonth As Integer = 1 To 12
                                '指定年月内ならチェック
                                If DateDiff(DateInterval.Month, dtFirstYm, funcYearMhNo2Date(intYear, intMonth)) >= 0 And DateDiff(DateInterval.Month, p_dtStartYm, funcYearMhNo2Date(intYear, intMonth)) < 0 Then
                                    ' A null state cell is put through convNullToZero before the
                                    ' comparison, so it is not read as JUKYU_STATE_SHOMETSU.
                                    strNo = CStr(clsCommon.convNullToZero(drState(0)("JUKYU_STATE_" + intMonth.ToString())))
                                    If strNo = JUKYU_STATE_SHOMETSU Then '消滅は減んない)
                                        intUsedTerm -= 1
                                    End If
                                End If
                            Next intMonth
                        End If
                    End If
                Next intYear

                ' The result is ZANKIKAN minus the months actually used, returned as text.
                strZankikan = (intZankikan - intUsedTerm).ToString
            Else
                strZankikan = ""
            End If


        Catch ex As Exception
            Throw ex
        Finally
        End Try

        Return strZankikan

    End Function

    ''' <summary>
    ''' 残単位の取得
    ''' </summary>
    ''' <param name="p_strCertificationId"></param>
    ''' <param name="p_dtStartYm"></param>
    ''' <param name="p_dtBase"></param>
    ''' <param name="p_dtGroup"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetZanTanni(ByVal p_strCertificationId As String, ByVal p_dtStartYm As Date, ByVal p_dtBase As DataTable, ByVal p_dtGroup As DataTable) As String

        Dim drBase() As DataRow
        Dim drGroup() As DataRow

        Dim drGroupRow As DataRow

        Dim dtCreditRegisterDT As Date
        Dim dtFirstDT As Date
        Dim intAllUnits As Integer
        Dim intKikan As Integer
        Dim intUsedTanni As Integer = 0
        Dim strZanTanni As String = ""

        Try
            '前提：all_unitsがセットされていること
            drBase = p_dtBase.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            ' A missing base row or an unset ALL_UNITS both give an empty result. CheckSetValue is
            ' what guards the CInt below.
            If drBase.Length > 0 AndAlso clsCommon.CheckSetValue(drBase(0)("ALL_UNITS").ToString) = True Then
                dtFirstDT = CDate(drBase(0)("START_DT").ToString())
                intAllUnits = CInt(drBase(0)("ALL_UNITS").ToString)

                '比較する期間内の単位数を合算
                drGroup = p_dtGroup.Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

                For Each drGroupRow In drGroup
                    ' REGISTER_KIKAN is the number of months a registration covers. START_YM plus
                    ' that many months minus one gives the last covered month.
                    intKikan = CInt(drGroupRow("REGISTER_KIKAN"))
                    ' For example, START_YM in April with REGISTER_KIKAN 6 gives September as the
                    ' last covered month. With REGISTER_KIKAN 1 the last month is START_YM itself.
                    dtCreditRegisterDT = CDate(drGroupRow("START_YM")).AddMonths(intKikan - 1)
                    '登録期間の最終月が開始年月より前のものを合算
                    If DateDiff(DateInterval.Month, dtCreditRegisterDT, p_dtStartYm) > 0 Then
                        ' A registration counts only when its last month is strictly before the
                        ' start month. Continuing the example, it is counted from an October start
                        ' month onward, and a registration still running at the start month is not
                        ' counted.
                        intUsedTanni += CInt(drGroupRow("CREDIT_REGISTER_UNITS"))
                    End If
                Next

                ' The remaining units are ALL_UNITS minus the summed registered units. No lower
                ' bound is applied.
                strZanTanni = (intAllUnits - intUsedTanni).ToString

            Else
                ' An empty string tells the caller that the unit total is not known.
                strZanTanni = ""
            End If


        Catch ex As Exception
            Throw ex
        Finally
        End Try

        Return strZanTanni

    End Function

#End Region

#Region "支給停止期間設定"
    ''' <summary>
    ''' 支給停止期間取得
    ''' </summary>
    ''' <param name="p_TeishiYm">停止年月</param>
    ''' <param name="p_dtJksState">当該テーブル</param>
    ''' <param name="p_strCertificationId">証明書ID</param>
    ''' <param name="p_strShikyuuKikanStart">支給停止期間(開始)</param>
    ''' <param name="p_strShikyuuKikanEnd">支給停止期間(終了)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function funcGetShikyuuKikan(ByVal p_TeishiYm As Date, ByVal p_dtJksState As DataTable, ByVal p_strCertificationId As String, ByRef p_strShikyuuKikanStart As String, ByRef p_strShikyuuKikanEnd As String) As Boolean

        ' The function returns True whenever no exception occurs, whether or not a period was
        ' found. Callers must check the output strings instead.
        Dim boolResult As Boolean = False
        Dim boolKaishi As Boolean = False
        Dim boolShuryou As Boolean = False

        Dim drData() As DataRow

        Dim strState As String = ""
        Dim dtTarget As Date
        Dim intYear As Integer = 0
        Dim intMonth As Integer = 0

        Try

            ' Both outputs are cleared first, so an empty string means no stopped month was found.
            p_strShikyuuKikanStart = ""
            p_strShikyuuKikanEnd = ""

            'パラメータチェック&初期処理
            dtTarget = p_TeishiYm.AddMonths(-1)
            ' The search starts one month before p_TeishiYm and walks backward. It moves through
            ' earlier yearly rows by decrementing the year number.
            intYear = funcDate2year(dtTarget)

            ' The loop ends when a year has no row or when a stopped run is followed by a month
            ' that is not stopped.
            While True
                drData = p_dtJksState.Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & intYear & "'")
                ' A missing year ends the search. Whatever run was found up to that point stays in
                ' the outputs.
                If drData.Length = 0 Then Exit While  '該当年がなかった！

                ' Only the starting year begins at the month before the stop month. Earlier years
                ' are scanned from month number 12 downward.
                If intYear = funcDate2year(dtTarget) Then
                    intMonth = funcMh2MhNo(dtTarget.Month)      '停止年月の一つ手前の年月

                Else
                    intMonth = 12
                End If

                ' Scanning downward means End is set by the latest stopped month and Start keeps
                ' moving back to the earliest month of the run.
                For i As Integer = intMonth To 1 Step -1
                    strState = drData(0)("JUKYU_STATE_" & i).ToString

                    ' States "2", TEISHI, SASHITOME and SASHITOME_TEISHI all count as stopped
                    ' here. For example, if month 5 is "1", 4 is "2", 3 is TEISHI and 2 is "1",
                    ' then month 5 is skipped, End becomes month 4, Start becomes month 3, and the
                    ' scan stops at month 2.
                    If strState = "2" OrElse strState = JUKYU_STATE_TEISHI OrElse strState = JUKYU_STATE_SASHITOME OrElse strState = JUKYU_STATE_SASHITOME_TEISHI Then  '受給停止中であれば、その年月を記録する。受給停止でないものに出合うまで、それを繰り返す
                        ' Dates are written with ToShortDateString, so the text format follows the
                        ' current culture.
                        p_strShikyuuKikanStart = funcYearMhNo2Date(intYear, i).ToShortDateString
                        boolKaishi = True
                        ' boolShuryou makes only the first stopped month found, which is the
                        ' latest one, fix the end of the period.
                        If boolShuryou = False Then
                            p_strShikyuuKikanEnd = p_strShikyuuKikanStart       '停止期間の最終年月も同じ。
                            boolShuryou = True
                        End If

                    Else
                        ' Months that are not stopped before any run has begun are skipped. This
                        ' lets the search reach back past them to an earlier run.
                        If boolKaishi = True Then       '受給停止でない年月に初めて出会う
                            Exit While

                        End If
                    End If
                Next

                ' Decrementing the year moves to the previous yearly row. This relies on the year
                ' numbers from funcDate2year being consecutive integers.
                intYear = intYear - 1
            End While

            ' The function reaches this point both when a run was recorded and when the search ran
            ' out of rows.
            boolResult = True

        Catch ex As Exception
            Throw ex
        Finally

        End Try

        Return boolResult

    End Function


#End Region


End Class
