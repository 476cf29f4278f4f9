''' <summary>
''' Builds the data for report No. 480. getPrintSQL_Kyotu produces the SQL whose result rows feed
''' makeTable, and getReportSyu chooses the layout file. The query selects one school's applications
''' for the processing year, with their monthly amounts for that year and the first three months of
''' the next, the earlier applications they point to, and school, founder and prefecture master
''' data. makeTable reads that result from the dataset's REPORT_TABLE and turns each source row into
''' one print row with era-format dates, ini-derived wording and formatted amounts, returning a new
''' table under the same name. It loads ini wording for whatever report
''' clsReportcommon.SelectedReport names at that moment, so that value must be set before makeTable
''' runs.
''' </summary>
Public Class clsRpt480
    ''' -----------------------------------------------------------
    ''' <summary>
    '''     帳票No480の宣言
    ''' </summary>
    ''' -----------------------------------------------------------
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"
    ''' <summary>
    ''' Public and Shared, so a change made anywhere lasts for the rest of the process and applies
    ''' to every later getReportSyu call; getReportSyu only copies it out and never changes it.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1 'デフォルト縦書き
    ''' -----------------------------------------------------------
    ''' <summary>
    '''     帳票作成方向設定処理
    ''' </summary>
    ''' <param name="ReportSyu">[OUT]帳票作成方向</param>
    ''' <param name="SelectedReport">[OUT]選択された帳票</param>
    ''' -----------------------------------------------------------
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' Assigned before any branch, so even an unrecognised school type still returns the
            ' current REPORT_TYPE.
            ReportSyu = REPORT_TYPE
            ' Codes "01" and "04" share one layout, and "02" and "03" each have their own. For any
            ' other code, including an empty string, no branch matches and SelectedReport keeps
            ' the value the caller passed in, because it is ByRef and not reset here.
            If SchoolShu = "01" Or SchoolShu = "04" Then '国立
                SelectedReport = "KokusiYoshiki48.rdlx"
            ElseIf SchoolShu = "02" Then '県立
                SelectedReport = "KenrituYoshiki48.rdlx"
            ElseIf SchoolShu = "03" Then '市区町村立
                SelectedReport = "ItirituYoshiki48.rdlx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' -----------------------------------------------------------
    ''' <summary>
    '''     帳票('REPORT_TABLE')用のデータテーブル作成処理
    ''' </summary>
    ''' <param name="dsReport">[IN]作成対象のデータセット</param>
    ''' <returns>作成対象のデータセットを作成するデータテーブル</returns>
    ''' -----------------------------------------------------------
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        ' The returned table is created fresh here. The incoming dataset is only read, even though
        ' it is passed ByRef.
        Dim rtbReport As New DataTable
        ' Holds the sixteen formatted amounts for the row being built: index 0 is the overall
        ' amount, and indexes 1 to 15 are the per-month amounts. It is cleared after each row so
        ' the indexes stay aligned with the columns.
        Dim artSikyuuUchiwake As New ArrayList
        Dim strKengen1 As String
        Dim strKengen2 As String
        Dim strWord03A As String
        Dim strWord04 As String
        Dim strDate As String
        Dim strTargetYear As String
        Dim strCbunsyo As String
        Dim strTotalAmount As String
        Dim i As Integer
        Dim k As Integer
        Dim l As Integer
        ' Everything below runs inside one Try, so a failure on any source row abandons the whole
        ' table and the exception goes to the caller.
        Try

            ' --- <<DataTable定義>> -----------------------------------------'
            'DataTable名称の設定
            rtbReport.TableName = C_REPORT_TABLE

            'DataTableの項目定義
            rtbReport.Columns.Add("WORD01", GetType(String))
            ' Rows.Add further down fills these columns by position, not by name, so this order
            ' must match its argument order exactly. There are 15 fixed columns, then
            ' TOTAL_AMOUNT_1 to 15, then KIKAN, for 31 in all.
            rtbReport.Columns.Add("WORD02", GetType(String))
            rtbReport.Columns.Add("WORD03", GetType(String))
            rtbReport.Columns.Add("WORD04", GetType(String))
            rtbReport.Columns.Add("CERTIFICATION_ID", GetType(String))
            rtbReport.Columns.Add("SETVALUE10", GetType(String))
            rtbReport.Columns.Add("SETVALUE9", GetType(String))
            rtbReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            rtbReport.Columns.Add("SCHOOL_NAME", GetType(String))
            rtbReport.Columns.Add("NAME", GetType(String))
            rtbReport.Columns.Add("CHIJI_AND_CHIJI_NAME", GetType(String))
            rtbReport.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            rtbReport.Columns.Add("SETTISYA_NAME", GetType(String))
            ' ALREADY_ALL_TOTAL receives the chosen total amount, and ALREADY_ALL_TOTAL_DETAIL
            ' receives element 0 of the amount list.
            rtbReport.Columns.Add("ALREADY_ALL_TOTAL", GetType(String))
            rtbReport.Columns.Add("ALREADY_ALL_TOTAL_DETAIL", GetType(String))
            ' TOTAL_AMOUNT_1 to 12 hold the processing year's months, and 13 to 15 hold the next
            ' year's first three months. This matches the aliases the query gives the next-year
            ' columns.
            For i = 1 To 12
                rtbReport.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
            Next
            For i = 13 To 15
                rtbReport.Columns.Add("TOTAL_AMOUNT_" & i.ToString, GetType(String))
            Next
            ' Filled from getKikanStrForReports as the final Rows.Add argument, so it must stay
            ' the last column.
            rtbReport.Columns.Add("KIKAN", GetType(String))
            ' --- <<DataTable定義>> -----------------------------------------'

            ' --- <<データセット読込み>> -----------------------------------'
            '作業領域初期化
            strKengen1 = Nothing
            ' Reset before the ini lookups. WORD01, WORD02 and WORD04 are read once and reused on
            ' every row, while WORD03 is rebuilt for each row below.
            strKengen2 = Nothing
            strWord03A = Nothing
            strWord04 = Nothing

            'iniファイルを読込む
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)

            '西暦を年号に変換する
            strTargetYear = clsWarekiCommon.str2YyWareki(dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e02GanYaer)

            'ini定数を取得する
            strKengen1 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            ' strTargetYear comes from TARGET_YEAR of the first source row only, so an empty
            ' source table makes the Rows(0) access above throw before any row is built. Every row
            ' shares this year in WORD02 and WORD03. That holds because the query limits
            ' T_STATE_MANAGE.TARGET_YEAR to the single processing year.
            strKengen2 = clsReportcommon.GetIniWord("WORD02", strTargetYear, "", "", "", "")
            strWord04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")

            Dim dtReport As DataTable = dsReport.Tables(C_REPORT_TABLE)

            '配列の初期化
            artSikyuuUchiwake = New ArrayList
            ' strDate, strCbunsyo and strTotalAmount are assigned in every branch below before
            ' use, so no value carries over from one source row to the next.
            strCbunsyo = Nothing
            strDate = Nothing
            strTotalAmount = Nothing

            'データセットのレコード分繰り返す
            For Each dr As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                ' SETVALUE5 "1" uses the earlier application linked through SETVALUE7 (the _KIKAN
                ' columns). Any other value uses the one linked through SETVALUE8 (the LAST_
                ' columns); the query admits only null or empty for that other case.
                If dr.Item("SETVALUE5").ToString = "1" Then
                    ' If the linked application has neither SETVALUE9 nor SETVALUE10, its decision
                    ' day and the certificate's CBUNSYO_NO_OK are used instead. The else branch
                    ' runs as soon as either value is present. The query's WHERE guarantees that
                    ' the linked row itself exists for this case.
                    If IsDBNull(dr.Item("LAST_SETVALUE9_KIKAN")) And IsDBNull(dr.Item("LAST_SETVALUE10_KIKAN")) Then
                        ' Dates go through CDate on their text, so the column must hold text that
                        ' parses as a date in the current culture before it is turned into era
                        ' form.
                        strDate = clsWarekiCommon.str2Wareki(CDate(dr.Item("DECIDE_DAY_KIKAN").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False)
                        strCbunsyo = dr.Item("CBUNSYO_NO_OK").ToString
                    Else
                        strDate = clsWarekiCommon.str2Wareki(CDate(dr.Item("LAST_SETVALUE9_KIKAN").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False)
                        strCbunsyo = dr.Item("LAST_SETVALUE10_KIKAN").ToString
                    End If
                Else
                    ' Same rule for the application linked through SETVALUE8: when both
                    ' LAST_SETVALUE9 and LAST_SETVALUE10 are null, DECIDE_DAY and the
                    ' certificate's CBUNSYO_NO_OK are used.
                    If IsDBNull(dr.Item("LAST_SETVALUE9")) And IsDBNull(dr.Item("LAST_SETVALUE10")) Then
                        strDate = clsWarekiCommon.str2Wareki(CDate(dr.Item("DECIDE_DAY").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False)
                        strCbunsyo = dr.Item("CBUNSYO_NO_OK").ToString
                    Else
                        strDate = clsWarekiCommon.str2Wareki(CDate(dr.Item("LAST_SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False)
                        strCbunsyo = dr.Item("LAST_SETVALUE10").ToString
                    End If
                End If
                ' WORD03 is the only wording built per row. It receives the era date, the document
                ' number and the era target year, in that argument order, from the branch chosen
                ' above.
                strWord03A = clsReportcommon.GetIniWord("WORD03", strDate, strCbunsyo, strTargetYear, "", "")

                ' Chooses the total shown in ALREADY_ALL_TOTAL. For SETVALUE5 "1" one of three
                ' sources is tried in order; otherwise BEF_ALLTOTAL2 is used when CheckSetValue
                ' accepts it, and BEF_ALLTOTAL when it does not.
                If dr.Item("SETVALUE5").ToString = "1" Then
                    ' SETVALUE6 "1" takes priority and passes START_YM to
                    ' getKiSikyugakuForReports. The final fallback calls the same helper with an
                    ' empty string instead.
                    If dr.Item("SETVALUE6").ToString = "1" Then
                        strTotalAmount = clsReportcommon.convReportDispZeroAmountComma(clsCommon.getKiSikyugakuForReports(dr, dr.Item("START_YM").ToString), False)
                    ElseIf Not String.IsNullOrEmpty(dr.Item("LAST_KIKAN_SERIAL_NUMBER_1").ToString) AndAlso Not String.IsNullOrEmpty(dr.Item("LAST_KIKAN_SERIAL_NUMBER_2").ToString) AndAlso IsNumeric(dr.Item("LAST_KIKAN_SERIAL_NUMBER_1").ToString) AndAlso IsNumeric(dr.Item("LAST_KIKAN_SERIAL_NUMBER_2").ToString) AndAlso CInt(dr.Item("LAST_KIKAN_SERIAL_NUMBER_1").ToString) > CInt(dr.Item("LAST_KIKAN_SERIAL_NUMBER_2").ToString) Then
                        strTotalAmount = clsReportcommon.convReportDispZeroAmountComma(dr.Item("KI_ALLTOTAL"), False)
                    Else
                        strTotalAmount = clsReportcommon.convReportDispZeroAmountComma(clsCommon.getKiSikyugakuForReports(dr, ""), False)
                    End If
                Else
                    ' BEF_ALLTOTAL2 comes from a LEFT JOIN and can be null. BEF_ALLTOTAL comes
                    ' from the inner-joined amount row for this application's own serial, so that
                    ' row always exists for a returned record.
                    If clsCommon.CheckSetValue(dr.Item("BEF_ALLTOTAL2")) Then
                        strTotalAmount = clsReportcommon.convReportDispZeroAmountComma(dr.Item("BEF_ALLTOTAL2"), False)
                    Else
                        strTotalAmount = clsReportcommon.convReportDispZeroAmountComma(dr.Item("BEF_ALLTOTAL"), False)
                    End If
                End If
                ' Element 0 is the overall amount, computed from SETVALUE5 and START_YM. Rows.Add
                ' places it in ALREADY_ALL_TOTAL_DETAIL.
                artSikyuuUchiwake.Add(clsReportcommon.convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr.Item("SETVALUE5").ToString, dr, dr.Item("START_YM").ToString), False))

                ' Elements 1 to 12: each month's TOTAL_AMOUNT_k is comma-formatted, then passed
                ' with JUKYU_STATE_k to ConvNullToZeroByJukyuStatus, and the result goes to
                ' cnvSikyuUchiwake together with the month index k. The amounts are consumed by
                ' position, so this loop must add exactly twelve entries in month order.
                For k = 1 To 12
                    artSikyuuUchiwake.Add(clsCommon.cnvSikyuUchiwake(dr.Item("SETVALUE5").ToString, dr.Item("START_YM").ToString, k, clsCommon.ConvNullToZeroByJukyuStatus(dr.Item("JUKYU_STATE_" & k.ToString).ToString, clsReportcommon.convReportDispAmountComma(dr.Item("TOTAL_AMOUNT_" & k.ToString).ToString, True), "", "")))
                Next

                ' Elements 13 to 15 are the next year's first three months, which the query
                ' exposes as TOTAL_AMOUNT_13 to 15 and JUKYU_STATE_13 to 15. Those come from LEFT
                ' JOINs, so they arrive as empty strings when no next-year row exists.
                For l = 13 To 15
                    artSikyuuUchiwake.Add(clsCommon.cnvSikyuUchiwake(dr.Item("SETVALUE5").ToString, dr.Item("START_YM").ToString, l, clsCommon.ConvNullToZeroByJukyuStatus(dr.Item("JUKYU_STATE_" & l.ToString).ToString, clsReportcommon.convReportDispAmountComma(dr.Item("TOTAL_AMOUNT_" & l.ToString).ToString, True), "", "")))
                Next

                'オートレポートデータセットの設定
                rtbReport.Rows.Add(strKengen1, _
                            strKengen2, _
                            strWord03A, _
                            strWord04, _
                            dr.Item("CERTIFICATION_ID").ToString, _
                            dr.Item("SETVALUE10").ToString, _
                            clsWarekiCommon.str2Wareki(CDate(dr.Item("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False), _
                            dr.Item("SCHOOL_NAME").ToString & "　" & dr.Item("NAME").ToString & " 殿", _
                            dr.Item("SCHOOL_NAME").ToString, _
                            dr.Item("NAME").ToString, _
                            dr.Item("CHIJI").ToString & "　" & dr.Item("CHIJI_NAME").ToString, _
                            dr.Item("KYOUIKU_IINKAI_NAME").ToString, _
                            dr.Item("SETTISYA_NAME").ToString, _
                            strTotalAmount, _
                            artSikyuuUchiwake.Item(0), _
                            artSikyuuUchiwake.Item(1), _
                            artSikyuuUchiwake.Item(2), _
                            artSikyuuUchiwake.Item(3), _
                            artSikyuuUchiwake.Item(4), _
                            artSikyuuUchiwake.Item(5), _
                            artSikyuuUchiwake.Item(6), _
                            artSikyuuUchiwake.Item(7), _
                            artSikyuuUchiwake.Item(8), _
                            artSikyuuUchiwake.Item(9), _
                            artSikyuuUchiwake.Item(10), _
                            artSikyuuUchiwake.Item(11), _
                            artSikyuuUchiwake.Item(12), _
                            artSikyuuUchiwake.Item(13), _
                            artSikyuuUchiwake.Item(14), _
                            artSikyuuUchiwake.Item(15), _
                            clsCommon.getKikanStrForReports(dr.Item("SETVALUE5").ToString, dr.Item("TARGET_YEAR").ToString, dr.Item("START_YM").ToString))

                ' Cleared after Rows.Add so the next source row starts again at index 0. Without
                ' this, Item(0) to Item(15) would keep returning the first row's amounts.
                artSikyuuUchiwake.Clear()
            Next
            dtReport = Nothing
        Catch ex As Exception
            Throw ex
        End Try
        ' Reached only when every source row was converted; any failure leaves through the Catch
        ' instead.
        Return rtbReport
    End Function

    ''' -----------------------------------------------------------
    '''<summary>
    '''      印刷用データ抽出処理:共通
    '''</summary>
    '''<param name="param">[IN]検索条件</param>
    '''<param name="bflg">[IN]絞込み指定フラグ</param>
    '''-----------------------------------------------------------
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder

        ' The statement is assembled line by line with AppendLine and returned as the builder
        ' itself. Every WHERE value is concatenated into the text rather than passed as a
        ' parameter.
        Dim strSQL As New System.Text.StringBuilder
        Dim i As Integer

        'データ抽出用クエリ生成
        Try
            ' makeTable reads the result by column name, so renaming an alias such as
            ' LAST_SETVALUE9_KIKAN or BEF_ALLTOTAL2 here breaks the matching dr.Item lookup there.
            ' Every select entry except the last ends with a comma.
            strSQL.AppendLine("SELECT ")
            '申請状況基本テーブル
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")

            '状態管理
            strSQL.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")

            ' The application being reported. SETVALUE5, SETVALUE6, SETVALUE9 and SETVALUE10 drive
            ' the branches and fields in makeTable.
            strSQL.AppendLine("T_SHINSEIINFO.START_YM, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE5, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE6, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            strSQL.AppendLine("T_SHINSEIINFO.SETVALUE10, ")

            strSQL.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
            ' The processing year's monthly amounts and statuses come out unaliased as
            ' TOTAL_AMOUNT_1 to 12 and JUKYU_STATE_1 to 12.
            For i = 1 To 12
                strSQL.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & i.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString & ", ")
            Next

            ' The next year's months 1 to 3 are renamed 13 to 15. For example, i = 2 yields
            ' TOTAL_AMOUNT_2 AS TOTAL_AMOUNT_14, so makeTable can treat all fifteen months as one
            ' numbered run.
            For i = 1 To 3
                strSQL.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" & i.ToString & " AS TOTAL_AMOUNT_" & (i + 12).ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" & i.ToString & " AS JUKYU_STATE_" & (i + 12).ToString & ", ")
            Next

            ' Both earlier applications are T_SHINSEIINFO under different join aliases. Their
            ' DECIDE_DAY, SETVALUE9 and SETVALUE10 are therefore aliased apart so the result
            ' columns do not clash.
            strSQL.AppendLine("T_SHINSEIINFO_LAST.DECIDE_DAY, ")
            strSQL.AppendLine("T_SHINSEIINFO_LAST.SETVALUE9 AS LAST_SETVALUE9, ")
            strSQL.AppendLine("T_SHINSEIINFO_LAST.SETVALUE10 AS LAST_SETVALUE10, ")
            strSQL.AppendLine("T_SHINSEIINFO_LAST_KIKAN.DECIDE_DAY AS DECIDE_DAY_KIKAN, ")
            strSQL.AppendLine("T_SHINSEIINFO_LAST_KIKAN.SETVALUE9 AS LAST_SETVALUE9_KIKAN, ")
            strSQL.AppendLine("T_SHINSEIINFO_LAST_KIKAN.SETVALUE10 AS LAST_SETVALUE10_KIKAN, ")
            ' BEF_ALLTOTAL2 comes from the LAST_KINGAKU subquery below. BEF_ALLTOTAL comes from
            ' the amount row joined on this application's own serial number.
            strSQL.AppendLine("LAST_KINGAKU.ALL_TOTAL AS BEF_ALLTOTAL2, ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.ALL_TOTAL AS BEF_ALLTOTAL, ")

            ' KI_TOTAL_AMOUNT_1 to 15 come from the LAST_KIKAN_KINGAKU subquery, which already
            ' applies the same numbering of 1 to 12 plus next-year 13 to 15.
            For i = 1 To 15
                strSQL.AppendLine("LAST_KIKAN_KINGAKU.KI_TOTAL_AMOUNT_" & i.ToString & ", ")
            Next
            ' The two subquery serial numbers are renamed _1 and _2 so that makeTable can compare
            ' the detail-table serial with the amount-table serial.
            strSQL.AppendLine("LAST_KIKAN_KINGAKU.SERIAL_NUMBER AS LAST_KIKAN_SERIAL_NUMBER_1, ")
            strSQL.AppendLine("LAST_KIKAN_KINGAKU_2.KI_ALLTOTAL, ")
            strSQL.AppendLine("LAST_KIKAN_KINGAKU_2.SERIAL_NUMBER AS LAST_KIKAN_SERIAL_NUMBER_2, ")
            '都道府県マスタ
            strSQL.AppendLine("M_TDFK.TDFK_NAME, ")
            strSQL.AppendLine("M_TDFK.CHIJI, ")
            strSQL.AppendLine("M_TDFK.CHIJI_NAME, ")
            strSQL.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            strSQL.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")

            '設置者マスタ
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            strSQL.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            '学校マスタ
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            strSQL.AppendLine("M_SCHOOL.DAIHYOSYA, ")

            'コードマスタ
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            ' Last select entry, so it has no trailing comma. Both code-name columns carry the
            ' same name, CODE_NAME.
            strSQL.AppendLine("M_CODE_2.CODE_NAME ")

            '申請状況基本テーブルから
            strSQL.AppendLine("FROM ")
            ' Twenty opening parentheses, one for each of the twenty joins closed below by a lone
            ' ") " line. The last join, LAST_KIKAN_KINGAKU_2, is not closed. Adding or removing a
            ' join means changing this count to match.
            strSQL.AppendLine("(((((((((((((((((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")

            'データ出力対象の申請
            strSQL.AppendLine("INNER JOIN T_SHINSEIINFO ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine(") ")

            '申請に対応する直前の交付決定後金額情報
            strSQL.AppendLine("INNER JOIN T_SHINSEIINFO_BEF_KINGAKU ")
            ' Inner join, so an application with no amount row for its own serial in the
            ' processing year is left out of the report entirely.
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") ")

            '申請に対応する出力対象の収入
            strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            ' Supplies the KASAN_KBN and KIKAN_KBN values tested in the WHERE. Applications
            ' without a matching income row are excluded.
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")

            '第７機能状態管理テーブル
            strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
            ' Links the application to its school-level state row through SCHOOL_SERIAL_NUMBER.
            ' That row carries the prefecture, school, course and year used as filters, and the
            ' TARGET_YEAR read by makeTable.
            strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")

            '学校マスタ
            strSQL.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
            ' School, founder and prefecture masters are read from MASTERDB with inner joins, and
            ' the founder and prefecture are reached through the school's keys. A school missing
            ' from any of these masters therefore yields no rows.
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
            strSQL.AppendLine(") ")

            '設置者マスタ
            strSQL.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            strSQL.AppendLine(") ")

            '都道府県マスタ
            strSQL.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            strSQL.AppendLine(") ")

            'コードマスタ
            strSQL.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
            ' Course codes are matched in category '0005' and school-type codes in category
            ' '0007'. A code absent from its category drops the row, because both are inner joins.
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
            strSQL.AppendLine(") ")

            '第7状況詳細テーブル
            strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            ' LEFT JOINs keep the application even without detail or status rows. The missing
            ' columns arrive as DBNull, which makeTable's ToString calls turn into empty strings.
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") ")

            'T_JKSDAITYO_STATEテーブル
            strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") ")
            '第7状況詳細テーブル
            strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
            ' Next-year rows are found by adding 1 to the processing year, so for processing year
            ' N these two joins read year N+1.
            strSQL.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
            strSQL.AppendLine(") ")

            'T_JKSDAITYO_STATEテーブル
            strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
            strSQL.AppendLine(") ")

            '1つ前のT_SHINSEIINFOテーブル(LAST)
            strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            ' The earlier application whose serial number equals this one's SETVALUE8 under the
            ' same certificate. Its existence and year are checked in the final WHERE for the
            ' empty-SETVALUE5 case.
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            '第７機能状態管理テーブル
            strSQL.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
            strSQL.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")

            'T_SHINSEIINFO_LAST_KIKAN
            strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
            ' The earlier application referenced by SETVALUE7, with its income and state rows. The
            ' final WHERE uses these for the SETVALUE5 '1' case, including the KIKAN_KBN
            ' comparison.
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
            strSQL.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")

            '第７機能状態管理テーブル
            strSQL.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
            strSQL.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")

            'LAST_KINGAKU
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("BEF.CERTIFICATION_ID, ")
            strSQL.AppendLine("BEF.ALL_TOTAL ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU AS BEF ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            strSQL.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("MAX(T_SHINSEIINFO.SETVALUE8) AS SETVALUE8 ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(( ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            ' The inner join to T_SHINSEIINFO_LAST counts only applications whose SETVALUE8 points
            ' at an existing row, so an unlinked application cannot raise the maximum.
            strSQL.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' The filter values come from param(0) to param(3), in this order. Single quotes are
            ' doubled, so a value such as A'B becomes A''B inside its literal. The same filter
            ' block appears in all three subqueries and in the outer WHERE, so any change must be
            ' made in all four.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")

            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")

            '前提処理年度（第7）は常に必須
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            ' param(4) is read only when bflg is True. The list may hold just four items when the
            ' flag is False, but with True it needs a fifth, or the index access throws.
            If bflg = True Then
                '設置者基本データ情報が指定された場合のみ
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            End If
            ' Only applications with APPLY_KUBUN '04', STATUS '2' and KASAN_KBN from '2' to '5'
            ' count toward the maximum.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")

            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS last_shinsei ")
            strSQL.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            ' The comparison is strictly greater, so an amount row with the same serial as the
            ' SETVALUE8 target is never the one chosen.
            strSQL.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE8) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS BEF_MIN ")
            strSQL.AppendLine("ON (BEF.CERTIFICATION_ID=BEF_MIN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (BEF.SERIAL_NUMBER=BEF_MIN.SERIAL_NUMBER) ")
            strSQL.AppendLine(") AS LAST_KINGAKU ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KINGAKU.CERTIFICATION_ID) ")
            strSQL.AppendLine(") ")
            'LAST_KIKAN_KINGAKU
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            For i = 1 To 12
                strSQL.AppendLine("LAST_DTL.TOTAL_AMOUNT_" & i.ToString & " AS KI_TOTAL_AMOUNT_" & i.ToString & ", ")
            Next
            For i = 1 To 3
                strSQL.AppendLine("LAST_DTL_NEXT.TOTAL_AMOUNT_" & i.ToString & " AS KI_TOTAL_AMOUNT_" & (i + 12).ToString & ", ")
            Next
            strSQL.AppendLine("LAST_KIKAN_DTL.SERIAL_NUMBER, ")
            strSQL.AppendLine("LAST_KIKAN_DTL.CERTIFICATION_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID, ")
            strSQL.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU_DTL.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("MAX(T_SHINSEIINFO.SETVALUE7) AS SETVALUE7 ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(( ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")

            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")

            '前提処理年度（第7）は常に必須
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                '設置者基本データ情報が指定された場合のみ
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS last_shinsei ")
            strSQL.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU_DTL.SERIAL_NUMBER > last_shinsei.SETVALUE7) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU_DTL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS LAST_KIKAN_DTL ")
            ' Both are LEFT JOINs, so a missing next-year detail row leaves KI_TOTAL_AMOUNT_13 to
            ' 15 null while the first twelve are still returned.
            strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU_DTL AS LAST_DTL ")
            strSQL.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=LAST_DTL.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=LAST_DTL.SERIAL_NUMBER) ")
            strSQL.AppendLine("AND ((LAST_DTL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU_DTL AS LAST_DTL_NEXT ")
            strSQL.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=LAST_DTL_NEXT.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=LAST_DTL_NEXT.SERIAL_NUMBER) ")
            strSQL.AppendLine("AND ((LAST_DTL_NEXT.TARGET_YEAR)='" & (clsDefine._intShoriNendo + 1) & "') ")
            strSQL.AppendLine(") AS LAST_KIKAN_KINGAKU ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KIKAN_KINGAKU.CERTIFICATION_ID) ")
            strSQL.AppendLine(") ")

            'LAST_KIKAN_KINGAKU2
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("BEF_KI.ALL_TOTAL AS KI_ALLTOTAL, ")
            strSQL.AppendLine("LAST_KIKAN_DTL.SERIAL_NUMBER, ")
            strSQL.AppendLine("LAST_KIKAN_DTL.CERTIFICATION_ID ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            strSQL.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("MAX(T_SHINSEIINFO.SETVALUE7) AS SETVALUE7 ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("(( ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("INNER JOIN T_STATE_MANAGE ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")

            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")

            '前提処理年度（第7）は常に必須
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                '設置者基本データ情報が指定された場合のみ
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS last_shinsei ")
            strSQL.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE7) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            strSQL.AppendLine(") AS LAST_KIKAN_DTL ")
            strSQL.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU AS BEF_KI ")
            strSQL.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=BEF_KI.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=BEF_KI.SERIAL_NUMBER) ")
            strSQL.AppendLine("AND ((BEF_KI.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") AS LAST_KIKAN_KINGAKU_2 ")
            ' Final join, with no closing parenthesis of its own. The twenty opened in the FROM
            ' clause are all closed by this point.
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KIKAN_KINGAKU_2.CERTIFICATION_ID) ")
            ' The outer filter repeats the school, year and optional serial conditions used in the
            ' subqueries, and keeps only applications with APPLY_KUBUN '04' and STATUS '2'.
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")

            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")

            '前提処理年度（第7）は常に必須
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                '設置者基本データ情報が指定された場合のみ
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4).ToString.Replace("'", "''") & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("( ")
            ' An application qualifies in one of two ways. Either SETVALUE5 is null or empty and
            ' the SETVALUE8-linked application's state row is in the processing year, or SETVALUE5
            ' is '1' and the SETVALUE7-linked application is in that year with the same KIKAN_KBN.
            ' Any other SETVALUE5 value is excluded, which is why makeTable only distinguishes '1'
            ' from the rest.
            strSQL.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
            ' Testing a LEFT-joined column in the WHERE removes rows where the link is missing.
            ' Together with IS NOT NULL, this requires an existing link in the same processing
            ' year.
            strSQL.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("OR ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            strSQL.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            strSQL.AppendLine(") ")
            strSQL.AppendLine(") ")

            ' Rows come out grouped by state serial number and then by certificate, and makeTable
            ' writes them in this order.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
        Catch ex As Exception
            Throw ex
        End Try
        Return strSQL
    End Function
End Class
