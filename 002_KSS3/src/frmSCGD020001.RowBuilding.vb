' Builds and reshapes the in-memory data behind the grant application screen. It turns the ledger
' tables (T_JKSDAITYO_*) held in a DataSet into per-certificate grant rows and turns those rows
' into display cells. createKojinInfoTable fills T_KOJINKOUFUINFO for certificates that lack a
' row, and createKojinGokeiInfoTable reads that table, so it must run afterwards. getRowData reads
' both the grant table and the totals table for one ledger row. getDispData goes the other way: it
' copies form inputs and summed amounts back into the shared g_dstData and then commits the
' changes in memory.
Partial Public Class frmSCGD020001
    Inherits System.Windows.Forms.Form

#Region "メンバー変数"
    '学校情報

#End Region

#Region "共通処理"
    ''' <summary>行データの設定を行う</summary>
    ''' <param name="dstData">[in]データセット</param>
    ''' <param name="dtKojinKoufuGokeiInfo">[in]T_KOJINKOUFUGOKEIINFO</param>
    ''' <param name="dcount">[in]対象行Idx</param>
    ''' <remarks>通常時データ検索表示処理の中で使用する</remarks>
    Private Function getRowData(ByRef dstData As DataSet, ByVal dtKojinKoufuGokeiInfo As DataTable, ByVal dcount As Int32) As ArrayList
        ' Cells come out in a fixed order: 0 certificate ID, 1 status, 2 credit flag, 3 name, 4
        ' course, 5 fee list, 6 credit units, 7 total decided sum, 8 year decided sum, 9 column
        ' captions, 10 column totals, 11 to 22 one list per month 1 to 12, and 23 remarks. The
        ' code below writes cells(10) and cells(23) by position, so adding or removing a cell
        ' ahead of them shifts that layout.
        Dim rtn As ArrayList
        Dim cells As New ArrayList
        ' Four running totals (base, addition A, B and C) summed over the twelve months. The list
        ' is placed in the cells before the loop fills it, so the cell sees the final values.
        Dim meiSaiSum As New List(Of Integer)

        Try
            '証明書ID
            Dim strKey As String = dstData.Tables("T_JKSDAITYO_BASE").Rows(dcount)("CERTIFICATION_ID").ToString
            '大臣_基本情報レコード抽出
            Dim drJksDaityoBase() As DataRow = dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strKey & "'")
            '大臣_状態情報レコード抽出
            Dim drJksDaityoState() As DataRow = dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strKey & "'")
            '大臣_加算情報レコード抽出
            Dim drJksDaityoKasan() As DataRow = dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strKey & "'")
            '個人交付情報レコード抽出
            Dim drKoujinInfo() As DataRow = dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strKey & "'")
            ' Unlike the other lookups, this one searches the totals table passed in by the caller
            ' rather than dstData; an empty result is handled below by showing 0.
            Dim drKojingokei() As DataRow = dtKojinKoufuGokeiInfo.Select("CERTIFICATION_ID='" & strKey & "'")

            '概要情報の格納
            cells.Add(strKey)
            ' The ledger row is read at index 0 of the Select result. strKey came from this same
            ' table, so the filter finds that row. Status is translated through the code master
            ' only when set; otherwise the cell is blank.
            If (clsCommon.CheckSetValue(drJksDaityoBase(0)("CERTIFICATE_STATUS").ToString)) Then
                cells.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drJksDaityoBase(0)("CERTIFICATE_STATUS").ToString))
            Else
                cells.Add(String.Empty)
            End If
            ' Object.Equals matches only when the field holds the string "1"; any other value,
            ' including DBNull, leaves the credit cell blank.
            If (drJksDaityoBase(0)("CREDIT_FLAG").Equals("1")) Then
                cells.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, drJksDaityoBase(0)("CREDIT_FLAG").ToString))
            Else
                cells.Add(String.Empty)
            End If
            If (clsCommon.CheckSetValue(drJksDaityoBase(0)("NAME"))) Then
                cells.Add(drJksDaityoBase(0)("NAME").ToString)
            Else
                cells.Add(String.Empty)
            End If
            cells.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, drJksDaityoBase(0)("COURSE").ToString))

            ' Fee cells are 0 fee, 1 reduction and 2 planned payment, and 3 stays blank. The list
            ' is added before it is filled, and the later assignments show through because the
            ' cell holds the same list.
            Dim strFee As New List(Of String)
            strFee.Add(String.Empty)
            strFee.Add(String.Empty)
            strFee.Add(String.Empty)
            strFee.Add(String.Empty)
            cells.Add(strFee)

            If (clsCommon.CheckSetValue(drJksDaityoBase(0)("FEES"))) Then
                ' The format puts a literal backslash before the digits and groups thousands, so
                ' 118800 becomes \118,800 and -500 becomes \-500. getDispData strips that leading
                ' character when reading amounts back.
                strFee.Item(0) = CInt(drJksDaityoBase(0)("FEES")).ToString("\\#,0;\\-#,0")
            End If
            If (clsCommon.CheckSetValue(drJksDaityoBase(0)("REDUCE_AMOUNT"))) Then
                strFee.Item(1) = CInt(drJksDaityoBase(0)("REDUCE_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If
            If (clsCommon.CheckSetValue(drJksDaityoBase(0)("PLAN_PAY_AMOUNT"))) Then
                strFee.Item(2) = CInt(drJksDaityoBase(0)("PLAN_PAY_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If

            ' Credit units are shown only when the credit flag is the string "1" and the count is
            ' greater than zero; a zero or negative count gives a blank cell.
            Dim iCreditRegisterUnits As Integer = 0
            If (drJksDaityoBase(0)("CREDIT_FLAG").Equals("1") AndAlso clsCommon.CheckSetValue(drJksDaityoBase(0)("CREDIT_REGISTER_UNITS"))) Then
                iCreditRegisterUnits = CInt(drJksDaityoBase(0)("CREDIT_REGISTER_UNITS"))
            End If
            If (iCreditRegisterUnits > 0) Then
                cells.Add(iCreditRegisterUnits.ToString())
            Else
                cells.Add(String.Empty)
            End If
            ' Cells 7 and 8 are stored as Integer values rather than formatted text. Each defaults
            ' to 0 when there is no matching row or DECIDE_SUM is unset.
            If (drKojingokei.Length > 0 AndAlso clsCommon.CheckSetValue(drKojingokei(0)("DECIDE_SUM"))) Then
                cells.Add(CInt(drKojingokei(0)("DECIDE_SUM")))
            Else
                cells.Add(CInt(0))
            End If

            '年度交付額
            If (drKoujinInfo.Length > 0 AndAlso clsCommon.CheckSetValue(drKoujinInfo(0)("DECIDE_SUM"))) Then
                Dim strYear As String = CStr(drKoujinInfo(0)("DECIDE_SUM"))
                Dim iYear As Integer
                ' Text that does not parse as a number falls back to 0.
                If (Long.TryParse(strYear, iYear)) Then
                    cells.Add(iYear)
                Else
                    cells.Add(CInt(0))
                End If
            Else
                cells.Add(CInt(0))
            End If


            '100.100.100対応______start
            Dim meiSaiHeader As New List(Of String)

            ' Captions for the four amount columns, in the same order as meiSaiSum and each
            ' monthly list: base, then the 1.5x, 2.0x and 2.5x additions.
            meiSaiHeader.Add("基準額")
            meiSaiHeader.Add("1.5倍加算")
            meiSaiHeader.Add("2.0倍加算")
            meiSaiHeader.Add("2.5倍加算")

            cells.Add(meiSaiHeader)

            meiSaiSum.Add(0)
            meiSaiSum.Add(0)
            meiSaiSum.Add(0)
            meiSaiSum.Add(0)
            cells.Add(meiSaiSum)

            ' Each month gets a four-string list at cells 11 through 22 (month 1 at 11, month 12
            ' at 22), even when no grant row exists, so the layout stays fixed. Each list is
            ' filled after it has been added.
            For intloop As Integer = 1 To 12
                Dim meiSai As New List(Of String)
                '値のセット
                meiSai.Add(String.Empty) '　0番目は空白を挿入
                meiSai.Add(String.Empty)
                meiSai.Add(String.Empty)
                meiSai.Add(String.Empty)

                cells.Add(meiSai)  '行を追加(月ごとの交付額明細)

                ' Amounts are filled only when a grant row exists. In that case a state row is
                ' read at index 0 without a length check, so a certificate with grant data is
                ' expected to have a T_JKSDAITYO_STATE row.
                If (drKoujinInfo.Length > 0) Then
                    Dim strJukyuState As String = drJksDaityoState(0)("JUKYU_STATE_" & intloop.ToString).ToString
                    Dim strRitsu As String = ""
                    ' Without an addition row, the rate code stays empty and is passed as such to
                    ' the conversions below.
                    If (drJksDaityoKasan.Length > 0) Then
                        strRitsu = drJksDaityoKasan(0)("KASAN_KBN_" & CStr(intloop)).ToString
                    End If

                    '000から始まる金額情報
                    Dim strsumGaku As String = ""

                    '基準額
                    strsumGaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drKoujinInfo(0)("BASE_" & intloop.ToString).ToString, "", "")
                    ' The base amount passes empty rate and code arguments. The three additions
                    ' pass the month's KASAN_KBN with codes "3", "4" and "5", the same codes
                    ' createKojinInfoTable uses to route ADD_AMOUNT into ADDA, ADDB and ADDC. A
                    ' value is shown and added to the column total only when the helper returns a
                    ' set value.
                    If clsCommon.CheckSetValue(strsumGaku) Then
                        ' For example, base amounts of 9900 in months 1 and 2 give month cells of
                        ' \9,900 each and a meiSaiSum(0) of 19800.
                        meiSai.Item(0) = CInt(strsumGaku).ToString("\\#,0;\\-#,0")
                        '1369
                        meiSaiSum(0) += CInt(strsumGaku)
                    End If
                    '加算額A
                    strsumGaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drKoujinInfo(0)("ADDA_" & intloop.ToString).ToString, strRitsu, "3")
                    If clsCommon.CheckSetValue(strsumGaku) Then
                        meiSai.Item(1) = CInt(strsumGaku).ToString("\\#,0;\\-#,0")
                        '1369
                        meiSaiSum(1) += CInt(strsumGaku)
                    End If
                    '加算額B
                    strsumGaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drKoujinInfo(0)("ADDB_" & intloop.ToString).ToString, strRitsu, "4")
                    If clsCommon.CheckSetValue(strsumGaku) Then
                        meiSai.Item(2) = CInt(strsumGaku).ToString("\\#,0;\\-#,0")
                        '1369
                        meiSaiSum(2) += CInt(strsumGaku)
                    End If
                    '加算額C
                    strsumGaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drKoujinInfo(0)("ADDC_" & intloop.ToString).ToString, strRitsu, "5")
                    If clsCommon.CheckSetValue(strsumGaku) Then
                        meiSai.Item(3) = CInt(strsumGaku).ToString("\\#,0;\\-#,0")
                        meiSaiSum(3) += CInt(strsumGaku)
                    End If
                End If

            Next
            '100.100.100対応______end

            cells.Add(String.Empty)

            ' Remarks replace the blank placeholder at index 23, the last cell, only when a grant
            ' row with a set BIKOU exists.
            If (drKoujinInfo.Length > 0 AndAlso clsCommon.CheckSetValue(drKoujinInfo(0)("BIKOU"))) Then
                cells(23) = drKoujinInfo(0)("BIKOU").ToString
            End If

            ' Index 10 already holds this list from before the loop; the assignment keeps the
            ' totals at that slot.
            cells(10) = meiSaiSum

            '行データを返す
            rtn = cells

        Catch ex As Exception
            Throw ex
        End Try

        Return rtn
    End Function

    ''' <summary>フォームの各項目の値を取得し、データセットを更新する</summary>
    ''' <remarks>初期表示以降のデータ登録、更新処理で使用する</remarks>
    Private Sub getDispData()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]getDispData：開始", Nothing)

            ' Both tables must already hold at least one row, since only row 0 of each is read and
            ' written. A missing row raises an exception, which is rethrown after the
            ' end-of-method trace log.
            Dim drKoufuInfo As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            Dim drKanendoSikyuInfo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            '交付情報
            drKoufuInfo.Item("APPLY_BUNSYO_NO") = txtCBunSyoNo.Text
            ' The picker's display text, not its Value, is stored as the apply day.
            drKoufuInfo.Item("APPLY_DAY") = dtpApplyDay.Text

            '年度交付額の集計
            Dim isKanendogaku As Boolean = False    '年度額の配分対象があるか
            Dim iDecideSumOfYear As Integer = 0     '年度交付額
            ' Every grant row receives the document number, but only rows with a set DECIDE_SUM
            ' feed the total. For example, rows holding 120000, unset and 59400 give an
            ' APPLY_KINGAKU of 179400.
            For Each drKojinKoufuInfo As DataRow In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                If clsCommon.CheckSetValue(drKojinKoufuInfo("DECIDE_SUM")) Then
                    iDecideSumOfYear = CInt(iDecideSumOfYear + drKojinKoufuInfo("DECIDE_SUM"))
                    isKanendogaku = True
                End If
                drKojinKoufuInfo.Item("APPLY_BUNSYO_NO") = txtCBunSyoNo.Text
            Next
            ' When no row had a DECIDE_SUM, the amount is cleared instead of being stored as 0.
            If isKanendogaku Then
                drKoufuInfo.Item("APPLY_KINGAKU") = iDecideSumOfYear
            Else
                drKoufuInfo.Item("APPLY_KINGAKU") = Nothing
            End If

            ' The student count is the number of ledger base rows, one per certificate.
            drKoufuInfo.Item("TARGET_STUDENT_CNT") = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count

            ' Both prior-year amounts are cleared first, so a blank or unparseable entry leaves
            ' APPLY_KINGAKU empty rather than keeping an old value. DECIDE_KINGAKU is always
            ' cleared here.
            drKanendoSikyuInfo.Item("APPLY_KINGAKU") = Nothing
            drKanendoSikyuInfo.Item("DECIDE_KINGAKU") = Nothing
            If clsCommon.CheckSetValue(txtKanendoSum.Text) Then
                Dim strWork As String
                strWork = txtKanendoSum.Text
                ' Formatting 0 with the display format yields \0, so its first character is the
                ' prefix that the amount format adds. Removing it and the commas turns \1,234,567
                ' into 1234567 for Long.TryParse.
                strWork = Replace(strWork, Mid(CInt(0).ToString("\\#,0;\\-#,0"), 1, 1), String.Empty)
                strWork = Replace(strWork, ",", String.Empty)
                Dim iWork As Long
                If (Long.TryParse(strWork, iWork)) Then
                    drKanendoSikyuInfo.Item("APPLY_KINGAKU") = iWork
                End If
            End If

            '備考情報
            If clsCommon.CheckSetValue(txtBikou.Text) Then
                drKanendoSikyuInfo.Item("BIKOU") = txtBikou.Text
            Else
                drKanendoSikyuInfo.Item("BIKOU") = Nothing
            End If

            ' AcceptChanges marks every row in g_dstData as Unchanged and discards original
            ' values. After this, the edits above no longer appear as pending changes to anything
            ' that checks RowState or GetChanges.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]getDispData：終了", Nothing)
        End Try
    End Sub

    ''' <summary>新生情報テーブルを新規に作成します</summary>
    ''' <returns>新規作成された行</returns>
    Private Function createShinseiInfoTable(ByVal strCerId As String, ByVal iSerialNo As Integer) As DataRow()
        ' A one-element array holding a row built from the T_SHINSEIINFO schema. The row is not
        ' added to the table here, so the caller must add it for it to become part of the DataSet.
        Dim row(0) As DataRow

        Try
            row(0) = g_dstData.Tables("T_SHINSEIINFO").NewRow()

            With row(0)

                .Item("CERTIFICATION_ID") = strCerId                                 '証明書ID
                .Item("SERIAL_NUMBER") = iSerialNo                                   '通し番号
                .Item("DELETE_FLG") = 0                                              '削除フラグ
                ' Unlike getDispData, which stores dtpApplyDay.Text, this stores the picker's
                ' Value.
                .Item("APPLY_DAY") = dtpApplyDay.Value                               '各システムの申請日
                .Item("APPLY_KUBUN") = "09"                                          '申請区分
                .Item("START_YM") = clsCommon.funcStartDay(clsDefine._intShoriNendo)  '支給開始年月
                .Item("STATUS") = "1"                                                '申請状況
                ' The school serial number is stored as text.
                .Item("SCHOOL_SERIAL_NUMBER") = g_iSchoolSerialNo.ToString

            End With

        Catch ex As Exception
            Throw ex
        End Try

        Return row
    End Function

    ''' <summary>個人交付情報テーブルを新規に作成します</summary>
    ''' <remarks>再支給の場合、大臣から来た情報を元に個人交付情報を作成する</remarks>
    Private Sub createKojinInfoTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]createKojinInfoTable：開始", Nothing)

            ' Per-certificate flags record whether any month contributed to the base sum or to
            ' additions A, B or C, so each DECIDE_*_SUM column is written only when at least one
            ' month was copied. The flags and totals are reset at the top of each certificate.
            Dim btos As Boolean
            Dim atoa As Boolean
            Dim atob As Boolean
            Dim atoc As Boolean
            Dim intWkBase As Long
            Dim intWkA As Long
            Dim intWkB As Long
            Dim intWkC As Long
            Dim intWk As Long
            For Each drJksDaityoBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                btos = False
                atoa = False
                atob = False
                atoc = False
                intWkBase = 0
                intWkA = 0
                intWkB = 0
                intWkC = 0
                intWk = 0
                '検索キー
                Dim strCerID As String = drJksDaityoBase("CERTIFICATION_ID").ToString
                '大臣_状態情報レコード抽出
                Dim drJksDaityoState() As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCerID & "'")
                '大臣_計算情報レコード抽出
                Dim drJksDaityoDetail() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerID & "'")
                '大臣_停止情報レコード抽出
                Dim drJksDaityoTeishi() As DataRow = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID='" & strCerID & "'")
                '大臣_加算情報レコード抽出
                Dim drJksDaityoKasan() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCerID & "'")
                '個人交付情報レコード抽出
                Dim drKojinKoufuInfo() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerID & "'")

                ' A grant row is built only for certificates that have no grant row yet and do
                ' have a state row. Existing grant rows are left untouched, so a second call adds
                ' rows only for certificates that still lack one.
                If drKojinKoufuInfo.Length <= 0 AndAlso drJksDaityoState.Length <> 0 Then
                    Dim dr As DataRow

                    '個人交付情報テーブルに新規行を追加する
                    dr = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow

                    With dr
                        .Item("CERTIFICATION_ID") = strCerID                                        '証明書ID
                        .Item("TARGET_YEAR") = clsDefine._intShoriNendo                                     '年度
                        .Item("APPLY_TIMES") = 0                                                    '申請回数
                        .Item("DELETE_FLG") = 0                                                     '削除フラグ
                        .Item("SCHOOL_SYU") = clsDefine._strSchoolShu                                       '学校種別
                        .Item("SCHOOL_ID") = clsDefine._strSchoolCode                                       '学校ID
                        .Item("COURSE") = clsDefine._strSchoolCource                                        '課程

                        '金額情報の転送
                        For i As Integer = 1 To 12
                            '支給対象月のみコピー
                            If clsCommon.CheckSetValue(drJksDaityoState(0)("JUKYU_STATE_" & i.ToString())) Then
                                ' Amounts are copied only for months whose state is the string
                                ' "2"; Equals fails on other values, including a numeric 2.
                                If (drJksDaityoState(0)("JUKYU_STATE_" & i.ToString()).Equals("2")) Then
                                    ' The detail row count is used as a Boolean, so any non-zero
                                    ' count enters the block, and row 0 is read.
                                    If drJksDaityoDetail.Length Then
                                        If clsCommon.CheckSetValue(drJksDaityoDetail(0)("PAY_AMOUNT_" & i.ToString)) Then
                                            .Item("BASE_" & i.ToString) = drJksDaityoDetail(0)("PAY_AMOUNT_" & i.ToString)
                                            ' The base amount is added to the total before the
                                            ' stop flag is checked, so a stopped month still keeps
                                            ' its BASE value and counts toward DECIDE_BASE_SUM.
                                            intWk = CLng(drJksDaityoDetail(0)("PAY_AMOUNT_" & i.ToString))
                                            intWkBase += intWk
                                            btos = True
                                            '停止フラグ
                                            If drJksDaityoTeishi.Length > 0 Then
                                                If (clsCommon.CheckSetValue(drJksDaityoTeishi(0)("TEISHI_FLG_" & i.ToString))) Then
                                                    If (Not drJksDaityoTeishi(0)("TEISHI_FLG_" & i.ToString).Equals(1)) Then
                                                        drJksDaityoTeishi(0)("TEISHI_FLG_" & i.ToString) = 0
                                                    Else
                                                        Continue For
                                                    End If
                                                Else
                                                    drJksDaityoTeishi(0)("TEISHI_FLG_" & i.ToString) = 0
                                                End If
                                            End If

                                            ' Addition codes route the month's ADD_AMOUNT: "3"
                                            ' goes to ADDA, "4" to ADDB and "5" to ADDC, and any
                                            ' other set code adds nothing. For example, month 1
                                            ' with base 9900, code "3" and ADD_AMOUNT 4950, plus
                                            ' month 2 with base 9900 and no code, gives a base sum
                                            ' of 19800 and ADDA_1 and an ADDA sum of 4950. The
                                            ' ADDB and ADDC sums stay unset.
                                            If drJksDaityoKasan.Length <> 0 Then
                                                If clsCommon.CheckSetValue(drJksDaityoKasan(0)("KASAN_KBN_" & i.ToString)) Then
                                                    intWk = CLng(drJksDaityoDetail(0)("ADD_AMOUNT_" & i.ToString))
                                                    If drJksDaityoKasan(0)("KASAN_KBN_" & i.ToString).Equals("3") Then
                                                        .Item("ADDA_" & i.ToString) = intWk
                                                        intWkA += intWk
                                                        atoa = True
                                                    ElseIf drJksDaityoKasan(0)("KASAN_KBN_" & i.ToString).Equals("4") Then
                                                        .Item("ADDB_" & i.ToString) = intWk
                                                        intWkB += intWk
                                                        atob = True
                                                    ElseIf drJksDaityoKasan(0)("KASAN_KBN_" & i.ToString).Equals("5") Then
                                                        .Item("ADDC_" & i.ToString) = intWk
                                                        intWkC += intWk
                                                        atoc = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' Sums are written only when the matching flag was set, so a column with
                        ' no contributing month stays unset rather than becoming 0.
                        If btos Then
                            .Item("DECIDE_BASE_SUM") = intWkBase
                        End If
                        If atoa Then
                            .Item("DECIDE_ADDA_SUM") = intWkA
                        End If
                        If atob Then
                            .Item("DECIDE_ADDB_SUM") = intWkB
                        End If
                        If atoc Then
                            .Item("DECIDE_ADDC_SUM") = intWkC
                        End If

                        '100.100.100対応
                        If drJksDaityoDetail.Length > 0 AndAlso clsCommon.CheckSetValue(drJksDaityoDetail(0)("ALL_TOTAL")) Then
                            If Long.TryParse(CStr(drJksDaityoDetail(0)("ALL_TOTAL")), intWk) Then
                                .Item("DECIDE_SUM") = intWk
                            End If
                        End If

                    End With
                    ' The row is added only after all its columns are set.
                    g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(dr)

                End If
            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]createKojinInfoTable：終了", Nothing)
        End Try

    End Sub

    ''' <summary>個人交付計情報テーブルを新規に作成します</summary>
    Private Sub createKojinGokeiInfoTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]createKojinGokeiInfoTable：開始", Nothing)
            Dim drJksDaityoBase As DataRow
            Dim drJksDaityoDetail() As DataRow
            Dim drKojinKoufuInfo() As DataRow
            Dim dr As DataRow
            Dim strCerID As String
            Dim iCnt As Integer
            ' One totals row is appended per ledger base row, with no check for an existing row,
            ' so each call adds a fresh set.
            For Each drJksDaityoBase In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                '検索キー
                strCerID = CStr(drJksDaityoBase("CERTIFICATION_ID"))

                '大臣_計算情報レコード抽出
                drJksDaityoDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerID & "' ")
                '個人交付情報レコード抽出
                drKojinKoufuInfo = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerID & "' ")

                '個人交付合計情報テーブルに新規行を追加する
                dr = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow

                With dr
                    .Item("CERTIFICATION_ID") = drJksDaityoBase("CERTIFICATION_ID")        '証明書ID
                    ' Year and apply count come from row 0 of the certificate's grant rows, so
                    ' every base certificate needs a T_KOJINKOUFUINFO row first.
                    ' createKojinInfoTable supplies those for certificates with a state row; a
                    ' certificate without any grant row makes this throw.
                    .Item("TARGET_YEAR") = drKojinKoufuInfo(0)("TARGET_YEAR")
                    .Item("APPLY_TIMES") = drKojinKoufuInfo(0)("APPLY_TIMES")
                    .Item("DELETE_FLG") = 0

                    ' SUM_1 to SUM_12 copy TOTAL_AMOUNT_n as is, and DECIDE_SUM copies ALL_TOTAL,
                    ' the same source createKojinInfoTable uses for the grant row's DECIDE_SUM.
                    ' Without a detail row, they all stay unset.
                    If drJksDaityoDetail.Length > 0 Then
                        For iCnt = 1 To 12
                            If clsCommon.CheckSetValue(drJksDaityoDetail(0)("TOTAL_AMOUNT_" & iCnt.ToString)) Then
                                .Item("SUM_" & iCnt.ToString) = drJksDaityoDetail(0)("TOTAL_AMOUNT_" & iCnt.ToString)
                            End If
                        Next

                        If clsCommon.CheckSetValue(drJksDaityoDetail(0)("ALL_TOTAL")) Then
                            .Item("DECIDE_SUM") = drJksDaityoDetail(0)("ALL_TOTAL")
                        End If
                    End If

                End With
                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(dr)
            Next

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD020001][変更交付申請 ]createKojinGokeiInfoTable：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' データの検索、表示を行う
    ''' </summary>
    ''' <param name="dstData">データセット</param>
    ''' <param name="iDispMode">表示モード(0：エラーデータ、1:通常データ)</param>
    ''' <remarks></remarks>
    Private Function dataSearch(ByRef dstData As DataSet, Optional ByVal iDispMode As Integer = 1) As Integer

        Try
            Dim intRet As Integer = 0
            ' The session is opened on the path in g_strSchoolFile and handed to the overload that
            ' takes the open clsDBCommon and performs the search; this wrapper only manages the
            ' session.
            Using db As New clsDBCommon
                Try
                    db.Open(g_strSchoolFile)

                    intRet = dataSearch(db, dstData, iDispMode)

                Catch ex As Exception
                    ' On failure the session is rolled back before the exception is rethrown.
                    ' Close in Finally runs on both paths, and Using then disposes the object.
                    db.Rollback()
                    Throw ex

                Finally
                    db.Close()
                End Try
            End Using

            ' Returns whatever the overload returned.
            Return intRet
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
