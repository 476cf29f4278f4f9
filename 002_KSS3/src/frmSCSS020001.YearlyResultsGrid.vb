' Fills a form's yearly results grids for one certification ID and the year chosen in cmbNendo,
' reading every figure from the shared dataset g_dstData. MakeComboShoriNendoFromJksDaityoState
' must run before setDataGridViewDispNendo: it fills the combo with era-year labels and stores the
' raw year strings in cmbNendo.Tag, which the grid method indexes by SelectedIndex.
' getCertificationId picks the ID, opening frmSCSS020002 when several base rows exist.
' setDataGridViewDispNendo calls getDataKasangaku to sort each month's add amount into one of
' three arrays by its KASAN_KBN code, then fills three grids. Each method writes start and end
' trace logs and rethrows any exception.
Option Explicit On

Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel
Partial Public Class frmSCSS020001
    Inherits System.Windows.Forms.Form

#Region "定数"

#End Region

#Region "変数"
#End Region

#Region "プロシージャ"

    'データグリッドビュー表示
    Private Sub setDataGridViewDispNendo(ByVal p_strCertificationId As String)

        ' The DataRow arrays hold rows filtered for this ID and year, while the DataTable
        ' variables below hold whole tables that clsCalcCommon filters itself.
        Dim drBase As DataRow()
        Dim drDetail As DataRow()
        Dim drState As DataRow()
        Dim drKasan As DataRow()

        Dim dtJksDaityoBase As DataTable = Nothing
        Dim dtJksDaityoTeishi As DataTable = Nothing
        Dim dtJksDaityoState As DataTable = Nothing
        Dim dtGroupInfo As DataTable = Nothing

        Dim drGroupInfo As DataRow()

        ' Starts as the base row's START_DT and is raised to April 1 of the selected year when
        ' that is later, then fed to the remaining-period and remaining-units calculations.
        Dim dtmStartDateBase As Date      '対象年度開始日付
        Dim dtmStartDateNendo As Date     '選択した年度の開始日
        Dim strZankikan As String = ""    '残期間
        Dim strZanTanni As String = ""    '残単位数

        ' One slot per month column 1–12, at index month minus 1; getDataKasangaku fills at most
        ' one of the three arrays for a given month, and unfilled slots stay Nothing.
        Dim strKasan15(11) As String
        Dim strKasan20(11) As String
        Dim strKasan25(11) As String

        '加算額合計   
        Dim totalKasan As Integer = 0
        ' The three sums are written to the totals column 13 of rows 4–6 only when a detail row
        ' exists.
        Dim totalKasan1 As Integer = 0
        Dim totalKasan2 As Integer = 0

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]setDataGridViewDispNendo：開始", Nothing)

            Dim strTargetYear As String
            Dim strTargetYearStart As String
            Dim strTargetYearEnd As String

            Dim intSaveRow1 As Integer
            Dim intSaveRow2 As Integer
            Dim intRow1 As Integer
            Dim intRow2 As Integer
            Dim intRow3 As Integer
            Dim intRow4 As Integer

            'グリッド初期化
            dgvList4.Rows.Clear()
            ' All three grids are cleared first, so choosing another year replaces the rows
            ' instead of appending to them.
            dgvList5.Rows.Clear()
            dgvList6.Rows.Clear()

            '対象年度
            strTargetYear = cmbNendo.Tag(cmbNendo.SelectedIndex).ToString()

            '対象年度期間開始～終了取得
            strTargetYearStart = strTargetYear & "-04-01"                                               '対象年度4/1の日付取得
            ' For a Tag value "2020" the range becomes "2020-04-01" to "2021-03-31"; CDbl throws
            ' if the Tag value is not numeric.
            strTargetYearEnd = CStr(CDbl(strTargetYear) + 1) & "-03-31"                                 '翌年度3/31の日付取得

            '認定ID & 対象年度で検索
            drBase = g_dstData.Tables("T_JKSDAITYO_BASE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' Only the first matching state, detail and add row is read later, so one row per ID
            ' and year is assumed.
            drState = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                         & " AND TARGET_YEAR = '" & strTargetYear & "'")
            drDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                     & " AND TARGET_YEAR = '" & strTargetYear & "'")
            drKasan = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                    & " AND TARGET_YEAR = '" & strTargetYear & "'")
            ' Group rows are kept when START_YM lies between the year's April 1 and the following
            ' March 31 in the filter expression's comparison.
            drGroupInfo = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                     & " AND (START_YM >= '" & strTargetYearStart & "'" _
                     & " AND START_YM <= '" & strTargetYearEnd & "')")

            'LEFT JOIN参照.
            dtJksDaityoBase = g_dstData.Tables("T_JKSDAITYO_BASE")
            dtJksDaityoTeishi = g_dstData.Tables("T_JKSDAITYO_TEISHI")
            dtJksDaityoState = g_dstData.Tables("T_JKSDAITYO_STATE")
            dtGroupInfo = g_dstData.Tables("T_GROUP_INFO")

            '残期間取得用対象年度開始日付取得
            dtmStartDateBase = CDate(drBase(0).Item("START_DT"))                                    '初回年度開始日付取得(呼び出し元と同じ処理)
            dtmStartDateNendo = CDate(cmbNendo.Tag(cmbNendo.SelectedIndex).ToString() & "-04-01")   '選択した年度の開始日（4月1日）の日付を取得
            ' Example: START_DT 2019-10-01 with year 2021 selected gives 2021-04-01; START_DT
            ' 2021-06-01 in year 2021 stays 2021-06-01.
            If dtmStartDateBase < dtmStartDateNendo Then
                '4/1以降は年度固定
                dtmStartDateBase = dtmStartDateNendo
            End If

            '残期間取得
            strZankikan = clsCalcCommon.funcGetZankikan(p_strCertificationId, dtmStartDateBase, dtJksDaityoBase, _
                                                                              dtJksDaityoTeishi, _
                                                                              dtJksDaityoState) & "月"
            '残単位数取得
            strZanTanni = clsCalcCommon.funcGetZanTanni(p_strCertificationId, dtmStartDateBase, dtJksDaityoBase, _
                                                                              dtGroupInfo)

            '加算額取得
            getDataKasangaku(p_strCertificationId, strTargetYear, strKasan15, strKasan20, strKasan25)

            '加算額の総和を計算

            For intRow1 = 1 To 12
                ' Empty strings are replaced by Nothing before summing, so convNullToZero receives
                ' Nothing for months without an add amount.
                If strKasan15(intRow1 - 1) = "" Then
                    strKasan15(intRow1 - 1) = Nothing
                End If

                If strKasan20(intRow1 - 1) = "" Then
                    strKasan20(intRow1 - 1) = Nothing
                End If

                If strKasan25(intRow1 - 1) = "" Then
                    strKasan25(intRow1 - 1) = Nothing
                End If

                'null時 0加算で計算
                totalKasan += clsCommon.convNullToZero(strKasan15(intRow1 - 1))
                totalKasan1 += clsCommon.convNullToZero(strKasan20(intRow1 - 1))
                totalKasan2 += clsCommon.convNullToZero(strKasan25(intRow1 - 1))

            Next

            ' Without a state row for this ID and year, nothing is added and all three grids stay
            ' empty after the clearing above.
            If drState.Length > 0 Then
                'データグリッドビュー（2行目）
                dgvList4.Rows.Add(strZankikan, strZanTanni)

                ' dgvList5 gets one row per group row in the year, in the order Select returned
                ' them.
                If drGroupInfo.Length > 0 Then
                    'データグリッドビュー（5行目）
                    For intSaveRow1 = 0 To drGroupInfo.Length - 1
                        ' PLAN_BASE_AMOUNT is converted with convArbcharDecimal and rounded down
                        ' to 0 decimal places before display.
                        dgvList5.Rows.Add(drGroupInfo(intSaveRow1).Item("GROUP_NAME"),
                                          drGroupInfo(intSaveRow1).Item("UNITS"),
                                          clsCommon.cnvDateYearMonth(drGroupInfo(intSaveRow1).Item("START_YM")),
                                          drGroupInfo(intSaveRow1).Item("REGISTER_KIKAN"),
                                          drGroupInfo(intSaveRow1).Item("CREDIT_REGISTER_UNITS"),
                                          clsCalcCommon.funcRoundDown(clsCommon.convArbcharDecimal(drGroupInfo(intSaveRow1).Item("PLAN_BASE_AMOUNT")), 0),
                                          drGroupInfo(intSaveRow1).Item("BIKOU"))
                    Next
                End If

                'データグリッドビュー（6行目）
                dgvList6.Rows.Add(8)

                ' dgvList6 has a fixed layout: column 0 holds the labels, columns 1–12 the months
                ' and column 13 the totals; row 0 is status and rows 1–7 are amounts.
                dgvList6.Rows(0).Cells(0).Value = C_CATEGORY_STATUS
                dgvList6.Rows(1).Cells(0).Value = "授業料"
                dgvList6.Rows(2).Cells(0).Value = "減免額"
                dgvList6.Rows(3).Cells(0).Value = "基準額"
                dgvList6.Rows(4).Cells(0).Value = "加算1.5倍"
                dgvList6.Rows(5).Cells(0).Value = "加算2.0倍"
                dgvList6.Rows(6).Cells(0).Value = "加算2.5倍"
                dgvList6.Rows(7).Cells(0).Value = "支給額"

                '年度の次に対象年度の月の数だけステータス名を表示
                For intRow1 = 1 To 12
                    ' Each month's JUKYU_STATE code is shown through the code master as its
                    ' display name rather than as the raw code.
                    dgvList6.Rows(0).Cells(intRow1).Value _
                        = clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, drState(0)("JUKYU_STATE_" & intRow1).ToString)
                Next

                ' The status row has no meaningful total, so its totals cell is set to an empty
                ' string.
                dgvList6.Rows(0).Cells(13).Value = ""


                ' When a detail row exists, its stored amounts are shown; otherwise only
                ' placeholder values derived from each month's status are shown.
                If drDetail.Length > 0 Then

                    '対象年度の月の数だけ減免額・基準額・支給額を表示

                    'データグリッドビュー（2～4行目）
                    For intRow1 = 1 To 12

                        Dim strJukyuState As String    '受給状態
                        Dim strKasanKbn As String      '加算区分

                        ' The month's receipt status is passed to ConvNullToZeroByJukyuStatus,
                        ' which decides the value shown for each amount cell of that month.
                        strJukyuState = drState(0)("JUKYU_STATE_" & intRow1).ToString

                        strKasanKbn = ""
                        ' Without an add row, the add code stays "" for every month.
                        If drKasan.Length > 0 Then
                            strKasanKbn = drKasan(0)("KASAN_KBN_" & intRow1).ToString
                        End If

                        '支給実績作成画面と異なり,国保連からのデータをセット
                        dgvList6.Rows(1).Cells(intRow1).Value _
                            = clsCommon.convArbchar(drDetail(0)("FEES_AMOUNT_" & intRow1).ToString)
                        dgvList6.Rows(2).Cells(intRow1).Value _
                            = clsCommon.convArbchar(drDetail(0)("REDUCE_AMOUNT_" & intRow1).ToString)

                        ' The base and payment rows pass empty add codes, while the three add rows
                        ' pass the month's KASAN_KBN with "3", "4" or "5", the same codes
                        ' getDataKasangaku used to pick the array.
                        dgvList6.Rows(3).Cells(intRow1).Value _
                            = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drDetail(0)("PAY_AMOUNT_" & intRow1).ToString, "", ""))

                        '加算金額
                        dgvList6.Rows(4).Cells(intRow1).Value _
                            = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, strKasan15(intRow1 - 1), strKasanKbn, "3"))

                        dgvList6.Rows(5).Cells(intRow1).Value _
                            = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, strKasan20(intRow1 - 1), strKasanKbn, "4"))

                        dgvList6.Rows(6).Cells(intRow1).Value _
                            = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, strKasan25(intRow1 - 1), strKasanKbn, "5"))

                        dgvList6.Rows(7).Cells(intRow1).Value _
                            = clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, drDetail(0)("TOTAL_AMOUNT_" & intRow1).ToString, "", ""))
                    Next

                    'データグリッドビュー（2～4行目）
                    dgvList6.Rows(1).Cells(13).Value = clsCommon.convArbchar(drDetail(0)("FEES_TOTAL").ToString)
                    dgvList6.Rows(2).Cells(13).Value = clsCommon.convArbchar(drDetail(0)("REDUCE_TOTAL").ToString)
                    dgvList6.Rows(3).Cells(13).Value = clsCommon.convArbchar(drDetail(0)("PAY_TOTAL").ToString())

                    ' Add totals come from the sums computed above, whereas rows 1–3 and 7 take
                    ' their totals from stored total columns of the detail row.
                    dgvList6.Rows(4).Cells(13).Value = totalKasan
                    dgvList6.Rows(5).Cells(13).Value = totalKasan1
                    dgvList6.Rows(6).Cells(13).Value = totalKasan2

                    'データグリッドビュー（5行目）
                    dgvList6.Rows(7).Cells(13).Value = clsCommon.convArbchar(drDetail(0)("ALL_TOTAL").ToString())

                Else
                    '未作成の場合、値には「0」を表示する
                    Dim strHasTaro As String = ""
                    ' In this branch, the month cells of rows 1 and 2 are left blank; rows 3–7 are
                    ' filled by passing an empty amount with the month's status and add code.
                    Dim strKasan15Taro As String = ""
                    Dim strKasan20Taro As String = ""
                    Dim strKasan25Taro As String = ""

                    Dim strJukyuState As String      '受給状態
                    Dim strKasanKbn As String        '加算区分

                    For intRow1 = 1 To 12
                        strJukyuState = drState(0)("JUKYU_STATE_" & intRow1).ToString

                        strKasanKbn = ""
                        If drKasan.Length > 0 Then
                            strKasanKbn = drKasan(0)("KASAN_KBN_" & intRow1).ToString
                        End If

                        strHasTaro = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, "", "", "")
                        strKasan15Taro = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, "", strKasanKbn, "3")
                        strKasan20Taro = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, "", strKasanKbn, "4")
                        strKasan25Taro = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, "", strKasanKbn, "5")

                        strHasTaro = clsCommon.ConvNullToZeroByJukyuStatus(strJukyuState, "", "", "")
                        dgvList6.Rows(3).Cells(intRow1).Value = clsCommon.convArbchar(strHasTaro)
                        dgvList6.Rows(4).Cells(intRow1).Value = clsCommon.convArbchar(strKasan15Taro)
                        dgvList6.Rows(5).Cells(intRow1).Value = clsCommon.convArbchar(strKasan20Taro)
                        dgvList6.Rows(6).Cells(intRow1).Value = clsCommon.convArbchar(strKasan25Taro)
                        dgvList6.Rows(7).Cells(intRow1).Value = clsCommon.convArbchar(strHasTaro)
                    Next

                    ' With no detail row, every total in rows 1–7 is shown as 0.
                    For intRow1 = 1 To 7
                        dgvList6.Rows(intRow1).Cells(13).Value = 0
                    Next
                End If

                ' Rows 1–7, columns 1–13 get currency format with no decimals and right alignment;
                ' the status row and the label column keep their default style.
                For intRow3 = 1 To 7
                    For intRow4 = 1 To 13
                        dgvList6.Rows(intRow3).Cells(intRow4).Style.Format = "C0"
                        dgvList6.Rows(intRow3).Cells(intRow4).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    Next
                Next
            End If


        Catch ex As Exception
            Throw ex
        Finally
            'ログ
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]setDataGridViewDispNendo：終了", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' 認定IDの取得用
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getCertificationId() As String
        ' arr is handed to frmSCSS020002 and read after the dialog closes; only its first element,
        ' if any, is used.
        Dim arr As New ArrayList
        Dim strCertificationId As String = ""
        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getCertificationId：開始", Nothing)
            '件数チェック
            '件数が1件の場合
            'strCertificationIdに格納
            If g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count = 1 Then
                ' With exactly one base row, its ID is taken directly; with zero rows no branch
                ' runs and "" is returned.
                strCertificationId = g_dstData.Tables("T_JKSDAITYO_BASE").Rows(0).Item("CERTIFICATION_ID").ToString
            ElseIf g_dstData.Tables("T_JKSDAITYO_BASE").Rows.Count >= 2 Then
                '件数が2件以上の場合は別画面を表示して選択してもらう必要がある
                Dim ofrmSCSS020002 As frmSCSS020002
                ofrmSCSS020002 = New frmSCSS020002(g_dstData, arr)
                ofrmSCSS020002.ShowDialog()
                ofrmSCSS020002.Dispose()
                ' If the dialog leaves arr empty, the function returns "", so callers receive ""
                ' both for no data and for no choice.
                If arr.Count > 0 Then
                    strCertificationId = arr(0).ToString
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getCertificationId：終了", Nothing)
        End Try

        Return strCertificationId
    End Function

    ''' <summary>
    ''' 単位制フラグを元に単位制を返す
    ''' </summary>
    ''' <param name="p_intCreditFlg">単位制フラグ</param>
    ''' <returns>単位制</returns>
    ''' <remarks>単位制フラグを元に単位制を返す</remarks>
    Private Function getColumnTannisei(ByVal p_intCreditFlg As Integer) As String

        ' Returns "単位制" only when CheckSetValue accepts the flag and the flag equals 1; any other
        ' value gives "".
        Dim strTannisei As String = ""

        Try
            '単位制確認
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getColumnTannisei：開始", Nothing)
            'ニーズのある場合「単位制フラグ（クレジットフラグ）」を調べる
            If clsCommon.CheckSetValue(p_intCreditFlg) = True Then
                '単位制フラグ（クレジットフラグ）が1の時
                If p_intCreditFlg = "1" Then
                    strTannisei = "単位制"
                End If
            End If


        Catch ex As Exception
            '例外エラー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getColumnTannisei：終了", Nothing)
        End Try

        Return strTannisei
    End Function

    ''' <summary>
    ''' 単位制フラグが1の時、指定列の値を返す
    ''' </summary>
    ''' <param name="p_intCreditFlg">単位制フラグ</param>
    ''' <param name="p_drRow">データ行</param>
    ''' <param name="p_strColumnName">列名</param>
    ''' <returns>指定列の値</returns>
    ''' <remarks></remarks>
    Private Function CheckTannisei(ByVal p_intCreditFlg As Integer, ByVal p_drRow As DataRow, ByVal p_strColumnName As String) As String

        ' Returns "" unless the flag is 1; when it is 1, the named column is read as a string, and
        ' a missing column name throws an exception, which is rethrown.
        Dim strValue As String = ""

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CheckTannisei：開始", Nothing)
            '単位制フラグ（クレジットフラグ）が1の時
            If p_intCreditFlg = "1" Then
                strValue = p_drRow(p_strColumnName).ToString
            End If

        Catch ex As Exception
            '例外エラー
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]CheckTannisei：終了", Nothing)
        End Try

        Return strValue
    End Function

    ''' <summary>
    ''' 対象年度とデータセットからコンボボックス（処理年度）アイテムの再生成
    ''' </summary>
    ''' <param name="p_CertificationId"></param>
    ''' <remarks></remarks>
    Private Sub MakeComboShoriNendoFromJksDaityoState(ByVal p_CertificationId As String)

        ' hashNendo keeps the raw TARGET_YEAR strings in the same order as the combo items, so
        ' item index i and Tag(i) describe the same year.
        Dim hashNendo As New ArrayList
        Dim strNendo As String = ""

        Dim drList As DataRow()

        Try

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]MakeComboShoriNendoFromJksDaityoState：開始", Nothing)

            'コンボアイテム初期化
            cmbNendo.Items.Clear()
            '対象年度分を取得（該当の認定の更新処理が行われている年度の分だけ取得可能）
            drList = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_CertificationId & "'")


            '取得した年度を選択項目リストに追加
            For intCount = 0 To drList.Length - 1
                ' One combo item is added per state row of the ID, in Select order, shown as an
                ' era year through clsWarekiCommon.
                strNendo = drList(intCount).Item("TARGET_YEAR")
                cmbNendo.Items.Add(clsWarekiCommon.str2YyWareki(strNendo, clsWarekiCommon.enYearType.e03GanYaerDo))

                hashNendo.Add(strNendo)
            Next

            '取得した年度をタグにセット
            cmbNendo.Tag = hashNendo
            ' Setting SelectedIndex to 0 throws ArgumentOutOfRangeException when the ID has no
            ' state rows and the combo is empty.
            cmbNendo.SelectedIndex = 0

            ' A drop-down list stops free text, so SelectedIndex always points at a listed year
            ' with a matching Tag entry.
            cmbNendo.DropDownStyle = ComboBoxStyle.DropDownList

        Catch ex As Exception
            '例外エラー
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]MakeComboShoriNendoFromJksDaityoState：終了", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Arrays are passed in and written element by element; months whose add code is not "3", "4"
    ''' or "5" leave all three arrays unchanged at that index.
    ''' </summary>
    Private Sub getDataKasangaku(ByVal p_strCertificationId As String, _
                                 ByVal p_strTargetYear As String, _
                                 ByRef p_strKasan15() As String, _
                                 ByRef p_strKasan20() As String, _
                                 ByRef p_strKasan25() As String)

        Dim drDetail As DataRow()
        Dim drKasan As DataRow()

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getDataKasangaku：開始", Nothing)

            'データ取得
            '作成済の支給実績作成Detailデータ1件　Where 対象者ID & 対象年度
            drDetail = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                    & " AND TARGET_YEAR = '" & p_strTargetYear & "'")
            '加算作業台帳データ1件　Where 対象者ID & 対象年度
            drKasan = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'" _
                    & " AND TARGET_YEAR = '" & p_strTargetYear & "'")
            'データセット
            If drDetail.Length > 0 AndAlso drKasan.Length > 0 Then


                ' Both a detail row and an add row must exist; if either is missing, the arrays
                ' are left exactly as the caller passed them.
                For intRow = 1 To 12
                    ' Months where CheckSetValue rejects the add code are skipped, so their slots
                    ' keep their earlier value.
                    If clsCommon.CheckSetValue(drKasan(0)("KASAN_KBN_" & intRow)) = True Then

                        ' Example: KASAN_KBN_3 = "4" with ADD_AMOUNT_3 = "5000" sets
                        ' p_strKasan20(2) to "5000"; any other code leaves that month unassigned.
                        Select Case drKasan(0)("KASAN_KBN_" & intRow).ToString

                            Case "3"
                                p_strKasan15(intRow - 1) = drDetail(0)("ADD_AMOUNT_" & intRow).ToString
                            Case "4"
                                p_strKasan20(intRow - 1) = drDetail(0)("ADD_AMOUNT_" & intRow).ToString
                            Case "5"
                                p_strKasan25(intRow - 1) = drDetail(0)("ADD_AMOUNT_" & intRow).ToString
                            Case Else

                        End Select

                    End If
                Next
            End If

        Catch ex As Exception
            '例外エラー
            Throw ex
        Finally

            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]getDataKasangaku：終了", Nothing)
        End Try

    End Sub

#End Region

End Class
