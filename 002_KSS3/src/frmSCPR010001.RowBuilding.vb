' Builds the data behind this form: one display line per certificate, new benefit rows, new
' benefit-total rows and the report summary rows. All of it lives in the shared DataSet g_dstData,
' and each table is matched by CERTIFICATION_ID. getRowData reads one certificate's base, state,
' addition and benefit rows into a positional ArrayList, formatting amounts and totalling four
' amount columns over twelve months. CreateKojinInfoTable builds benefit rows from the month
' detail, stop and addition rows for certificates that lack one. CreateKojinGokeiInfoTable then
' adds one totals row per certificate, taking year and times from those benefit rows. getDispData
' writes DECIDE_SUM totals and text-box input into the report rows and accepts all changes, and
' DataSearch runs the search on a connection it opens, rolls back on error and closes.
Option Explicit On

Partial Public Class frmSCPR010001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These category names are the keys passed to clsCommon.ConvCodeMaster to turn stored course,
    ''' status and credit-flag codes into display text in getRowData.
    ''' </summary>
    Private Const C_CATEGORY_COURSE As String = "課程"
    Private Const C_CATEGORY_STATUS As String = "ステータス"
    Private Const C_CATEGORY_CREDIT_FLAG As String = "単位制フラグ"

#Region "Variable"

#End Region

#Region "PRIVATE"

    ''' <summary>
    ''' Description:データの格納
    ''' </summary>
    ''' <param name="dstData"></param>
    ''' <param name="dcount"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <update>2012/03/08</update>
    Private Function getRowData(ByRef dstData As DataSet, ByVal dcount As Integer) As ArrayList

        ' The index order of this list is the contract with whoever reads it: 0 ID, 1 status, 2
        ' credit flag, 3 name, 4 course, 5 fee list, 6 remaining period, 7 remaining credits, 8
        ' column headers, 9 to 20 the twelve month lists, 21 the four totals, 22 decided amount,
        ' 23 paid amount, 24 balance, 25 remark. Adding or removing an Add shifts every later
        ' index, including the fixed arylist(25) near the end.
        Dim arylist As New ArrayList
        ' Running totals for the base, 1.5x, 2.0x and 2.5x columns. They are seeded with four
        ' zeros after the header list, so the month loop can add into indexes 0 to 3, and a
        ' certificate with no benefit data still yields four zeros.
        Dim tkojin As New List(Of Integer)
        ' Integer target for Long.TryParse on DECIDE_SUM; the parsed value passes through this
        ' Integer before it is stored in the Long decided amount.
        Dim tki As Integer

        'No.45対応 add start
        ''↓2012/03/08
        Dim strCerID As String                  ' 証明書ID
        Dim arrBaseRow() As DataRow             ' 債務残高基本情報(サーチ結果)
        Dim arrZanDaichoStateRow() As DataRow   ' 債務残高状態詳細(サーチ結果)
        Dim arrZanDaichoKasanRow() As DataRow   ' 債務残高加算情報(サーチ結果)
        Dim arrKojinKifuRow() As DataRow        ' 個人給付情報(サーチ結果)
        Dim arrKifuDecide() As DataRow          ' 個人給付情報(決定テーブル)
        ' Built from clsDefine._intShoriNendo; for example 2012 gives "2012/04/01", and that date
        ' is the reference for both the remaining-period and the remaining-credit calculation.
        Dim dtmTmp As DateTime                  ' 現在年度の4月1日
        Dim strTmp As String                    ' 読込情報を一時的に格納
        Dim iZankikan As Integer                ' 残期間
        Dim iZanTanni As Integer                ' 残単位
        ''↑2012/03/08
        'No.45対応 add end
        Try
            'No.45対応 add start
            ''↓2012/03/08

            ' データを取得
            strCerID = dstData.Tables("T_JKSDAITYO_BASE").Rows(dcount).Item("CERTIFICATION_ID").ToString ' 証明書データ
            ' The ID was read from row dcount of this same table, so this lookup finds that row,
            ' and every arrBaseRow(0) below relies on it. Each lookup here uses only its first
            ' match, so further rows sharing an ID are ignored.
            arrBaseRow = dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCerID & "'") ' 基本情報ロー
            arrZanDaichoStateRow = dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCerID & "'") ' 状態情報ロー
            arrZanDaichoKasanRow = dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCerID & "'") ' 加算情報ロー
            arrKojinKifuRow = dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerID & "'")       ' 個人給付情報ロー
            ' Unlike the other lookups, this one reads the global g_dstDecide instead of dstData.
            ' Its DECIDE_SUM becomes the paid amount at index 23, while the same column taken from
            ' dstData is the decided amount at index 22.
            arrKifuDecide = g_dstDecide.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerID & "'")     ' 個人給付情報ロー(決定テーブル)
            ''↑2012/03/18

            '(1)証明書ID
            arylist.Add(strCerID)

            '(2)ステータス
            If clsCommon.CheckSetValue(arrBaseRow(0).Item("CERTIFICATE_STATUS").ToString) Then
                ' A blank status skips the code conversion and stores an empty string, so index 1
                ' is always a String.
                arylist.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, arrBaseRow(0).Item("CERTIFICATE_STATUS").ToString))
            Else
                arylist.Add(String.Empty)
            End If

            '(3)単位制フラグ
            If arrBaseRow(0).Item("CREDIT_FLAG").Equals("1") Then
                ' Only a raw value equal to the string "1" is converted. Any other value,
                ' including DBNull or a numerically stored 1, leaves index 2 empty.
                arylist.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, arrBaseRow(0).Item("CREDIT_FLAG").ToString))
            Else
                arylist.Add(String.Empty)
            End If

            '氏名
            'No.49 modify begin
            If clsCommon.CheckSetValue(arrBaseRow(0).Item("NAME")) Then
                arylist.Add(arrBaseRow(0).Item("NAME").ToString)
            Else
                arylist.Add(String.Empty)
            End If
            'No.49 modify end

            '(5)コース
            arylist.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, arrBaseRow(0).Item("COURSE").ToString))

            'No.33対応 add start
            '項目追加

            Dim lstFees As New List(Of String)
            ' add 2012/09/19
            lstFees.Add(String.Empty)        ' 項目名
            ' Four slots are reserved up front. Only slots 0 to 2 are filled below, from FEES,
            ' REDUCE_AMOUNT and PLAN_PAY_AMOUNT, and slot 3 stays an empty string.
            lstFees.Add(String.Empty)        ' 月額
            lstFees.Add(String.Empty)        ' 納期
            lstFees.Add(String.Empty)        ' 納額

            ' The list is added before it is filled. The ArrayList holds the same List object, so
            ' the assignments below still show up at index 5.
            arylist.Add(lstFees)

            '(6)学校徴収金

            'No.70 start DBNull処理追加
            If clsCommon.CheckSetValue(arrBaseRow(0).Item("FEES")) Then
                ' The format writes a leading backslash (shown as a yen sign in Japanese fonts)
                ' and thousands separators: 12345 becomes "\12,345" and -500 becomes "\-500". CInt
                ' rounds a fractional value and throws outside Integer range.
                lstFees(0) = CInt(arrBaseRow(0).Item("FEES")).ToString("\\#,0;\\-#,0")
            End If

            If clsCommon.CheckSetValue(arrBaseRow(0).Item("REDUCE_AMOUNT")) Then
                lstFees(1) = CInt(arrBaseRow(0).Item("REDUCE_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If

            If clsCommon.CheckSetValue(arrBaseRow(0).Item("PLAN_PAY_AMOUNT")) Then
                lstFees(2) = CInt(arrBaseRow(0).Item("PLAN_PAY_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If
            'No.70 end


            'No.33対応 add end

            'No.45対応 add start
            ''↓2012/03/08
            '(7)残期間
            ' 現在年度の4月1日を取得
            dtmTmp = DateTime.Parse(clsDefine._intShoriNendo & "/04/01")

            ' 残期間を算出
            iZankikan = 0
            ' Both values start at 0; iZanTanni is computed only for credit-system certificates.
            iZanTanni = 0

            ' The remaining period is taken from the global g_dstData base table and the stop
            ' table in g_dstTeishiInfo, not from the dstData passed in.
            iZankikan = clsCalcCommon.funcGetZankikan(strCerID, dtmTmp, g_dstData.Tables("T_JKSDAITYO_BASE"), g_dstTeishiInfo.Tables("T_JKSDAITYO_TEISHI"))
            arylist.Add(iZankikan.ToString) ' 残期間をセット

            '(8)残単位
            If arrBaseRow(0).Item("CREDIT_FLAG") = "1" Then ' 単位制の場合
                ' 残単位を算出
                iZanTanni = clsCalcCommon.funcGetZanTanni(strCerID, dtmTmp, g_dstData.Tables("T_JKSDAITYO_BASE"), g_dstData.Tables("T_GROUP_INFO"))
                ' 残単位をセット
                arylist.Add(iZanTanni.ToString)
            Else
                ' Non-credit certificates still get an entry, so index 7 exists and the later
                ' indexes do not shift.
                arylist.Add("")
            End If
            ''↑2012/03/08

            Dim KasanHeader As New List(Of String)
            ' The header order matches the kojinInfo slots and the tkojin totals: base, then the
            ' 1.5x, 2.0x and 2.5x additions.
            KasanHeader.Add("基準額")
            KasanHeader.Add("1.5倍加算")
            KasanHeader.Add("2.0倍加算")
            KasanHeader.Add("2.5倍加算")

            arylist.Add(KasanHeader)
            tkojin.Add(0)
            tkojin.Add(0)
            tkojin.Add(0)
            tkojin.Add(0)
            'No.45対応 add end


            'No.45対応 add start
            '↓2012/03/08
            '個人情報List
            For intTargetNendo As Integer = 1 To 12
                ' A four-slot list is added for each month 1 to 12 whether or not benefit data
                ' exists, so indexes 9 to 20 are always present. Months without data keep empty
                ' strings.
                Dim kojinInfo As New List(Of String)
                kojinInfo.Add(String.Empty)
                kojinInfo.Add(String.Empty)
                kojinInfo.Add(String.Empty)
                kojinInfo.Add(String.Empty)

                arylist.Add(kojinInfo)

                ' This branch also needs a matching T_JKSDAITYO_STATE row, because
                ' arrZanDaichoStateRow(0) is read without a length check.
                If arrKojinKifuRow.Length > 0 Then

                    ' Column names are built from the month number; month 4, for example, reads
                    ' JUKYU_STATE_4, KASAN_KBN_4, BASE_4, ADDA_4, ADDB_4 and ADDC_4.
                    Dim wJkyStatus As String = arrZanDaichoStateRow(0)("JUKYU_STATE_" & intTargetNendo.ToString)
                    ' Stays empty when there is no addition row, which is also the value passed
                    ' for the base amount.
                    Dim wKasanSyubetu As String = ""

                    ' 加算区分の取得
                    If arrZanDaichoKasanRow.Length > 0 Then
                        wKasanSyubetu = arrZanDaichoKasanRow(0)("KASAN_KBN_" & intTargetNendo).ToString
                    End If

                    Dim tmpAmount As String = ""

                    ' 月額基準額
                    tmpAmount = clsCommon.ConvNullToZeroByJukyuStatus( _
                                               wJkyStatus _
                                               , arrKojinKifuRow(0)("BASE_" & intTargetNendo.ToString).ToString _
                                               , "" _
                                               , "" _
                                               )
                    ' The converted text is formatted and added to the total only when
                    ' CheckSetValue accepts it; otherwise the slot stays empty and the total is
                    ' unchanged. CInt throws if the text is not numeric.
                    If clsCommon.CheckSetValue(tmpAmount) Then
                        kojinInfo(0) = CInt(tmpAmount).ToString("\\#,0;\\-#,0")
                        ' 合計値に足す
                        tkojin(0) += CInt(tmpAmount)
                    End If

                    ' 月額1.5倍加算
                    tmpAmount = clsCommon.ConvNullToZeroByJukyuStatus( _
                                               wJkyStatus _
                                               , arrKojinKifuRow(0)("ADDA_" & intTargetNendo.ToString).ToString _
                                               , wKasanSyubetu _
                                               , "3" _
                                               )
                    ' The codes "3", "4" and "5" passed with ADDA, ADDB and ADDC follow the same
                    ' mapping CreateKojinInfoTable uses when it fills those columns from
                    ' KASAN_KBN.
                    If clsCommon.CheckSetValue(tmpAmount) Then
                        kojinInfo(1) = CInt(tmpAmount).ToString("\\#,0;\\-#,0")
                        ' 合計値に足す
                        tkojin(1) += CInt(tmpAmount)
                    End If
                    ' 月額2倍加算
                    tmpAmount = clsCommon.ConvNullToZeroByJukyuStatus( _
                                               wJkyStatus _
                                               , arrKojinKifuRow(0)("ADDB_" & intTargetNendo.ToString).ToString _
                                               , wKasanSyubetu _
                                               , "4" _
                                               )
                    If clsCommon.CheckSetValue(tmpAmount) Then
                        kojinInfo(2) = CInt(tmpAmount).ToString("\\#,0;\\-#,0")
                        ' 合計値に足す
                        tkojin(2) += CInt(tmpAmount)
                    End If
                    ' 月額2.5倍加算
                    tmpAmount = clsCommon.ConvNullToZeroByJukyuStatus( _
                                               wJkyStatus _
                                               , arrKojinKifuRow(0)("ADDC_" & intTargetNendo.ToString).ToString _
                                               , wKasanSyubetu _
                                               , "5" _
                                               )
                    If clsCommon.CheckSetValue(tmpAmount) Then
                        kojinInfo(3) = CInt(tmpAmount).ToString("\\#,0;\\-#,0")
                        ' 合計値に足す
                        tkojin(3) += CInt(tmpAmount)
                    End If


                End If
            Next

            ' Index 21 holds raw integers, not formatted text. For example, base amounts of 9900
            ' in two months give tkojin(0) = 19800, while the addition totals stay 0 if no
            ' addition code was set.
            arylist.Add(tkojin)

            '(9)給付額
            ' データ有り
            Dim lngKihuAmountDecide As Long = 0
            ' The decided amount at index 22 is a Long, not a formatted string. It stays 0 when
            ' there is no benefit row, when DECIDE_SUM is blank or when the text does not parse.
            If arrKojinKifuRow.Length > 0 AndAlso clsCommon.CheckSetValue(arrKojinKifuRow(0).Item("DECIDE_SUM")) Then ' 数値の場合
                strTmp = arrKojinKifuRow(0).Item("DECIDE_SUM")
                If Long.TryParse(strTmp, tki) = True Then ' Long型に変換可能の場合
                    'No.72 add start （必須、フォーマットチェック追加）
                    lngKihuAmountDecide = tki
                    'No.72 add end
                End If
            End If
            arylist.Add(lngKihuAmountDecide) ' 給付金額（額交付履歴）


            '(10)当年度支給済額
            Dim lngKihuAmountSiskyu As Integer = 0

            ' 値がセットされている場合
            If arrKifuDecide.Length > 0 AndAlso clsCommon.CheckSetValue(arrKifuDecide(0).Item("DECIDE_SUM")) Then

                '個人給付金額を合計
                lngKihuAmountSiskyu = CInt(arrKifuDecide(0).Item("DECIDE_SUM"))

            End If
            ' The paid amount is stored as an Integer, despite its prefix, and CInt throws if its
            ' DECIDE_SUM is not numeric. The balance at index 24 is their difference as a Long:
            ' decided 120000 and paid 45000 give 75000, and with no data all three are 0.
            arylist.Add(lngKihuAmountSiskyu)

            '(11)残額
            arylist.Add(CLng(lngKihuAmountDecide - lngKihuAmountSiskyu))

            ''↓2012/03/08

            '(12)支払い内訳
            Dim strs1 As String = String.Empty

            ' Index 25 starts as an empty string and is overwritten below when the benefit row
            ' carries a remark.
            arylist.Add(strs1)

            '個人給付情報個別の金額設定処理
            If arrKojinKifuRow.Length > 0 Then

                '(13)備考
                If clsCommon.CheckSetValue(arrKojinKifuRow(0).Item("BIKOU")) Then
                    ' Index 25 comes after 9 leading items, 12 month lists, the totals list and
                    ' three amounts, so it is the slot holding strs1. The remark replaces that
                    ' string rather than adding an element, so the list has 26 items either way.
                    arylist(25) = arrKojinKifuRow(0).Item("BIKOU").ToString
                End If
            End If


            '※2012/03/08
            'No.45対応 add end

            Return arylist

        Catch ex As Exception
            ' Any failure goes back to the caller; no partly built list is returned.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' 各画面からデータを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDispData()

        ' Copies computed totals and screen input into the single report rows of g_dstData and
        ' then commits the whole DataSet. It reads Rows(0) of T_JISSEIKIINFO and
        ' T_KANENDO_SIKYU_INFO, so both tables need at least one row beforehand.
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]getDispData：開始", Nothing)

            Dim rowJissekiInfo As DataRow = g_dstData.Tables("T_JISSEIKIINFO").Rows(0)
            Dim rowKanendoSikyuInfo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)
            ' Records whether any DECIDE_SUM was set, so that "no data" is stored as empty rather
            ' than as 0.
            Dim bExistsKihuAmount As Boolean = False
            Dim ikihuAmount As Integer = 0

            'No.6対応(給付済額は交付履歴の額交付の値を参照するように変更) mod start 20120216
            For Each rowKojinKifuInfo As DataRow In g_dstData.Tables("T_KOJINKOUFUINFO").Rows
                If clsCommon.CheckSetValue(rowKojinKifuInfo.Item("DECIDE_SUM")) = True Then
                    ' For example, DECIDE_SUM values of 30000, blank and 45000 give 75000 with the
                    ' flag set, while all-blank values leave JISSEIKI_AMOUNT cleared. Benefit rows
                    ' added by CreateKojinInfoTable are counted only if it ran before this. CInt
                    ' throws if the running sum leaves Integer range.
                    ikihuAmount = CInt(ikihuAmount + rowKojinKifuInfo.Item("DECIDE_SUM"))

                    'データがなかった場合はTrueとはならない
                    bExistsKihuAmount = True
                End If
            Next
            'No.6対応(給付済額は交付履歴の額交付の値を参照するように変更) mod end 20120216

            'データがなかった場合、NULLをセットする
            If bExistsKihuAmount = True Then
                rowJissekiInfo.Item("JISSEIKI_AMOUNT") = ikihuAmount
            Else
                rowJissekiInfo.Item("JISSEIKI_AMOUNT") = Nothing
            End If


            ' The student count is the number of base rows, whether or not they have any benefit
            ' amount.
            rowJissekiInfo.Item("STUDENT_CNT") = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count

            Dim strTemp As String
            Dim lngKingaku As Long
            ' Both amounts are cleared first. APPLY_KINGAKU is set again only from a text-box
            ' value that parses, and DECIDE_KINGAKU stays cleared.
            rowKanendoSikyuInfo.Item("APPLY_KINGAKU") = Nothing
            rowKanendoSikyuInfo.Item("DECIDE_KINGAKU") = Nothing
            'No.76 金額の先頭に\（￥）が入っている場合の数字変換処理
            If clsCommon.CheckSetValue(Me.txtKanendoSum.Text) Then
                ' The currency mark is found by formatting 0 with the display pattern and taking
                ' its first character, so it is exactly the sign the display adds. For example,
                ' "\12,345" loses the mark and the comma and becomes "12345".
                strTemp = Replace(Replace(Me.txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)

                ' A value that still fails to parse, such as one containing letters, leaves
                ' APPLY_KINGAKU cleared without raising an error; "\-500" becomes -500.
                If Long.TryParse(strTemp, lngKingaku) = True Then
                    rowKanendoSikyuInfo.Item("APPLY_KINGAKU") = lngKingaku
                End If
            End If
            If clsCommon.CheckSetValue(Me.txtBikou.Text) Then
                rowKanendoSikyuInfo.Item("BIKOU") = Me.txtBikou.Text
            Else
                rowKanendoSikyuInfo.Item("BIKOU") = Nothing
            End If

            ' Commits every pending change in g_dstData, including rows added by the Create
            ' methods if they ran earlier. Afterwards every row reports Unchanged and its current
            ' values replace the original ones.
            g_dstData.AcceptChanges()

        Catch ex As Exception
            Throw ex
        Finally
            ' Placed in Finally, so the end entry is logged even when the method fails.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]getDispData：終了", Nothing)
        End Try

    End Sub

    ' No.48
    ''' <summary>
    ''' テーブル[T_SHINSEIINFO]用ロー生成処理
    ''' </summary>
    ''' <param name="strCerId">証明書ID</param>
    ''' <param name="iSerialNo">通番</param>
    ''' <returns>[T_SHINSEIINFO]用ローを格納した列を返す</returns>
    ''' <remarks></remarks>
    ''' <create>2012/03/17</create>
    ''' <update>2012/04/05</update>
    Private Function CreateShinseiInfoTable(ByVal strCerId As String, ByVal iSerialNo As Integer) As DataRow()
        ' Returns a one-element array holding a new row with the T_SHINSEIINFO schema. NewRow does
        ' not add it to the table, so it appears there only if the caller adds it.
        Dim wRows(0) As DataRow ' 戻り値作成用

        Try
            ' 戻り値の列にローを生成
            wRows(0) = g_dstData.Tables("T_SHINSEIINFO").NewRow
            ' The delete flag, APPLY_KUBUN and STATUS are fixed literals. The application date
            ' comes from dtpReportDay, and the start month from the processing year through
            ' clsCommon.funcStartDay.
            With wRows(0)
                '(1)証明書ID
                .Item("CERTIFICATION_ID") = strCerId
                '(2)通番
                .Item("SERIAL_NUMBER") = iSerialNo
                '(3)削除フラグ
                .Item("DELETE_FLG") = 0
                '(4)申請日
                .Item("APPLY_DAY") = Me.dtpReportDay.Value
                '(5)申請区分
                .Item("APPLY_KUBUN") = "10"
                '(6)利用開始年月
                .Item("START_YM") = clsCommon.funcStartDay(clsDefine._intShoriNendo)

                '(7)ステータス
                .Item("STATUS") = "1"
                '(8)学校順序
                .Item("SCHOOL_SERIAL_NUMBER") = g_iSchoolSerialNo.ToString

            End With

            Return wRows
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    'No.44 - No.50
    ''' <summary>
    ''' [T_KOJINKOUFUINFO]テーブルを作成する
    ''' </summary>
    ''' <remarks></remarks>
    ''' <create></create>
    ''' <update>2012/10/22 番号法対応</update>
    Private Sub CreateKojinInfoTable()

        ' For every base row that has state data but no benefit row yet, builds a T_KOJINKOUFUINFO
        ' row from the month detail, stop and addition rows. Certificates that already have a
        ' benefit row, or have no state row, are left alone. A second call adds nothing for IDs
        ' already filled, because Select then finds the rows added here.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]CreateKojinInfoTable：開始", Nothing)


            For Each wZandaichoRow As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows
                ' Each flag records that at least one month fed its sum, so the matching sum
                ' column is written only then and otherwise stays empty rather than 0.
                Dim bExistsBaseSum As Boolean = False
                Dim bExistsKasan1Sum As Boolean = False
                Dim bExistsKasan2Sum As Boolean = False
                Dim bExistsKasan3Sum As Boolean = False
                Dim lngBaseSum As Long = 0
                Dim lngKasan1Sum As Long = 0
                Dim lngKasan2Sum As Long = 0
                Dim lngKasan3Sum As Long = 0
                ' Scratch value reused for the month amount, then the addition amount, and finally
                ' the parsed ALL_TOTAL.
                Dim lngGetAmount As Long = 0

                'No.50-1対応 add start
                ' 証明書IDを取得
                Dim strCerId As String = wZandaichoRow.Item("CERTIFICATION_ID").ToString

                ' Only the first row of each lookup is used.
                Dim arrZandaichoStateRows As DataRow() = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCerId & "'")
                Dim arrZandaicoDetailRows As DataRow() = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerId & "'")
                Dim arrZandaicoTeishiRows As DataRow() = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID='" & strCerId & "'")
                Dim arrZandaichoKasanRows As DataRow() = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCerId & "'")
                Dim arrKifuinfoRows As DataRow() = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "'")

                '個人給付情報がなく、状態データが存在する場合
                If arrKifuinfoRows.Length <= 0 AndAlso _
                arrZandaichoStateRows.Length <> 0 Then

                    ' 新規行を作成
                    Dim wKifuRow As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow

                    wKifuRow.Item("CERTIFICATION_ID") = strCerId
                    ' New rows take the processing year, application count 0, delete flag 0, and
                    ' the school type, code and course held in clsDefine.
                    wKifuRow.Item("TARGET_YEAR") = clsDefine._intShoriNendo
                    wKifuRow.Item("APPLY_TIMES") = 0
                    wKifuRow.Item("DELETE_FLG") = 0
                    wKifuRow.Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                    wKifuRow.Item("SCHOOL_ID") = clsDefine._strSchoolCode
                    wKifuRow.Item("COURSE") = clsDefine._strSchoolCource

                    ' For example, JUKYU_STATE_4 = "2" and PAY_AMOUNT_4 = 9900, with KASAN_KBN_4 =
                    ' "3" and ADD_AMOUNT_4 = 4950, give BASE_4 = 9900 and ADDA_4 = 4950. A month
                    ' whose state is anything other than "2" contributes nothing.
                    For intTargetNendo As Integer = 1 To 12

                        '受給状態がセットされていれば
                        If clsCommon.CheckSetValue(arrZandaichoStateRows(0).Item("JUKYU_STATE_" & intTargetNendo.ToString)) Then

                            ' Equals compares the raw value with the string "2", so a state held
                            ' in any other type does not match.
                            If arrZandaichoStateRows(0).Item("JUKYU_STATE_" & intTargetNendo.ToString).Equals("2") Then
                                'No.50-1対応 add end

                                ' 代理受給者の月データの内容が存在する場合
                                If arrZandaicoDetailRows.Length <> 0 Then

                                    ' 受給額がある場合
                                    If clsCommon.CheckSetValue(arrZandaicoDetailRows(0).Item("PAY_AMOUNT_" & intTargetNendo.ToString)) Then
                                        ' The base amount is stored and summed before the stop
                                        ' check, so a stopped month keeps its base amount. CLng
                                        ' throws if PAY_AMOUNT is not numeric.
                                        wKifuRow.Item("BASE_" & intTargetNendo.ToString) = arrZandaicoDetailRows(0).Item("PAY_AMOUNT_" & intTargetNendo.ToString)
                                        '金額を取得
                                        lngGetAmount = CLng(arrZandaicoDetailRows(0).Item("PAY_AMOUNT_" & intTargetNendo.ToString))
                                        '基準額の合計にプラス
                                        lngBaseSum = lngBaseSum + lngGetAmount
                                        '基準額がセットされている場合はTrue
                                        bExistsBaseSum = True


                                        '(3)停止フラグの設定
                                        '代理受給者停止の取得
                                        If arrZandaicoTeishiRows.Length > 0 Then
                                            ' 停止データがNothingの場合、0をセット
                                            If Not clsCommon.CheckSetValue(arrZandaicoTeishiRows(0).Item("TEISHI_FLG_" & intTargetNendo.ToString)) Then
                                                ' Blank stop flags are written back as 0 into the
                                                ' T_JKSDAITYO_TEISHI row itself, so this method
                                                ' changes that table too. A flag equal to Integer 1
                                                ' skips only this month's addition step through
                                                ' Continue For, and any other set value is rewritten
                                                ' to 0.
                                                arrZandaicoTeishiRows(0).Item("TEISHI_FLG_" & intTargetNendo.ToString) = 0
                                            Else
                                                ' 停止がセットされている場合、次の月へ
                                                If arrZandaicoTeishiRows(0).Item("TEISHI_FLG_" & intTargetNendo.ToString).Equals(1) Then
                                                    'No.50-1 mod start
                                                    Continue For
                                                    'No.50-1 mod end
                                                Else
                                                    ' 停止レコードに値があって、停止していない場合、0をセット
                                                    arrZandaicoTeishiRows(0).Item("TEISHI_FLG_" & intTargetNendo.ToString) = 0
                                                End If
                                            End If
                                        End If

                                        ''加算データが存在する場合
                                        If arrZandaichoKasanRows.Length <> 0 Then

                                            ' 加算区分がある場合
                                            If clsCommon.CheckSetValue(arrZandaichoKasanRows(0).Item("KASAN_KBN_" & intTargetNendo.ToString)) Then
                                                '加算額情報を取得
                                                lngGetAmount = CLng(arrZandaicoDetailRows(0).Item("ADD_AMOUNT_" & intTargetNendo.ToString))

                                                'No.49 add start 第1加算額が指定されている場合
                                                If arrZandaichoKasanRows(0).Item("KASAN_KBN_" & intTargetNendo.ToString).Equals("3") Then
                                                    ' Addition codes "3", "4" and "5" send the month's
                                                    ' ADD_AMOUNT to ADDA, ADDB or ADDC and to the
                                                    ' matching sum. Any other code reads the amount but
                                                    ' stores nothing. The CLng above throws if
                                                    ' ADD_AMOUNT is blank while a code is set.
                                                    wKifuRow.Item("ADDA_" & intTargetNendo.ToString) = lngGetAmount
                                                    lngKasan1Sum = lngKasan1Sum + lngGetAmount
                                                    bExistsKasan1Sum = True

                                                    'No.49 add start 第2加算額が指定されている場合
                                                ElseIf arrZandaichoKasanRows(0).Item("KASAN_KBN_" & intTargetNendo.ToString).Equals("4") Then
                                                    wKifuRow.Item("ADDB_" & intTargetNendo.ToString) = lngGetAmount
                                                    lngKasan2Sum = lngKasan2Sum + lngGetAmount
                                                    bExistsKasan2Sum = True

                                                    'No.49 add start 第3加算額が指定されている場合
                                                ElseIf arrZandaichoKasanRows(0).Item("KASAN_KBN_" & intTargetNendo.ToString).Equals("5") Then
                                                    wKifuRow.Item("ADDC_" & intTargetNendo.ToString) = lngGetAmount
                                                    lngKasan3Sum = lngKasan3Sum + lngGetAmount
                                                    bExistsKasan3Sum = True
                                                End If

                                            End If
                                        End If
                                    End If
                                End If

                                'No.50-1対応 add start
                            End If
                            'No.50-1対応 add start
                        End If
                    Next
                    'No.50-1対応 add end

                    ' 基準額の合計値がセットされている場合
                    If bExistsBaseSum = True Then
                        ' Sums are written only for columns that received at least one month. For
                        ' example, 9900 in months 4 and 5 gives DECIDE_BASE_SUM = 19800, while
                        ' DECIDE_ADDB_SUM stays empty.
                        wKifuRow.Item("DECIDE_BASE_SUM") = lngBaseSum
                    End If

                    ' 加算額1の合計値がセットされている場合
                    If bExistsKasan1Sum = True Then
                        wKifuRow.Item("DECIDE_ADDA_SUM") = lngKasan1Sum
                    End If

                    ' 加算額2の合計値がセットされている場合
                    If bExistsKasan2Sum = True Then
                        wKifuRow.Item("DECIDE_ADDB_SUM") = lngKasan2Sum
                    End If

                    ' 加算額3の合計値がセットされている場合
                    If bExistsKasan3Sum = True Then
                        wKifuRow.Item("DECIDE_ADDC_SUM") = lngKasan3Sum
                    End If


                    ' 代理受給者月データがある場合
                    If arrZandaicoDetailRows.Length > 0 AndAlso _
                    clsCommon.CheckSetValue(arrZandaicoDetailRows(0).Item("ALL_TOTAL")) Then
                        ' 型変換テスト
                        If Long.TryParse(arrZandaicoDetailRows(0).Item("ALL_TOTAL"), lngGetAmount) = True Then
                            '決定合計値として保存
                            wKifuRow.Item("DECIDE_SUM") = lngGetAmount

                        End If
                    End If

                    ' DECIDE_SUM comes from the detail row's ALL_TOTAL, independent of the month
                    ' loop, and is set only when that value parses as a Long. The row is added to
                    ' T_KOJINKOUFUINFO, where getDispData and CreateKojinGokeiInfoTable can find
                    ' it.
                    g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(wKifuRow)
                End If

            Next

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]CreateKojinInfoTable：終了", Nothing)
        End Try


    End Sub


    ''' <summary>
    ''' [T_KOJINKOUFUGOKEIINFO]テーブルを作成する
    ''' </summary>
    ''' <remarks>
    ''' 受給者月データより、データを複製する
    ''' </remarks>
    ''' <create>2011/10/18</create>
    ''' <update>2011/12/05</update>
    ''' <update>2012/10/25 変数名変更</update>
    Private Sub CreateKojinGokeiInfoTable()

        ' Adds one T_KOJINKOUFUGOKEIINFO row for every base row without checking for an existing
        ' one, so a second call adds a second set of rows.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]CreateKojinGokeiInfoTable：開始", Nothing)


            For Each wZandaichoRow As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                ' CStr throws on a DBNull ID, unlike the ToString used in the other methods, so
                ' every base row needs a CERTIFICATION_ID here.
                Dim strCerId As String = CStr(wZandaichoRow.Item("CERTIFICATION_ID"))

                ' 証明書IDに一致する月別支給額を取得
                Dim arrZandaichoDetailRows As DataRow() = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerId & "' ")
                Dim arrKifuinfoRows As DataRow() = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerId & "' ")
                '新規行を作成
                Dim wGokeiRow As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow
                'データ格納
                With wGokeiRow
                    .Item("CERTIFICATION_ID") = wZandaichoRow.Item("CERTIFICATION_ID")
                    ' Takes year and times from the benefit row. CreateKojinInfoTable creates one only
                    ' for IDs with state data, so it must run first; an ID with neither gets the
                    ' same defaults that CreateKojinInfoTable uses for a new row.
                    If arrKifuinfoRows.Length > 0 Then
                        .Item("TARGET_YEAR") = arrKifuinfoRows(0).Item("TARGET_YEAR")
                        .Item("APPLY_TIMES") = arrKifuinfoRows(0).Item("APPLY_TIMES")
                    Else
                        .Item("TARGET_YEAR") = clsDefine._intShoriNendo
                        .Item("APPLY_TIMES") = 0
                    End If
                    .Item("DELETE_FLG") = 0
                    ' 月別支給額
                    If arrZandaichoDetailRows.Length > 0 Then
                        ' Monthly totals and ALL_TOTAL are copied as raw values without parsing,
                        ' and blank months leave SUM_n empty. Without a detail row, only the key,
                        ' year, times and delete flag are set.
                        For intTargetNendo As Integer = 1 To 12

                            If clsCommon.CheckSetValue(arrZandaichoDetailRows(0).Item("TOTAL_AMOUNT_" & intTargetNendo.ToString)) Then
                                .Item("SUM_" & intTargetNendo.ToString) = arrZandaichoDetailRows(0).Item("TOTAL_AMOUNT_" & intTargetNendo.ToString)
                            End If
                        Next

                        If clsCommon.CheckSetValue(arrZandaichoDetailRows(0).Item("ALL_TOTAL")) Then
                            .Item("DECIDE_SUM") = arrZandaichoDetailRows(0).Item("ALL_TOTAL")
                        End If
                    End If
                End With
                ' 新規行を追加
                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(wGokeiRow)
            Next

        Catch ex As Exception
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCPR010001][実績報告 ]CreateKojinGokeiInfoTable：終了", Nothing)
        End Try


    End Sub

#Region "データベース"

    ''' <summary>
    ''' DB接続
    ''' </summary>
    ''' <param name="dstData">データセット</param>
    ''' <param name="iDispMode">表示モード</param>
    ''' <remarks>DB接続処理</remarks>
    ''' <create></create>
    ''' <update>2012/04/18</update>
    Private Function DataSearch(ByRef dstData As DataSet, Optional ByVal iDispMode As Integer = 1) As Integer

        ' Opens the school database named by g_strSchoolFile, hands the search to the DataSearch
        ' overload that takes the open connection, and returns that overload's result. On failure
        ' it rolls back before Finally closes the connection, and the Using block then disposes
        ' it.
        Try
            Dim wResult As Integer = 0
            Using cmDb As New clsDBCommon
                Try
                    cmDb.Open(g_strSchoolFile)
                    'No.46 START（印刷対象外の対象者のデータは取得しない）
                    wResult = DataSearch(cmDb, dstData, iDispMode)
                    'No.46 END（印刷対象外の対象者のデータは取得しない）
                Catch ex As Exception
                    cmDb.Rollback()
                    Throw ex
                Finally
                    cmDb.Close()
                End Try
            End Using

            Return wResult

        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

#End Region

End Class
