' Builds the data and page text for one school's year report, both as SQL text and as an in-memory
' table. getReportSyu picks the layout file from the school-type code, and getPrintSQL_Header and
' getPrintSQL build the SELECT statements from param1 and _intShoriNendo. editRecord turns the
' fetched REPORT_TABLE rows into the all-string REPORT_TABLE_CNV table. createHeader and
' createFooter write the first row of their tables into named controls of srReport. The SQL
' builders alias columns to the exact names editRecord and createFooter read, so a column renamed
' on one side must be renamed on the other.
Option Explicit On

''' <summary>
''' Every member is Shared, so callers use the class without an instance and all of them read the
''' same REPORT_TYPE, srReport and _intShoriNendo.
''' </summary>
Public Class clsRpt431

#Region "メンバー変数/定数"

    ''' <summary>
    ''' Name of the table editRecord adds to the caller's DataSet. DataTableCollection rejects a
    ''' second table with the same name, so running editRecord twice on one DataSet throws before
    ''' any rows are built.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' Public and Shared, so any code can change it for the whole process; getReportSyu hands back
    ''' whatever value it holds at call time, 0 unless something else has set it.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

#End Region

#Region "レポート印刷用メソッド"

    '------------------------------------------------------------------------------
    'メソッド名 getReportSyu
    'パラメータ:ReportSyu:レポート種別、SelectedReport:選択レポート、SchoolShu:学校種別
    '戻り値   : なし
    '機能概要 : 選択レポート、レポート種別を選択するメソッドです
    '------------------------------------------------------------------------------
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, _
                                   ByRef SelectedReport As String, _
                                    ByVal SchoolShu As String)

        Try
            ' The report type is copied from REPORT_TYPE whatever the school type is, so this
            ' value never depends on SchoolShu.
            ReportSyu = REPORT_TYPE
            '国私(複一人)
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout. Any other code, including an empty string,
                ' leaves SelectedReport as the caller passed it, because it is ByRef and no branch
                ' assigns it.
                SelectedReport = "KokusiYoshiki43-1.rpx"
            ElseIf SchoolShu = "02" Then
                '県立(複同居)
                SelectedReport = "KenrituYoshiki43-1.rpx"
            ElseIf SchoolShu = "03" Then
                '市立(単一人)
                SelectedReport = "ItirituYoshiki43-1.rpx"
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '------------------------------------------------------------------------------
    'メソッド名 createHeader
    'パラメータ: dsReportHeader：ヘッダー情報
    '戻り値   : なし
    '機能概要 : ヘッダーを作成するメソッド
    '------------------------------------------------------------------------------
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)

        Try
            ' Items are added in a fixed order, and the indexes 0, 1 and 2 below depend on that
            ' order.
            Dim ArrlistTextBox As ArrayList = New ArrayList
            ' Only the first row of HEADER_TABLE is used, and an empty table makes Rows(0) throw.
            ' SETTISYA_NAME and SCHOOL_NAME are the two columns getPrintSQL_Header selects; its
            ' DISTINCT can return more than one row, and any rows after the first are ignored
            ' here.
            ArrlistTextBox.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SETTISYA_NAME").ToString)
            ArrlistTextBox.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)
            ' The year text comes from _intShoriNendo, not from the DataSet, so it shows the same
            ' year value the SQL builders put in their TARGET_YEAR filters.
            ArrlistTextBox.Add(clsWarekiCommon.str2YyWareki(_intShoriNendo, clsWarekiCommon.enYearType.e03GanYaerDo))

            'ヘッダー文字列設定
            CType(srReport.Sections("PageHeader").Controls("TextBox1"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(0).ToString '設置団体名
            ' Each CType needs the named control to exist in PageHeader with exactly this type; a
            ' missing control or a different control type makes the assignment throw instead of
            ' skipping the field.
            CType(srReport.Sections("PageHeader").Controls("TextBox2"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(1).ToString '学校名
            ' Label1 is cast to Label rather than TextBox, so this field must stay a Label in the
            ' layout.
            CType(srReport.Sections("PageHeader").Controls("Label1"), _
                GrapeCity.ActiveReports.SectionReportModel.Label).Text = ArrlistTextBox.Item(2).ToString '交付決定年度

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '------------------------------------------------------------------------------
    'メソッド名 editRecord
    'パラメータ: dsReport：データセット
    '戻り値   : なし
    '機能概要 : 帳票出力用データテーブルを作成、データ設定を行うメソッド
    '------------------------------------------------------------------------------
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        ' Per-row integer copies of the five CHENGE_DECIDE_* totals, which come from the T_JISSEKI
        ' side of getPrintSQL. Each one is left at 0 when CheckSetValue rejects the source value.
        Dim base_sum As Integer
        Dim addA_sum As Integer
        Dim addB_sum As Integer
        Dim addC_sum As Integer
        Dim sum As Integer

        ' Per-row integer copies of the five DECIDE_* totals, which come from the T_KOUFU_MAX side
        ' of getPrintSQL. The DIFF columns are the first set minus these.
        Dim decide_base_sum As Integer
        Dim decideA_sum As Integer
        Dim decideB_sum As Integer
        Dim decideC_sum As Integer
        Dim decide_sum As Integer

        Try
            base_sum = 0
            addA_sum = 0
            addB_sum = 0
            addC_sum = 0
            sum = 0

            decide_base_sum = 0
            decideA_sum = 0
            decideB_sum = 0
            decideC_sum = 0
            decide_sum = 0

            '帳票クエリーテーブル生成
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            '生成テーブルにスキーマ作成
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String))
            ' Every column is typed String, so amounts are stored already formatted and the layout
            ' does no numeric formatting of its own.
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String))

            '増加額（H25統計）⇒　変更額
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL1", GetType(String))
            ' The CHENGE_TOTAL columns show the CHENGE_DECIDE_* sums as they arrive. The DIFF
            ' columns below show those sums minus the DECIDE_* sums.
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL2", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL3", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_TOTAL4", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("CHENGE_GRANND_TOTAL", GetType(String))

            '数値比較して出力する列項目の計を行う
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL1", GetType(String))
            ' Each DIFF value is computed in the row loop after CheckSetValue has replaced
            ' unusable source values with 0.
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL2", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL3", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_TOTAL4", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("DIFF_GRANND_TOTAL", GetType(String))

            ' Builds twelve groups of five columns, "1MONTH_1" through "12MONTH_5", which is 60
            ' columns. In the row loop, slot 1 gets the base amount, slots 2 to 4 get additions A,
            ' B and C, and slot 5 gets the month sum. With the 11 columns above and the 5 TOTAL
            ' columns below, the table has 81 columns.
            For i = 1 To 12

                For j = 1 To 5
                    dsReport.Tables(C_REPORT_TABLE).Columns.Add(i.ToString & "MONTH_" & j.ToString, GetType(String))
                Next
            Next

            '確定＝⇒決定
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL1", GetType(String))
            ' TOTAL1 to TOTAL4 and GRANND_TOTAL hold the DECIDE_* sums that getPrintSQL takes from
            ' T_KOUFU_MAX.
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL2", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL3", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL4", GetType(String))
            dsReport.Tables(C_REPORT_TABLE).Columns.Add("GRANND_TOTAL", GetType(String))


            'レポート作成用テーブル編集
            Dim rowIdx As Integer = 0
            ' rowIdx always equals the index of the row just added, because this table was created
            ' empty a few steps earlier and every pass adds exactly one row and then increments
            ' rowIdx.
            With dsReport.Tables(C_REPORT_TABLE)

                '取得したレコードセット分の印刷レコード作成
                For Each dr As DataRow In dsReport.Tables("REPORT_TABLE").Rows

                    'データ設定
                    .Rows.Add()
                    ' The raw value is stored, and the String column converts it. NAME is
                    ' stringified first, so DBNull there becomes an empty string.
                    .Rows(rowIdx)("CERTIFICATION_ID") = dr("CERTIFICATION_ID")
                    .Rows(rowIdx)("NAME") = dr("NAME").ToString
                    ' Fee, reduction and planned payment go through convReportDispAmount with
                    ' True. The monthly and total amounts below use convReportDispZeroAmountComma
                    ' instead.
                    .Rows(rowIdx)("FEES_CNV") = convReportDispAmount(dr("FEES"), True)
                    .Rows(rowIdx)("REDUCE_AMOUNT_CNV") = convReportDispAmount(dr("REDUCE_AMOUNT"), True)
                    ' In the twelve-month loop that follows, values read from source columns with
                    ' suffix i are written to the target columns named by funcGetMonth(i).
                    ' funcGetMonth must return 1 to 12 for each i, or the column lookup throws.
                    ' Every slot goes through ConvNullToZeroByJukyuStatus with that month's
                    ' JUKYU_STATE value. Additions A, B and C also pass the month's KASAN_KBN and
                    ' the codes "3", "4" and "5", while the base and sum slots pass two empty
                    ' strings.
                    .Rows(rowIdx)("PLAN_PAY_AMOUNT_CNV") = convReportDispAmount(dr("PLAN_PAY_AMOUNT"), True)


                    '年間１２か月分の設定をする。
                    For i = 1 To 12
                        '暫定で実績のみの対応 確定額なし
                        .Rows(rowIdx)(funcGetMonth(i).ToString & "MONTH_1") = ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, _
                                                                                                        convReportDispZeroAmountComma(dr("BASE_" & i.ToString), True), _
                                                                                                        "", _
                                                                                                        "")
                        '加算額A設定
                        .Rows(rowIdx)(funcGetMonth(i).ToString & "MONTH_2") = ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, _
                                                                                              convReportDispZeroAmountComma(dr("ADDA_" & i.ToString), True), _
                                                                                              dr("KASAN_KBN_" & i.ToString).ToString, _
                                                                                              "3")
                        '加算額B設定
                        .Rows(rowIdx)(funcGetMonth(i).ToString & "MONTH_3") = ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, _
                                                          convReportDispZeroAmountComma(dr("ADDB_" & i.ToString), True), _
                                                          dr("KASAN_KBN_" & i.ToString).ToString, _
                                                          "4")
                        '加算額C設定
                        .Rows(rowIdx)(funcGetMonth(i).ToString & "MONTH_4") = ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, _
                                                          convReportDispZeroAmountComma(dr("ADDC_" & i.ToString), True), _
                                                          dr("KASAN_KBN_" & i.ToString).ToString, _
                                                          "5")
                        '月計設定
                        '実績項目に値を持っている場合、月計の値を表示
                        .Rows(rowIdx)(funcGetMonth(i).ToString & "MONTH_5") = ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" & i.ToString).ToString, _
                                                                                              convReportDispZeroAmountComma(dr("SUM_" & i.ToString), True), _
                                                                                              "", _
                                                                                              "")
                    Next

                    '実績の合計設定

                    '基本額
                    .Rows(rowIdx)("CHENGE_TOTAL1") = convReportDispZeroAmountComma(dr("CHENGE_DECIDE_BASE_SUM"), False)
                    '加算額A
                    .Rows(rowIdx)("CHENGE_TOTAL2") = convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDA_SUM"), False)
                    '加算額B
                    .Rows(rowIdx)("CHENGE_TOTAL3") = convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDB_SUM"), False)
                    '加算額C
                    .Rows(rowIdx)("CHENGE_TOTAL4") = convReportDispZeroAmountComma(dr("CHENGE_DECIDE_ADDC_SUM"), False)
                    '月計
                    .Rows(rowIdx)("CHENGE_GRANND_TOTAL") = convReportDispZeroAmountComma(dr("CHENGE_DECIDE_SUM"), False)




                    '決定額の合計設定
                    '基本額
                    .Rows(rowIdx)("TOTAL1") = convReportDispZeroAmountComma(dr("DECIDE_BASE_SUM"), False)
                    '加算額A
                    .Rows(rowIdx)("TOTAL2") = convReportDispZeroAmountComma(dr("DECIDE_ADDA_SUM"), False)
                    '加算額B
                    .Rows(rowIdx)("TOTAL3") = convReportDispZeroAmountComma(dr("DECIDE_ADDB_SUM"), False)
                    '加算額C
                    .Rows(rowIdx)("TOTAL4") = convReportDispZeroAmountComma(dr("DECIDE_ADDC_SUM"), False)
                    '月計
                    .Rows(rowIdx)("GRANND_TOTAL") = convReportDispZeroAmountComma(dr("DECIDE_SUM"), False)

                    '初期化
                    base_sum = 0
                    ' All ten values are reset for each source row. Otherwise a field that fails
                    ' CheckSetValue would carry the previous person's amount into this person's
                    ' DIFF columns.
                    addA_sum = 0
                    addB_sum = 0
                    addC_sum = 0
                    sum = 0

                    decide_base_sum = 0
                    decideA_sum = 0
                    decideB_sum = 0
                    decideC_sum = 0
                    decide_sum = 0

                    '数値比較して出力する列項目の計を行う
                    '実績項目値のセット
                    '基本額
                    If CheckSetValue(dr("CHENGE_DECIDE_BASE_SUM")) Then
                        ' CheckSetValue decides whether the field is converted at all. CInt rounds
                        ' a fractional value to the nearest even integer and throws
                        ' OverflowException outside the Int32 range, and that exception is
                        ' rethrown by the Catch.
                        base_sum = CInt(dr("CHENGE_DECIDE_BASE_SUM"))
                    End If

                    '加算額A
                    If CheckSetValue(dr("CHENGE_DECIDE_ADDA_SUM")) Then
                        addA_sum = CInt(dr("CHENGE_DECIDE_ADDA_SUM"))
                    End If

                    '加算額B
                    If CheckSetValue(dr("CHENGE_DECIDE_ADDB_SUM")) Then
                        addB_sum = CInt(dr("CHENGE_DECIDE_ADDB_SUM"))
                    End If

                    '加算額C
                    If CheckSetValue(dr("CHENGE_DECIDE_ADDC_SUM")) Then
                        addC_sum = CInt(dr("CHENGE_DECIDE_ADDC_SUM"))
                    End If

                    '月計
                    If CheckSetValue(dr("CHENGE_DECIDE_SUM")) Then
                        ' CHENGE_DECIDE_SUM becomes the minuend of DIFF_GRANND_TOTAL. It is taken
                        ' from its own column, not added up from the four parts, so the grand
                        ' difference may not equal the sum of the four part differences.
                        sum = CInt(dr("CHENGE_DECIDE_SUM"))
                    End If

                    '確定項目値のセット
                    '基本額
                    If CheckSetValue(dr("DECIDE_BASE_SUM")) Then
                        ' Values from the T_KOUFU_MAX side are read the same way. If that LEFT
                        ' JOIN matched nothing, CheckSetValue decides whether the null becomes 0
                        ' here.
                        decide_base_sum = CInt(dr("DECIDE_BASE_SUM"))
                    End If

                    '加算額A
                    If CheckSetValue(dr("DECIDE_ADDA_SUM")) Then
                        decideA_sum = CInt(dr("DECIDE_ADDA_SUM"))
                    End If

                    '加算額B
                    If CheckSetValue(dr("DECIDE_ADDB_SUM")) Then
                        decideB_sum = CInt(dr("DECIDE_ADDB_SUM"))
                    End If

                    '加算額C
                    If CheckSetValue(dr("DECIDE_ADDC_SUM")) Then
                        decideC_sum = CInt(dr("DECIDE_ADDC_SUM"))
                    End If

                    '月計
                    If CheckSetValue(dr("DECIDE_SUM")) Then
                        ' The subtractions that follow use these pairs. For example,
                        ' CHENGE_DECIDE_BASE_SUM 120000 and DECIDE_BASE_SUM 100000 give
                        ' DIFF_TOTAL1 20000. If DECIDE_BASE_SUM fails CheckSetValue, the result is
                        ' 120000 - 0 = 120000. Swapping the values gives -20000, which is passed
                        ' as a negative integer to convReportDispZeroAmountComma.
                        decide_sum = CInt(dr("DECIDE_SUM"))
                    End If


                    '実績項目と確定項目の差異額をセット

                    '基本額
                    .Rows(rowIdx)("DIFF_TOTAL1") = convReportDispZeroAmountComma(base_sum - decide_base_sum, False)
                    '加算額A
                    .Rows(rowIdx)("DIFF_TOTAL2") = convReportDispZeroAmountComma(addA_sum - decideA_sum, False)
                    '加算額B
                    .Rows(rowIdx)("DIFF_TOTAL3") = convReportDispZeroAmountComma(addB_sum - decideB_sum, False)
                    '加算額C
                    .Rows(rowIdx)("DIFF_TOTAL4") = convReportDispZeroAmountComma(addC_sum - decideC_sum, False)
                    '月計
                    .Rows(rowIdx)("DIFF_GRANND_TOTAL") = convReportDispZeroAmountComma(sum - decide_sum, False)

                    '備考は実績項目から取得
                    .Rows(rowIdx)("BIKOU") = dr("BIKOU")


                    '行番号更新
                    rowIdx += 1
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '------------------------------------------------------------------------------
    'メソッド名 createFooter
    'パラメータ: p_dsReport：データセット
    '戻り値   : なし
    '機能概要 : フッダ部を出力するメソッド
    '------------------------------------------------------------------------------
    Public Shared Sub createFooter(ByVal p_dsReport As DataSet)

        Try
            ' Items are added in the order TextBox115 to TextBox119 read them, so indexes 0 to 4
            ' must stay aligned with the additions below.
            Dim ArrlistTextBox As ArrayList = New ArrayList
            ' Decimal is used so the sum of the two amounts is not limited to the Integer range
            ' that editRecord uses.
            Dim kanendo_total As Decimal = 0

            '増加額の合計（デフォルト 未入力の場合 0円)
            kanendo_total = CDec(convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("JISSEIKI_AMOUNT"))) _
                                   + CDec(convNullToZero(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU")))

            ' Every footer value comes from the first row of REPORT_TABLE, so an empty table
            ' throws here. STUDENT_CNT has the counter suffix appended directly, without any
            ' amount formatting.
            ArrlistTextBox.Add(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("STUDENT_CNT") & "人")      '異動後の月集計対象実人数
            ' JISSEIKI_AMOUNT and KANENDO_APPLY_KINGAKU are aliased in getPrintSQL from
            ' T_JISSEIKIINFO and T_KANENDO_SIKYU_INFO. They are raw here, while kanendo_total used
            ' convNullToZero copies of them.
            ArrlistTextBox.Add(convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("JISSEIKI_AMOUNT"), True))  '月集計額
            ArrlistTextBox.Add(convReportDispAmount(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_APPLY_KINGAKU"), True))                  '初回交付申請額
            ' The total is the sum built above. For example, JISSEIKI_AMOUNT 300000 and
            ' KANENDO_APPLY_KINGAKU 50000 give kanendo_total 350000, which is then formatted by
            ' convReportDispAmount.
            ArrlistTextBox.Add(convReportDispAmount(kanendo_total, True))     '増減額

            ' KANENDO_BIKOU is stringified first, so DBNull reaches GetSplitMultiLineText as an
            ' empty string. The numeric arguments 38 and 130, the flag True and the empty string
            ' are passed to it unchanged.
            ArrlistTextBox.Add(GetSplitMultiLineText(p_dsReport.Tables("REPORT_TABLE").Rows(0).Item("KANENDO_BIKOU").ToString, _
                                                      38, 130, True, ""))  '備考

            ' The footer controls live in the section named ReportFooter1. Each must exist there
            ' as a TextBox, or the CType or the lookup throws.
            CType(srReport.Sections("ReportFooter1").Controls("TextBox115"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(0).ToString    '年間正規の月集計に係る年間対象実人数
            CType(srReport.Sections("ReportFooter1").Controls("TextBox116"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(1).ToString    '年間正規の月集計額
            CType(srReport.Sections("ReportFooter1").Controls("TextBox117"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(2).ToString    '初回交付申請額
            CType(srReport.Sections("ReportFooter1").Controls("TextBox118"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(3).ToString    '増減額
            ' The remarks text goes in last, at list index 4.
            CType(srReport.Sections("ReportFooter1").Controls("TextBox119"), _
                GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = ArrlistTextBox.Item(4).ToString    '備考

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "帳票用SQL発行"
    '------------------------------------------------------------------------------
    'メソッド名 getPrintSQL_Header
    'パラメータ:param:都道府県ID,学校種別,家庭種別,交付基準額上限,設置区分,学校ID,年数,課程,サーバー名,データベース名,セキュリティ区分,交付順序,改訂区分
    '戻り値   : SQL条件
    '機能概要 : 帳票印刷用のSQLを作成、データの取得する関数です
    '------------------------------------------------------------------------------
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder

        Try
            ' Only builds and returns the SQL text. Running it, and choosing the connection, is up
            ' to the caller.
            Dim strSQL As New System.Text.StringBuilder

            ' Only the school and installer names are selected, so DISTINCT collapses the
            ' per-person rows of the joins into one row per name pair. createHeader then reads
            ' only the first row.
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME ")
            strSQL.AppendLine("FROM ")
            ' Each join is closed by its own parenthesis. The three opening ones here match the
            ' closings after M_SCHOOL, M_SCL_SETTISYA and the T_JISSEKI subquery, so adding a join
            ' here also means adding a parenthesis.
            strSQL.AppendLine("((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            ' Master tables are qualified with MASTERDB and aliased back to their plain names, so
            ' the ON and SELECT parts can refer to them unqualified.
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            ' The installer row is matched on three keys: prefecture, installer kind and installer
            ' ID.
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            ' LEFT JOIN keeps each base ledger row even without a matching T_JISSEKI record. The
            ' final WHERE then drops rows that have neither a T_JISSEKI nor a T_KOUFU_MAX match.
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TDFK_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.COURSE, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            ' Adds four amount columns for each of twelve months, 48 in all. This list matches the
            ' one in getPrintSQL's inner query.
            For i = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            For i = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU ")
            strSQL.AppendLine("FROM ")
            ' Five opening parentheses for the five joins that are closed before the final
            ' T_KOJINKOUFUGOKEIINFO join, which needs none.
            strSQL.AppendLine("((((( ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            ' The school-level state row is linked to applications through SCHOOL_SERIAL_NUMBER,
            ' not SERIAL_NUMBER.
            strSQL.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JISSEIKIINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            ' Only determination records with APPLY_TIMES '0' take part in T_JISSEKI.
            strSQL.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            ' The carry-over payment table is also limited to APPLY_TIMES '0', so the school's
            ' amounts come from a single row of it.
            strSQL.AppendLine("AND ((T_KANENDO_SIKYU_INFO.APPLY_TIMES)='0')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            ' The determination record's SERIAL_NUMBER is matched against the personal grant
            ' table's APPLY_TIMES column.
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            ' Each value from param1 is quoted as a string literal, with any single quote doubled
            ' so it stays inside the literal. For example, a value a'b is written as 'a''b'.
            ' Indexes 0 to 3 give prefecture, school type, school ID and course.
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            ' The processing year is concatenated as is between quotes, with no quote doubling.
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
            'パラメータ
            If bflg Then
                ' With bflg True, only the state row whose SERIAL_NUMBER equals param1(4) is used.
                ' With False, every serial number for the school and year is kept.
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "')  ")
            End If
            ' Only applications with APPLY_KUBUN '10' feed T_JISSEKI.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine(")) AS T_JISSEKI ")
            ' The subquery result is joined back to the base ledger by certification ID alone.
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            ' T_KOUFU_MAX gives each person's decided sums from the grant application at the
            ' school's highest APPLY_TIMES for the year.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            ' T_KOUFUINFO and T_KAKUTEIRECORD are paired on year and APPLY_TIMES only. The school
            ' filter is in the MAX subquery and in the outer ON.
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(")
            ' The scalar subquery filters on the school's keys and groups by those same keys, so
            ' it returns at most one row. If the school has APPLY_TIMES 0, 1 and 2, only rows with
            ' 2 are kept. If it has none, the equality is never true and T_KOUFU_MAX is empty.
            strSQL.AppendLine("(T_KOUFUINFO.APPLY_TIMES) = ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("MAX(T_KOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_KOUFUINFO.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.TARGET_YEAR)='" & _intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR ")
            strSQL.AppendLine(")) ")
            strSQL.AppendLine(") AS T_KOUFU_MAX ")
            ' The match needs both the same certification ID and the same prefecture, school type,
            ' school, course and year values as the T_JISSEKI row.
            strSQL.AppendLine("ON  (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_MAX.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.TDFK_ID = T_KOUFU_MAX.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_SYU = T_KOUFU_MAX.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_ID = T_KOUFU_MAX.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.COURSE = T_KOUFU_MAX.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEKI.TARGET_YEAR = T_KOUFU_MAX.TARGET_YEAR) ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(")
            ' Only ledger rows with CREDIT_FLAG '0' are kept, and each must have at least one of
            ' the two subquery matches.
            strSQL.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("((T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine("OR (T_KOUFU_MAX.CERTIFICATION_ID IS NOT NULL))")
            strSQL.AppendLine(")")
            ' Rows are ordered by state serial number first, with certification ID breaking ties.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID;")

            'SQL返す
            getPrintSQL_Header = strSQL
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    '------------------------------------------------------------------------------
    'メソッド名 getPrintSQL
    'パラメータ:param:都道府県ID,学校種別,家庭種別,交付基準額上限,設置区分,学校ID,年数,課程,サーバー名,データベース名,セキュリティ区分,交付順序,改訂区分
    '戻り値   : SQL条件
    '機能概要 : 帳票印刷用のSQLを作成、データの取得する関数です
    '------------------------------------------------------------------------------
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder

        ' The builder is declared before Try; the result is returned with Return, not by assigning
        ' to the function name.
        Dim strSQL As New System.Text.StringBuilder

        Try
            ' No DISTINCT here, so there is one row for each joined combination per person.
            ' Repeated names and footer fields across rows are expected.
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            ' Twelve months of six columns each, 72 in all. KASAN_KBN_i and JUKYU_STATE_i come
            ' from the two LEFT JOINs added at the end and are null for a person with no row for
            ' the year.
            For i = 1 To 12
                strSQL.AppendLine("T_JISSEKI.BASE_" & i.ToString & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDA_" & i.ToString & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDB_" & i.ToString & ", ")
                strSQL.AppendLine("T_JISSEKI.ADDC_" & i.ToString & ", ")

                '家計収入分位区分、加算該否区分
                strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_" & i.ToString & ", ")
                strSQL.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" & i.ToString & ", ")
            Next
            ' The T_JISSEKI decided sums get CHENGE_ aliases so they do not clash with the
            ' same-named T_KOUFU_MAX columns below. editRecord reads both sets by these exact
            ' names to fill its CHENGE_TOTAL, TOTAL and DIFF columns.
            strSQL.AppendLine("T_JISSEKI.DECIDE_BASE_SUM AS CHENGE_DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDA_SUM AS CHENGE_DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDB_SUM AS CHENGE_DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_ADDC_SUM AS CHENGE_DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_JISSEKI.DECIDE_SUM AS CHENGE_DECIDE_SUM, ")
            For i = 1 To 12
                strSQL.AppendLine("T_JISSEKI.SUM_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_JISSEKI.BIKOU, ")
            ' These keep their plain DECIDE_* names, and editRecord reads them as the TOTAL values
            ' and the subtrahends of the DIFF values.
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOUFU_MAX.DECIDE_SUM, ")
            ' These four columns are read only from the first row by createFooter.
            strSQL.AppendLine("T_JISSEKI.STUDENT_CNT, ")
            strSQL.AppendLine("T_JISSEKI.JISSEIKI_AMOUNT, ")
            strSQL.AppendLine("T_JISSEKI.KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_JISSEKI.KANENDO_BIKOU")
            strSQL.AppendLine("FROM ")
            ' Five opening parentheses for the five joins that are closed later: M_SCHOOL,
            ' M_SCL_SETTISYA, T_JISSEKI, T_KOUFU_MAX and T_JKSDAITYO_KASAN. T_JKSDAITYO_STATE
            ' comes last and needs none.
            strSQL.AppendLine("((((( ")
            strSQL.AppendLine("T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            strSQL.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            strSQL.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TDFK_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_JISSEIKIINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_JISSEIKIINFO.COURSE, ")
            strSQL.AppendLine("T_JISSEIKIINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            For i = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUINFO.BASE_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDA_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDB_" & i.ToString & ", ")
                strSQL.AppendLine("T_KOJINKOUFUINFO.ADDC_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM, ")
            For i = 1 To 12
                strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO.SUM_" & i.ToString & ", ")
            Next
            strSQL.AppendLine("T_KOJINKOUFUINFO.BIKOU, ")
            strSQL.AppendLine("T_JISSEIKIINFO.STUDENT_CNT, ")
            strSQL.AppendLine("T_JISSEIKIINFO.JISSEIKI_AMOUNT, ")
            ' Aliased with a KANENDO_ prefix so the carry-over amount and remarks keep names
            ' separate from the personal BIKOU selected above.
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.APPLY_KINGAKU AS KANENDO_APPLY_KINGAKU, ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO.BIKOU AS KANENDO_BIKOU")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("((((( ")
            strSQL.AppendLine("T_STATE_MANAGE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ")
            strSQL.AppendLine("ON T_STATE_MANAGE.SERIAL_NUMBER = T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_KAKUTEIRECORD.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_KAKUTEIRECORD.SERIAL_NUMBER)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_JISSEIKIINFO ")
            strSQL.AppendLine("ON (T_STATE_MANAGE.TDFK_ID = T_JISSEIKIINFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_SYU = T_JISSEIKIINFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.SCHOOL_ID = T_JISSEIKIINFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.COURSE = T_JISSEIKIINFO.COURSE) ")
            strSQL.AppendLine("AND (T_STATE_MANAGE.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.TARGET_YEAR = T_JISSEIKIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND ((T_KAKUTEIRECORD.APPLY_TIMES)='0')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KANENDO_SIKYU_INFO ")
            strSQL.AppendLine("ON (T_JISSEIKIINFO.TDFK_ID = T_KANENDO_SIKYU_INFO.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_SYU = T_KANENDO_SIKYU_INFO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.SCHOOL_ID = T_KANENDO_SIKYU_INFO.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.COURSE = T_KANENDO_SIKYU_INFO.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KANENDO_SIKYU_INFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND ((T_KANENDO_SIKYU_INFO.APPLY_TIMES)='0')) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEIKIINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUGOKEIINFO ")
            strSQL.AppendLine("ON (T_KOJINKOUFUINFO.CERTIFICATION_ID = T_KOJINKOUFUGOKEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.TARGET_YEAR = T_KOJINKOUFUGOKEIINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOJINKOUFUINFO.APPLY_TIMES = T_KOJINKOUFUGOKEIINFO.APPLY_TIMES) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & _intShoriNendo & "') ")
            'パラメータ
            If bflg Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param1(4).ToString.Replace("'", "''") & "')  ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='10') ")
            strSQL.AppendLine(")) AS T_JISSEKI ")
            strSQL.AppendLine("ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JISSEKI.CERTIFICATION_ID) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.CERTIFICATION_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR, ")
            strSQL.AppendLine("T_KOUFUINFO.APPLY_TIMES, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_BASE_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDA_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDB_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_ADDC_SUM, ")
            strSQL.AppendLine("T_KOJINKOUFUINFO.DECIDE_SUM ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("( ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KAKUTEIRECORD ")
            strSQL.AppendLine("ON (T_KOUFUINFO.TARGET_YEAR = T_KAKUTEIRECORD.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.APPLY_TIMES = T_KAKUTEIRECORD.APPLY_TIMES)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_KOJINKOUFUINFO ")
            strSQL.AppendLine("ON (T_KAKUTEIRECORD.CERTIFICATION_ID = T_KOJINKOUFUINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_KOUFUINFO.TARGET_YEAR = T_KOJINKOUFUINFO.TARGET_YEAR) ")
            strSQL.AppendLine("AND (T_KAKUTEIRECORD.SERIAL_NUMBER = T_KOJINKOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("(T_KOUFUINFO.APPLY_TIMES) = ")
            strSQL.AppendLine("(")
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("MAX(T_KOUFUINFO.APPLY_TIMES) ")
            strSQL.AppendLine("FROM ")
            strSQL.AppendLine("T_KOUFUINFO ")
            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("((T_KOUFUINFO.TDFK_ID)='" & param1(0).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_SYU)='" & param1(1).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.SCHOOL_ID)='" & param1(2).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.COURSE)='" & param1(3).ToString.Replace("'", "''") & "') ")
            strSQL.AppendLine("AND ((T_KOUFUINFO.TARGET_YEAR)='" & _intShoriNendo & "') ")
            strSQL.AppendLine("GROUP BY ")
            strSQL.AppendLine("T_KOUFUINFO.TDFK_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_SYU, ")
            strSQL.AppendLine("T_KOUFUINFO.SCHOOL_ID, ")
            strSQL.AppendLine("T_KOUFUINFO.COURSE, ")
            strSQL.AppendLine("T_KOUFUINFO.TARGET_YEAR ")
            strSQL.AppendLine(")) ")
            strSQL.AppendLine(") AS T_KOUFU_MAX ")
            strSQL.AppendLine("ON  (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_KOUFU_MAX.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.TDFK_ID = T_KOUFU_MAX.TDFK_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_SYU = T_KOUFU_MAX.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JISSEKI.SCHOOL_ID = T_KOUFU_MAX.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JISSEKI.COURSE = T_KOUFU_MAX.COURSE) ")
            strSQL.AppendLine("AND (T_JISSEKI.TARGET_YEAR = T_KOUFU_MAX.TARGET_YEAR) ")
            ' This parenthesis closes the T_KOUFU_MAX join. Unlike the header query, more joins
            ' follow here.
            strSQL.AppendLine(") ")

            '家計収入分位確定区分を追加
            strSQL.AppendLine("LEFT JOIN ")
            ' The year condition is in the ON clause, not the WHERE, so a person without an
            ' addition row for the year is still listed with null KASAN_KBN values.
            strSQL.AppendLine("T_JKSDAITYO_KASAN AS T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_KASAN.TARGET_YEAR)='" & _intShoriNendo & "') ")
            strSQL.AppendLine(" ")
            strSQL.AppendLine(") ")
            '受給資格を追加
            strSQL.AppendLine("LEFT JOIN ")
            ' As with the addition table, the year is matched in ON, so a missing status row
            ' leaves JUKYU_STATE values null without dropping the person.
            strSQL.AppendLine("T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID =T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & _intShoriNendo & "') ")
            strSQL.AppendLine(" ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(")
            ' This uses the same credit-flag and match-presence filter as getPrintSQL_Header, so
            ' both queries cover the same people.
            strSQL.AppendLine("((T_JKSDAITYO_BASE.CREDIT_FLAG) = '0') ")
            strSQL.AppendLine("AND ")
            strSQL.AppendLine("((T_JISSEKI.CERTIFICATION_ID IS NOT NULL) ")
            strSQL.AppendLine("OR (T_KOUFU_MAX.CERTIFICATION_ID IS NOT NULL))")
            strSQL.AppendLine(")")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_JISSEKI.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID;")

            ' Returns the builder itself, not a string, so the caller calls ToString before
            ' running it.
            Return strSQL
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
