' Loads grant ledger data for one school into a DataSet, builds the personal grant rows and the
' per-student total rows from it, and turns each student into a list of grid cell values. The
' outer dataSearch opens the connection and hands it to the inner overload. The inner overload
' reads the latest application state and then loads the base, detail, state, stop and add-on
' tables. In search mode it then builds the personal rows in memory. In display and decide modes
' it loads them by school serial number instead. getRowData reads one student from those tables to
' fill a grid row, and getDispData writes screen inputs and derived totals back into g_dstData
' before committing it. The two create methods read g_dstData, not the dstData argument, so they
' see the loaded tables only when the caller passes g_dstData, and createKojinInfoTable must run
' before createKojinGokeiInfoTable.
Partial Public Class frmSCGD010001
    Inherits System.Windows.Forms.Form

#Region "定数定義"

#End Region

#Region "変数定義"

#End Region

#Region "画面制御クラス"

#Region "DataGridView用データ取得メソッド"
    ''' <summary>
    ''' 画面表示用データの抽出
    ''' </summary>
    ''' <param name="dstData">抽出データ格納用データセット</param>
    ''' <param name="dcount">データセットのカウント</param>
    ''' <returns>データグリッドビューへの設定値コレクション</returns>
    Private Function getRowData(ByRef dstData As DataSet, ByVal dcount As Integer) As ArrayList

        'データグリッドビューへの設定値
        Dim arGridValue As New ArrayList
        ' Holds four running totals over the twelve months: base, 1.5x, 2.0x and 2.5x. The same
        ' list object is placed at index 9 of the result, so the additions in the month loop show
        ' up in that cell.
        Dim listKaso As New List(Of Integer)
        ' Becomes True only when the credit flag is "1". It later decides whether registered units
        ' are shown at all.
        Dim bTanniFlg As Boolean = False
        Dim lngDecideSum As Long

        Try
            ' Only the CERTIFICATION_ID is taken from row dcount, and every later read uses the
            ' first row matching that id in each table. Result layout: 0 id, 1 status, 2 credit
            ' flag, 3 name, 4 course, 5 annual amounts, 6 registered units, 7 decided sum, 8 item
            ' labels, 9 monthly totals, 10 to 21 months 1 to 12, 22 remarks.
            Dim strCertificationId As String = dstData.Tables("T_JKSDAITYO_BASE").Rows(dcount).Item("CERTIFICATION_ID").ToString
            'DataRowの抽出
            Dim rowsJksDaityoBase() As DataRow = dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            ' The state, add-on and personal grant rows may each be empty arrays. Later steps
            ' check the length of the add-on and personal arrays before reading them.
            Dim rowsJksState() As DataRow = dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim rowsJksKasan() As DataRow = dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCertificationId & "'")
            Dim rowsKjnKoufu() As DataRow = dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCertificationId & "'")

            '採択台帳管理番号
            arGridValue.Add(strCertificationId)
            'ステータス
            If clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("CERTIFICATE_STATUS")) Then
                ' The status code is shown through the code master only when a value is set;
                ' otherwise the cell is an empty string.
                arGridValue.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, rowsJksDaityoBase(0).Item("CERTIFICATE_STATUS").ToString))
            Else
                arGridValue.Add(String.Empty)
            End If
            '単位制フラグ
            If rowsJksDaityoBase(0).Item("CREDIT_FLAG").Equals("1") Then
                arGridValue.Add(clsCommon.ConvCodeMaster(C_CATEGORY_CREDIT_FLAG, rowsJksDaityoBase(0).Item("CREDIT_FLAG").ToString))
                bTanniFlg = True
            Else
                arGridValue.Add(String.Empty)
            End If
            '氏名
            If clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("NAME")) Then
                arGridValue.Add(rowsJksDaityoBase(0).Item("NAME").ToString)
            Else
                arGridValue.Add(String.Empty)
            End If
            '課程
            arGridValue.Add(clsCommon.ConvCodeMaster(C_CATEGORY_COURSE, rowsJksDaityoBase(0).Item("COURSE").ToString))

            '年額
            Dim listSum As New List(Of String)
            ' Only the first three of the four slots (fees, reduction, planned payment) are ever
            ' filled; the fourth stays empty. Example: FEES 118800 formats as "\118,800", and -500
            ' formats as "\-500". In the format string the doubled backslash is an escaped literal
            ' backslash prefix.
            listSum.Add(String.Empty)
            listSum.Add(String.Empty)
            listSum.Add(String.Empty)
            listSum.Add(String.Empty)
            arGridValue.Add(listSum)
            If (clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("FEES"))) Then
                listSum(0) = CInt(rowsJksDaityoBase(0).Item("FEES")).ToString("\\#,0;\\-#,0")
            End If
            If (clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("REDUCE_AMOUNT"))) Then
                listSum(1) = CInt(rowsJksDaityoBase(0).Item("REDUCE_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If
            If (clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("PLAN_PAY_AMOUNT"))) Then
                listSum(2) = CInt(rowsJksDaityoBase(0).Item("PLAN_PAY_AMOUNT")).ToString("\\#,0;\\-#,0")
            End If

            '履修単位
            Dim intKsdTanniSu As Integer = 0
            ' Registered units count only for credit-system students with a value set. Zero or a
            ' negative value ends up as an empty cell.
            If (bTanniFlg = True AndAlso clsCommon.CheckSetValue(rowsJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS"))) Then
                intKsdTanniSu = CInt(rowsJksDaityoBase(0).Item("CREDIT_REGISTER_UNITS"))
            End If
            If (intKsdTanniSu > 0) Then
                arGridValue.Add(intKsdTanniSu.ToString)
            Else
                arGridValue.Add(String.Empty)
            End If

            '認定額
            If (rowsKjnKoufu.Length > 0 AndAlso clsCommon.CheckSetValue(rowsKjnKoufu(0).Item("DECIDE_SUM")) _
                AndAlso Long.TryParse(CStr(rowsKjnKoufu(0).Item("DECIDE_SUM")), lngDecideSum)) Then
                arGridValue.Add(lngDecideSum)
            Else
                arGridValue.Add(0)
            End If

            '項目
            Dim listKomoku As New List(Of String)
            ' The labels follow the same order as the four amount slots in each monthly list and
            ' in listKaso.
            listKomoku.Add("基準額")
            listKomoku.Add("1.5倍加算")
            listKomoku.Add("2.0倍加算")
            listKomoku.Add("2.5倍加算")
            arGridValue.Add(listKomoku)

            '月計
            listKaso.Add(0)
            listKaso.Add(0)
            listKaso.Add(0)
            listKaso.Add(0)
            arGridValue.Add(listKaso)

            '金額の設定
            For index As Integer = 1 To 12
                Dim listKingaku As New List(Of String)
                listKingaku.Add(String.Empty)
                listKingaku.Add(String.Empty)
                listKingaku.Add(String.Empty)
                listKingaku.Add(String.Empty)
                arGridValue.Add(listKingaku)
                If (rowsKjnKoufu.Length > 0) Then
                    ' Whenever a personal row exists, the state row is read without a length
                    ' check. The month number selects the JUKYU_STATE_n and KASAN_KBN_n columns.
                    ' The add-on code stays "" when there is no add-on row.
                    Dim strJukyuState As String = rowsJksState(0).Item("JUKYU_STATE_" & index.ToString).ToString
                    Dim strKasanKbn As String = ""
                    If (rowsJksKasan.Length > 0) Then
                        strKasanKbn = rowsJksKasan(0).Item("KASAN_KBN_" & index).ToString
                    End If
                    Dim strKingaku As String = ""

                    '基準額
                    strKingaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, rowsKjnKoufu(0).Item("BASE_" & index.ToString).ToString, "", "")
                    If (clsCommon.CheckSetValue(strKingaku) = True) Then
                        listKingaku(0) = CInt(strKingaku).ToString("\\#,0;\\-#,0")
                        listKaso(0) = listKaso(0) + CInt(strKingaku)
                    End If

                    '1.5倍
                    strKingaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, rowsKjnKoufu(0).Item("ADDA_" & index.ToString).ToString, CStr(strKasanKbn), "3")
                    If (clsCommon.CheckSetValue(strKingaku) = True) Then
                        listKingaku(1) = CInt(strKingaku).ToString("\\#,0;\\-#,0")
                        listKaso(1) = listKaso(1) + CInt(strKingaku)
                    End If

                    '2倍
                    strKingaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, rowsKjnKoufu(0).Item("ADDB_" & index.ToString).ToString, strKasanKbn, "4")
                    If (clsCommon.CheckSetValue(strKingaku) = True) Then
                        listKingaku(2) = CInt(strKingaku).ToString("\\#,0;\\-#,0")
                        listKaso(2) = listKaso(2) + CInt(strKingaku)
                    End If

                    '2.5倍
                    strKingaku = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, rowsKjnKoufu(0).Item("ADDC_" & index.ToString).ToString, strKasanKbn, "5")
                    If (clsCommon.CheckSetValue(strKingaku) = True) Then
                        listKingaku(3) = CInt(strKingaku).ToString("\\#,0;\\-#,0")
                        listKaso(3) = listKaso(3) + CInt(strKingaku)
                    End If
                End If
            Next

            '留学生フラグ
            arGridValue.Add(String.Empty)

            '備考
            If rowsKjnKoufu.Length > 0 Then
                If clsCommon.CheckSetValue(rowsKjnKoufu(0).Item("BIKOU")) Then
                    arGridValue(22) = rowsKjnKoufu(0).Item("BIKOU").ToString
                End If
            End If
            arGridValue(9) = listKaso
        Catch ex As Exception
            Throw ex
        End Try

        Return arGridValue

    End Function
#End Region

#Region "画面表示用データの設定"
    ''' <summary>画面表示の為に必要なデータを設定します</summary>
    Private Sub getDispData()
        ' Copies the document number, request date and the annual-amount inputs from the screen
        ' into g_dstData. It also derives the request total and the student count, then commits
        ' the whole DataSet.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]getDispData：開始", Nothing)
            Dim row_KoufuInfo As DataRow = g_dstData.Tables("T_KOUFUINFO").Rows(0)
            Dim row_KanendoSikyuInfo As DataRow = g_dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0)

            '花マル改修No66
            row_KoufuInfo.Item("APPLY_BUNSYO_NO") = txtCBunSyoNo.Text

            '請求日付
            row_KoufuInfo.Item("APPLY_DAY") = dtpApplyDay.Text

            '生徒状況の設定
            Dim bInsSum As Boolean = False
            Dim intAplKingaku As Long = 0

            ' The request total adds DECIDE_SUM from every personal row where it is set. Example:
            ' rows holding 118800 and 59400 give 178200. If no row has a value, bInsSum stays
            ' False and the header's APPLY_KINGAKU is cleared rather than set to 0.
            For Each row_Kjn As DataRow In g_dstData.Tables("T_KOJINKOUFUINFO").Rows

                '請求額の自動設定
                If (clsCommon.CheckSetValue(row_Kjn.Item("DECIDE_SUM"))) Then
                    intAplKingaku += row_Kjn.Item("DECIDE_SUM")
                    bInsSum = True
                End If

                '請求分書番号の設定(年額用)
                row_Kjn.Item("APPLY_BUNSYO_NO") = txtCBunSyoNo.Text
            Next

            '請求額の自動設定
            If bInsSum Then
                row_KoufuInfo.Item("APPLY_KINGAKU") = intAplKingaku
            Else
                row_KoufuInfo.Item("APPLY_KINGAKU") = Nothing
            End If

            '対象生徒数の設定
            row_KoufuInfo.Item("TARGET_STUDENT_CNT") = g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count

            '請求額の設定
            row_KanendoSikyuInfo.Item("APPLY_KINGAKU") = Nothing

            '認定額の設定
            row_KanendoSikyuInfo.Item("DECIDE_KINGAKU") = Nothing
            If (clsCommon.CheckSetValue(txtKanendoSum.Text)) Then
                ' Mid takes the first character of 0 formatted with the currency pattern, which is
                ' the backslash prefix. That prefix and the commas are then removed. Example:
                ' "\12,000" becomes "12000", which parses to 12000.
                Dim strNum As String = Replace(Replace(txtKanendoSum.Text, Mid(0.ToString("\\#,0;\\-#,0"), 1, 1), String.Empty), ",", String.Empty)
                Dim lngNum As Long
                If (Long.TryParse(strNum, lngNum)) Then
                    row_KanendoSikyuInfo.Item("APPLY_KINGAKU") = lngNum
                End If
            End If

            If (clsCommon.CheckSetValue(txtBikou.Text)) Then
                row_KanendoSikyuInfo.Item("BIKOU") = txtBikou.Text
            Else
                row_KanendoSikyuInfo.Item("BIKOU") = Nothing
            End If

            ' After this call every row in g_dstData is Unchanged, so the edits made above no
            ' longer show as Modified in RowState.
            g_dstData.AcceptChanges()
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]getDispData：終了", Nothing)
        End Try
    End Sub
#End Region

#Region "新規データの初期化"

    ''' <summary>Tにデータをインサートする時の初期値</summary>
    Private Function createShinseiInfoTable(ByVal strCerId As String, ByVal iSerialNo As Integer) As DataRow()
        ' Builds one new application row with default values and returns it in a one-element
        ' array. NewRow does not attach the row, so the caller must add it to T_SHINSEIINFO.
        Dim rows(0) As DataRow
        Try

            rows(0) = g_dstData.Tables("T_SHINSEIINFO").NewRow
            With rows(0)

                .Item("CERTIFICATION_ID") = strCerId
                .Item("SERIAL_NUMBER") = iSerialNo
                .Item("DELETE_FLG") = CInt(0)
                .Item("APPLY_DAY") = dtpApplyDay.Value
                .Item("APPLY_KUBUN") = "08"
                ' The payment start month is derived from the processing year through
                ' funcStartDay.
                .Item("START_YM") = clsCommon.funcStartDay(clsDefine._intShoriNendo) '支給開始年月
                .Item("STATUS") = "1"
                .Item("SCHOOL_SERIAL_NUMBER") = g_iSchoolSerialNo.ToString

            End With

            Return rows

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
#End Region

    ''' <summary>
    ''' T_KOJINKOUFUINFOのデータを作成
    ''' </summary>
    Private Sub createKojinInfoTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]createKojinInfoTable：開始", Nothing)
            ' For each base ledger row that has a state row but no personal grant row yet, this
            ' builds that personal row. It fills in the monthly base and add-on amounts and their
            ' yearly sums. Existing personal rows are left untouched.
            For Each rowDaityoBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                '採択台帳基本情報からデータのターゲットを絞る
                Dim bDecideFlg As Boolean = False
                Dim bAddaFlg As Boolean = False
                Dim bAddbFlg As Boolean = False
                Dim bAddcFlg As Boolean = False
                Dim lDecideSum As Long = 0
                Dim lAdddaSum As Long = 0
                Dim lAdddbSum As Long = 0
                Dim lAdddcSum As Long = 0
                Dim lDecideSho As Long = 0

                'CERTIFICATION_IDの設定
                Dim strCerTificationId As String = rowDaityoBase.Item("CERTIFICATION_ID").ToString
                Dim rowsJksState() As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID='" & strCerTificationId & "'")
                Dim rowsJksDetail() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerTificationId & "'")
                Dim rowsJksTeishi() As DataRow = g_dstData.Tables("T_JKSDAITYO_TEISHI").Select("CERTIFICATION_ID='" & strCerTificationId & "'")
                Dim rowsJksKasan() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID='" & strCerTificationId & "'")

                Dim rowsKjnKoufu() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerTificationId & "'")
                Dim rowKjnKoufu As DataRow

                '個人交付情報にレコードが無い場合で、状態データが在る場合にインサート
                If rowsKjnKoufu.Length <= 0 AndAlso rowsJksState.Length <> 0 Then

                    rowKjnKoufu = g_dstData.Tables("T_KOJINKOUFUINFO").NewRow
                    With rowKjnKoufu
                        .Item("CERTIFICATION_ID") = strCerTificationId
                        .Item("TARGET_YEAR") = clsDefine._intShoriNendo
                        .Item("APPLY_TIMES") = CInt(0)
                        .Item("DELETE_FLG") = CInt(0)
                        .Item("SCHOOL_SYU") = clsDefine._strSchoolShu
                        .Item("SCHOOL_ID") = clsDefine._strSchoolCode
                        .Item("COURSE") = clsDefine._strSchoolCource
                        For index As Integer = 1 To 12

                            ' A month contributes only when its state column is the string "2" and
                            ' the detail row has PAY_AMOUNT_n set. Example: twelve such months at
                            ' 9900 give DECIDE_BASE_SUM 118800.
                            If clsCommon.CheckSetValue(rowsJksState(0).Item("JUKYU_STATE_" & index.ToString)) Then
                                If rowsJksState(0).Item("JUKYU_STATE_" & index.ToString).Equals("2") Then
                                    If rowsJksDetail.Length <> 0 Then
                                        If clsCommon.CheckSetValue(rowsJksDetail(0).Item("PAY_AMOUNT_" & index.ToString)) Then
                                            .Item("BASE_" & index.ToString) = rowsJksDetail(0).Item("PAY_AMOUNT_" & index.ToString)
                                            lDecideSho = CLng(rowsJksDetail(0).Item("PAY_AMOUNT_" & index.ToString))

                                            lDecideSum = lDecideSum + lDecideSho
                                            bDecideFlg = True

                                            '停止判定
                                            If rowsJksTeishi.Length > 0 Then
                                                If Not clsCommon.CheckSetValue(rowsJksTeishi(0).Item("TEISHI_FLG_" & index.ToString)) Then
                                                    rowsJksTeishi(0).Item("TEISHI_FLG_" & index.ToString) = 0
                                                Else
                                                    If rowsJksTeishi(0).Item("TEISHI_FLG_" & index.ToString).Equals(1) Then
                                                        Continue For
                                                    Else
                                                        rowsJksTeishi(0).Item("TEISHI_FLG_" & index.ToString) = 0
                                                    End If
                                                End If
                                            End If

                                            If rowsJksKasan.Length <> 0 Then
                                                If clsCommon.CheckSetValue(rowsJksKasan(0).Item("KASAN_KBN_" & index.ToString)) Then
                                                    ' ADD_AMOUNT_n is assigned whenever the add-on code
                                                    ' is set, but it is stored only for codes "3", "4"
                                                    ' or "5". Codes 3, 4 and 5 map to the ADDA, ADDB and
                                                    ' ADDC columns. Example: code "3" in month 5 with
                                                    ' 4950 sets ADDA_5 to 4950 and adds 4950 to the ADDA
                                                    ' sum.
                                                    lDecideSho = rowsJksDetail(0).Item("ADD_AMOUNT_" & index.ToString)
                                                    If rowsJksKasan(0).Item("KASAN_KBN_" & index.ToString).Equals("3") Then
                                                        .Item("ADDA_" & index.ToString) = lDecideSho
                                                        lAdddaSum = lAdddaSum + lDecideSho
                                                        bAddaFlg = True
                                                    ElseIf rowsJksKasan(0).Item("KASAN_KBN_" & index.ToString).Equals("4") Then
                                                        .Item("ADDB_" & index.ToString) = lDecideSho
                                                        lAdddbSum = lAdddbSum + lDecideSho
                                                        bAddbFlg = True
                                                    ElseIf rowsJksKasan(0).Item("KASAN_KBN_" & index.ToString).Equals("5") Then
                                                        .Item("ADDC_" & index.ToString) = lDecideSho
                                                        lAdddcSum = lAdddcSum + lDecideSho
                                                        bAddcFlg = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        '交付額の自動設定
                        If bDecideFlg = True Then
                            .Item("DECIDE_BASE_SUM") = lDecideSum
                        End If

                        '交付額の自動設定
                        If bAddaFlg = True Then
                            .Item("DECIDE_ADDA_SUM") = lAdddaSum
                        End If

                        '交付額の自動設定
                        If bAddbFlg = True Then
                            .Item("DECIDE_ADDB_SUM") = lAdddbSum
                        End If

                        '交付額の自動設定
                        If bAddcFlg = True Then
                            .Item("DECIDE_ADDC_SUM") = lAdddcSum
                        End If

                        '認定額の自動設定
                        If rowsJksDetail.Length > 0 Then
                            If (clsCommon.CheckSetValue(rowsJksDetail(0).Item("ALL_TOTAL")) _
                                AndAlso Long.TryParse(CStr(rowsJksDetail(0).Item("ALL_TOTAL")), lDecideSho)) Then
                                .Item("DECIDE_SUM") = lDecideSho
                            End If
                        End If

                    End With
                    ' The row is attached only after all columns are filled. That makes it visible
                    ' to the Select calls that run for later students and to
                    ' createKojinGokeiInfoTable.
                    g_dstData.Tables("T_KOJINKOUFUINFO").Rows.Add(rowKjnKoufu)
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]createKojinInfoTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' T_KOJINKOUFUGOKEIINFOのデータを作成
    ''' </summary>
    Private Sub createKojinGokeiInfoTable()
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]createKojinGokeiInfoTable：開始", Nothing)
            ' Adds one total row per base ledger row, with no check for an existing total row.
            For Each rowDaityoBase As DataRow In g_dstData.Tables("T_JKSDAITYO_BASE").Rows

                Dim strCerTificationId As String = CType(rowDaityoBase.Item("CERTIFICATION_ID"), String)

                Dim rowsJksDet() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID='" & strCerTificationId & "' ")
                Dim rowsKjnKoufu() As DataRow = g_dstData.Tables("T_KOJINKOUFUINFO").Select("CERTIFICATION_ID='" & strCerTificationId & "' ")

                ' TARGET_YEAR and APPLY_TIMES are copied from the first personal grant row for
                ' this id. That row must exist, which createKojinInfoTable provides only for
                ' students with a state row.
                Dim rowInsKjnGokei As DataRow = g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").NewRow
                With rowInsKjnGokei
                    .Item("CERTIFICATION_ID") = rowDaityoBase.Item("CERTIFICATION_ID")
                    .Item("TARGET_YEAR") = rowsKjnKoufu(0).Item("TARGET_YEAR")
                    .Item("APPLY_TIMES") = rowsKjnKoufu(0).Item("APPLY_TIMES")
                    .Item("DELETE_FLG") = CInt(0)

                    ' The monthly sums and DECIDE_SUM are copied directly from the detail row's
                    ' TOTAL_AMOUNT_n and ALL_TOTAL, and only when those values are set. Without a
                    ' detail row, only the key columns are filled.
                    If rowsJksDet.Length > 0 Then
                        For index As Integer = 1 To 12
                            If clsCommon.CheckSetValue(rowsJksDet(0).Item("TOTAL_AMOUNT_" & index.ToString)) Then
                                .Item("SUM_" & index.ToString) = rowsJksDet(0).Item("TOTAL_AMOUNT_" & index.ToString)
                            End If
                        Next

                        If clsCommon.CheckSetValue(rowsJksDet(0).Item("ALL_TOTAL")) Then
                            .Item("DECIDE_SUM") = rowsJksDet(0).Item("ALL_TOTAL")
                        End If
                    End If

                End With

                g_dstData.Tables("T_KOJINKOUFUGOKEIINFO").Rows.Add(rowInsKjnGokei)

            Next
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]createKojinGokeiInfoTable：終了", Nothing)
        End Try
    End Sub

    ''' <summary>サーチ制御。トランザクションを納めます</summary>
    ''' <param name="dstData"></param>
    Private Sub dataSearch(ByRef dstData As DataSet, Optional ByVal iDispMode As Integer = 1)
        Try
            ' Owns the connection for one search. It opens the school database, runs the inner
            ' overload, rolls back on any exception, and always closes the connection before the
            ' Using block disposes it.
            Using pDbAcr As New clsDBCommon
                Try
                    pDbAcr.Open(g_strSchoolFile)

                    ' The arguments have the clsDBCommon type, so this call resolves to the inner
                    ' overload rather than back to this method.
                    dataSearch(pDbAcr, dstData, iDispMode)

                Catch ex As Exception
                    pDbAcr.Rollback()
                    Throw ex
                Finally
                    pDbAcr.Close()
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>データ検索処理</summary>
    ''' <param name="pDbAcr">グローバルDB接続を受け取ります</param>
    ''' <param name="dstData">各テーブルのデータを受け取るデータセットのテーブルを受け取ります</param>
    Private Sub dataSearch(ByRef pDbAcr As clsDBCommon, ByRef dstData As DataSet, Optional ByVal iDispMode As Integer = 1)
        Dim strStatus As String
        Dim iBunsyoNo As Integer = 1
        Dim intIcmStudentNo As Integer = 0 '花マル改修No66
        Dim dtKanendo As New DataTable
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]dataSearch：開始", Nothing)
            '交付情報データの取得
            Dim dtJksStateGet As New DataTable

            '交付状態の取得
            pDbAcr.Fill(createSQL_JksStateGetKoufu(), dtJksStateGet)
            If dtJksStateGet.Rows.Count > 0 Then
                g_iSchoolSerialNo = CInt(dtJksStateGet.Rows(0).Item("SERIAL_NUMBER"))
                strStatus = CStr(dtJksStateGet.Rows(0).Item("STATUS"))

                '年度内回数の取得
                pDbAcr.Fill(createSQL_KakuteiRecordKoufuGet(g_iSchoolSerialNo), dtKanendo)
                ' iBunsyoNo is taken from APPLY_TIMES of the first row this query returns. It then
                ' selects which header row and annual-amount row are loaded below.
                iBunsyoNo = CInt(dtKanendo.Rows(0).Item("APPLY_TIMES"))
            Else
                g_iSchoolSerialNo = 0
                strStatus = ""
            End If

            ' The serial number, 0 when no application exists, is handed to report parameter slot
            ' 4.
            g_arReportsParam(4) = g_iSchoolSerialNo
            '状態チェック
            If iDispMode = enDispMode.eSearch Then
                If g_iSchoolSerialNo > 0 Then
                    'ステータスが"1"の申請が存在する場合、メッセージを表示(MSG_022)
                    If strStatus = "1" Then
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_022", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    Else
                        'それ以外の申請が存在する場合、メッセージを表示(MSG_023)
                        clsMsgCommon.funcShowMsgInformation(clsMsgCommon.GetMessage(FRM_ID, "MSG_023", "", "", ""), MessageBoxIcon.Information, MessageBoxButtons.OK, MessageBoxDefaultButton.Button1)
                    End If
                End If
            ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then
                '過年度、解充辞の検索で該当データが存在しない場合には
                '以降の処理を行わない。
                If g_iSchoolSerialNo = 0 Then
                    Return
                End If

                '対象のレコードが決定の場合、
                '過年度、解充辞の検索では以降の処理を行わない
                If strStatus = "3" Then
                    Return
                End If
            End If

            '採択台帳基本情報の取得
            pDbAcr.Fill(createSQL_SelectJksDaityo_Base(iDispMode), dstData.Tables("T_JKSDAITYO_BASE"))

            '採択台帳基本情報に取得した場合のみ実行
            If dstData.Tables("T_JKSDAITYO_BASE").Rows.Count > 0 Then

                '採択台帳詳細情報の取得
                pDbAcr.Fill(createSQL_SelectJksDaityo_Detail(iDispMode), dstData.Tables("T_JKSDAITYO_DETAIL"))

                '採択台帳状態情報の取得
                pDbAcr.Fill(createSQL_SelectJksDaityo_State(iDispMode), dstData.Tables("T_JKSDAITYO_STATE"))

                '採択台帳停止情報の取得
                pDbAcr.Fill(createSQL_SelectJksDaityo_Teishi(iDispMode), dstData.Tables("T_JKSDAITYO_TEISHI"))

                '採択台帳加算情報の取得
                pDbAcr.Fill(createSQL_SelectJksDaityo_Kasan(iDispMode), dstData.Tables("T_JKSDAITYO_KASAN"))

                '花マル改修No66
                If iDispMode = enDispMode.eSearch Then

                    '個人交付情報の登録
                    createKojinInfoTable()

                    '個人交付合計情報の登録
                    createKojinGokeiInfoTable()

                ElseIf iDispMode = enDispMode.eDisp OrElse iDispMode = enDispMode.eDecide Then

                    '学校シリアル申請情報データの取得
                    pDbAcr.Fill(createSQL_SelectShinseiInfoBySchoolSerialNo(g_iSchoolSerialNo), dstData.Tables("T_SHINSEIINFO"))

                    '個人交付情報の取得
                    pDbAcr.Fill(createSQL_SelectKojinKoufuInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUINFO"))

                    '個人交付合計情報の取得
                    pDbAcr.Fill(createSQL_SelectKojinKoufuGokeiInfo(g_iSchoolSerialNo), dstData.Tables("T_KOJINKOUFUGOKEIINFO"))

                End If

                '交付情報データの取得
                pDbAcr.Fill(createSQL_SelectKoufuInfo(iBunsyoNo), dstData.Tables("T_KOUFUINFO"))
                If dstData.Tables("T_KOUFUINFO").Rows.Count = 0 Then
                    createKoufuInfo()
                End If

                '年額請求情報の取得
                pDbAcr.Fill(createSQL_SelectKanendoSikyuInfo(iBunsyoNo), dstData.Tables("T_KANENDO_SIKYU_INFO"))
                ' With no annual-amount row, createkanendoSikyuInfo supplies one. When a row
                ' exists, search mode copies the decided amount into the request amount for a
                ' status "3" application.
                If dstData.Tables("T_KANENDO_SIKYU_INFO").Rows.Count = 0 Then
                    createkanendoSikyuInfo()
                ElseIf iDispMode = enDispMode.eSearch AndAlso strStatus = "3" Then
                    '決定済みの場合、請求額に決定額を設定
                    dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("APPLY_KINGAKU") = dstData.Tables("T_KANENDO_SIKYU_INFO").Rows(0).Item("DECIDE_KINGAKU")
                End If
            End If
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCGD010001][交付申請 ]dataSearch：終了", Nothing)
        End Try
    End Sub


End Class
