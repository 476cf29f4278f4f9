Imports GrapeCity.ActiveReports

Partial Public Class clsReportcommon
    '*****************************************************************************
    '　機能:   帳票編集関数（レポートID毎に仕分ける）
    '　引数:   strREPORT_ID : レポートID
    '　戻値:   なし
    '
    '　機能説明: 帳票編集メソッド
    '
    '　備考:なし
    '*****************************************************************************
    Public Shared Sub editRecord(ByVal strREPORT_ID As String)
        ' The method takes only the ID and works on the shared dsReport and srReport, so the
        ' caller must load REPORT_TABLE and the report layout into them first. If a step fails
        ' partway through a branch, the exception is rethrown, and the rows already edited keep
        ' their changes because nothing here rolls them back.
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] editRecord：開始")
            ' When the ID is Nothing, strREPORT_ID.ToString throws here before any branch runs.
            ' The exception is rethrown, and the Finally block still writes the end trace.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_DEBUG, "strREPORT_ID:" + strREPORT_ID.ToString)

            ' Only the last three characters of the ID choose the branch, e.g. an ID ending in
            ' "021" gives "021". Right returns the whole string when it is shorter than three
            ' characters. An ID that matches none of the constants leaves the table unchanged.
            Dim strREPORT_KIND As String    '帳票種別（末尾３桁）
            ' intCounter is declared at method level and used as the For variable in every inline
            ' branch. The 022 branch also moves it forward from inside its nested loop so that the
            ' outer loop skips rows it has already handled.
            Dim intCounter As Integer = 0
            '全員のサマリ用変数
            Dim intALL_Cnt As Integer
            ' Footer totals are Integer and are built with CInt on each amount. With Visual
            ' Basic's default overflow checking, a sum past 2,147,483,647 yen throws
            ' OverflowException instead of wrapping. CInt rounds a fractional amount to the
            ' nearest even whole number, so 2.5 adds 2 and 3.5 adds 4.
            Dim intALL_SHIKYUGAKU_SYUMOKU As Integer
            ' Sum of PLAN_ADD_AMOUNT over the rows that pass CheckSetValue. Each of the four
            ' inline branches prints it in TextBox25 of ReportFooter1.
            Dim intALL_KASANGAKU As Integer
            ' Sum of PLAN_PAY_AMOUNT on the same terms. Each inline branch prints it in TextBox19
            ' of ReportFooter1.
            Dim intALL_SEIKYUGAKU As Integer

            ' Person count printed in the footer. In the 022 branch it starts at the row count and
            ' drops by one for every repeated row of an insured person, so it counts people rather
            ' than rows.
            Dim intGET_SHIKYUGAKU_SYUMOKU As Integer
            '
            Dim intMeisaiCounter As Integer

            '末尾３桁取得
            strREPORT_KIND = Right(strREPORT_ID, 3)

            '療養費支給申請(7)の場合
            If (strREPORT_KIND = REPORT_ID_021) Then
                ' The row count logged here is the same count that later becomes the footer head
                ' count.
                clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] editRecord件数：" + CStr(dsReport.Tables("REPORT_TABLE").Rows.Count))

                'レコードの件数を取得
                intGET_SHIKYUGAKU_SYUMOKU = dsReport.Tables("REPORT_TABLE").Rows.Count
                ' Totals restart at zero on every call. Only amounts that pass CheckSetValue are
                ' added, so a row shown as '-' adds nothing.
                intALL_SHIKYUGAKU_SYUMOKU = 0
                ' Each inline branch zeroes its own totals before its loop and only increases them
                ' inside that loop, so no total carries over from one branch to another.
                intALL_KASANGAKU = 0
                intALL_SEIKYUGAKU = 0

                ' Columns.Add throws DuplicateNameException when a column of that name already
                ' exists. Each branch therefore expects a table that has not been edited yet, and
                ' running editRecord twice on the same dataset fails at this point.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("BIRTHDAY_CNV", GetType(String)))    '生年月日
                ' FEES_CNV holds either formatted text such as '1,234円' or '-'. That is why every
                ' added column is String rather than numeric.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("FEES_CNV", GetType(String)))         '支給額
                ' In this branch REDUCE_AMOUNT_CNV is filled from REDUCE_AMOUNT. The 022 branch
                ' fills the same column name from REDUCE_MONTH instead.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))    '査定額
                ' In this branch and in 052 the addition-type text goes into KASAN_KBN_NAME_CNV.
                ' In 022 and 051 the fallback text is written into KASAN_KBN_NAME itself.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("KASAN_KBN_NAME_CNV", GetType(String))) '加算区分
                ' Each of the three PLAN_ columns gets a formatted amount and also feeds one
                ' footer total: the base amount goes to TextBox28, the addition to TextBox25 and
                ' the billed amount to TextBox19.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))    '基本額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))  '加算額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))  '請求額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ZANKIKAN_CNV", GetType(String)))      '残存罹災期間

                'レコード数分の編集を行う
                For intCounter = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                    ' The trace is written before the NAME default below. A row with a null name
                    ' therefore logs an empty name, not '-'.
                    clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "明細[" + CStr(intCounter) + "] " + dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME").ToString)
                    '' (作成仕様書 2013/12/25 Ver0.9 5/42 No-8)

                    '氏名が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME")) Then
                        ' NAME itself is overwritten instead of a _CNV column. After this call the
                        ' original null can no longer be told apart from a stored '-'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME") = "-"
                    End If

                    '生年月日が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY")) = False Then
                        ' BIRTHDAY itself is left as it is; the report shows the era text from
                        ' BIRTHDAY_CNV, and a null birthday gets '-' there.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") _
                            = clsWarekiCommon.str2Wareki(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY"), clsWarekiCommon.enDateType.e11RyGgYyMmDd, True)
                    Else
                        ' BIRTHDAY_CNV gets a value on every row, either era text or '-', so the
                        ' report never finds this column empty for this branch.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") = "-"
                    End If

                    '残存罹災期間
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2")) = False Then
                        ' SETVALUE2 takes precedence over ZANKIKAN when both are set. The value is
                        ' shown as stored with '月' appended, e.g. 6 becomes '6月'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                             = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2").ToString & "月"
                    Else
                        ' This is reached only when SETVALUE2 is null. ZANKIKAN is then the source
                        ' and gets the same '月' suffix, so 3 becomes '3月'.
                        If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN")) = False Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                                = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN").ToString & "月"
                        Else
                            ' When both sources are null the period shows '-' rather than a bare
                            ' '月'.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") = "-"
                        End If
                    End If

                    '支給額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES").ToString) = True Then
                        ' '#,0' inserts thousands separators and shows no decimal places, e.g.
                        ' 1234567 becomes '1,234,567円' and 0 becomes '0円'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES"), "#,0") + "円"
                    Else
                        ' A fee that fails CheckSetValue shows '-'. In this branch fees feed no
                        ' footer total, so nothing else changes.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES_CNV") = "-"

                    End If

                    '査定額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT").ToString) = True Then
                        ' Reduction amounts use the same '#,0' plus '円' pattern as fees, so 500
                        ' becomes '500円'. They are not added to any footer total.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT"), "#,0") + "円"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT_CNV") = "-"
                    End If
                    '' (作成仕様書 2013/12/25 Ver0.9 5/42 No-6)

                    '加算区分が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = False Then
                        ' ToString turns a DBNull name into an empty string, so a null
                        ' KASAN_KBN_NAME and an empty one both end up here. The text then depends
                        ' only on SHINSEI_SHINAI_FLG: exactly '1' gives '申請なし', and any other
                        ' value, including null, gives '書類不備'.
                        If String.IsNullOrEmpty(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = True Then
                            ' The flag is compared as text with '1'. A numeric 1 matches after
                            ' ToString, but stored text such as ' 1' or '01' does not and falls to
                            ' '書類不備'.
                            If dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "申請なし"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "書類不備"
                            End If

                        Else
                            ' A non-empty addition-type name is copied as it is into
                            ' KASAN_KBN_NAME_CNV. The report reads one column whichever case
                            ' applied.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString
                        End If
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "-"
                    End If

                    ''(作成仕様書 2013/12/25　Ver.0.9 5/42 No-7)
                    '基本額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"), "#,0") + "円"
                        ' The total adds the raw column value, not the formatted text, so it
                        ' matches the sum of the printed row amounts only while the amounts are
                        ' whole yen.
                        intALL_SHIKYUGAKU_SYUMOKU = intALL_SHIKYUGAKU_SYUMOKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                    End If

                    '加算額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"), "#,0") + "円"
                        ' Worked example: rows with addition amounts 1,000, '-' and 2,500 give a
                        ' total of 3,500, which the footer later prints as '3,500円'.
                        intALL_KASANGAKU = intALL_KASANGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                    End If

                    '請求額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"), "#,0") + "円"
                        ' The billed total follows the same rule, so TextBox19 shows the sum of
                        ' the PLAN_PAY_AMOUNT values printed in this column.
                        intALL_SEIKYUGAKU = intALL_SEIKYUGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                    End If

                    ' INCOME_KIKAN has no _CNV column, so a null income period is replaced in
                    ' place with '-', as NAME is.
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN")) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN") = "-"
                    End If
                Next
                '
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(intGET_SHIKYUGAKU_SYUMOKU) + "名"
                ' Footer controls are looked up by name in ReportFooter1, so these names must
                ' match the report layout for each report type.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SHIKYUGAKU_SYUMOKU, "#,0")) + "円"
                ' Totals use the same '#,0' format as the row amounts. A report where every
                ' addition amount showed '-' still prints '0円' here, not '-'.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_KASANGAKU, "#,0")) + "円"
                ' The four footer boxes are written once after the loop. An empty REPORT_TABLE
                ' skips the loop and gives '0名' and three '0円' totals.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SEIKYUGAKU, "#,0")) + "円"

                '療養費支給申請（6）の場合
            ElseIf (strREPORT_KIND = REPORT_ID_022) Then

                '件数、金額の初期化
                intGET_SHIKYUGAKU_SYUMOKU = dsReport.Tables("REPORT_TABLE").Rows.Count
                ' These working amounts are Decimal, so a fractional fee keeps its fraction until
                ' Math.Floor runs after clsCalcCommon.HOSEI_GAKU has been added.
                Dim intGET_JITUGAKU As Decimal
                ' Holds the floored reduction of the current row, taken from REDUCE_MONTH and
                ' subtracted from the floored fee.
                Dim intGET_KASANGAKU_HOSEI As Decimal
                ' Holds the net amount of the current row. A negative result is set back to zero,
                ' and this value is never added to a footer total.
                Dim intGET_SEIKYUGAKU As Decimal
                ' Holds the monthly limit of the current row, either from
                ' funcGetSikyuGendogakuTsuki or zero when an input is missing. It is printed
                ' through RIMIT_CNV.
                Dim intGET_SIKYU_GENDOGAKU As Decimal
                intGET_JITUGAKU = 0
                intGET_KASANGAKU_HOSEI = 0
                intGET_SEIKYUGAKU = 0
                intGET_SIKYU_GENDOGAKU = 0
                intALL_SHIKYUGAKU_SYUMOKU = 0
                intALL_KASANGAKU = 0
                intALL_SEIKYUGAKU = 0
                Dim blnFirstRecord As Boolean = True
                intMeisaiCounter = 0

                'データセットに編集用のカラムを追加する
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("BIRTHDAY_CNV", GetType(String)))      '生年月日
                ' JITUGAKU_CNV, RIMIT_CNV and the CREDIT_ columns are added only in this branch.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))      '単位数
                ' CREDIT_REGISTER_UNITS_CNV is filled from the UNITS column. The limit calculation
                ' below reads a separate CREDIT_REGISTER_UNITS column.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("CREDIT_REGISTER_UNITS_CNV", GetType(String)))      '登録単位数
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("FEES_CNV", GetType(String)))      '支給額(元)
                ' In this branch REDUCE_AMOUNT_CNV shows the floored REDUCE_MONTH value followed
                ' by '円'. It does not show REDUCE_AMOUNT.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))      '減額月数(元)
                ' JITUGAKU_CNV and RIMIT_CNV are worked out from several columns of the row. Each
                ' other _CNV column formats a value read directly from the row.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("JITUGAKU_CNV", GetType(String)))      '実額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("RIMIT_CNV", GetType(String)))      '期間内限度額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))      '基本額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))      '加算額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))  '請求額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ZANKIKAN_CNV", GetType(String)))      '残存罹災期間
                ' ALL_UNITS_CNV shows ALL_UNITS followed by '単位'. The repeated rows of a person
                ' later get '-' in this column.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ALL_UNITS_CNV", GetType(String)))
                ' CREDIT_REGISTER_KIKAN_CNV is filled from REGISTER_KIKAN with '月', and the limit
                ' calculation reads that same column.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("CREDIT_REGISTER_KIKAN_CNV", GetType(String)))      '登録期間
                ''(作成仕様書 2013/12/25　Ver.0.9 5/42 No-9)
                Dim strchkID As String
                ' Counts the consecutive rows, starting at the current one, that share strchkID. A
                ' value of 1 means the row has no repeats.
                Dim intCount As Integer

                ' strchkID holds the CERTIFICATION_ID of the row that opens a group. It is set
                ' again on every pass of the outer loop.
                strchkID = Nothing
                intCount = 0

                'レコード数分の編集を行う
                For intCounter = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-1)
                    '氏名が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME")) Then
                        ' As in 021, a null NAME is replaced in the column itself. Rows found
                        ' later to be repeats get '-' here from the inner loop instead.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME") = "-"
                    End If

                    '生年月日が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY")) = False Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") _
                            = clsWarekiCommon.str2Wareki(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY"), clsWarekiCommon.enDateType.e11RyGgYyMmDd, True)
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") = "-"
                    End If

                    '残存罹災期間
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2")) = False Then
                        ' An empty-string SETVALUE2 is not null, so it still wins over ZANKIKAN
                        ' and prints only '月'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                             = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2").ToString & "月"
                    Else
                        If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN")) = False Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                                = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN").ToString & "月"
                        Else
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") = "-"
                        End If
                    End If

                    '単位数が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS")) = False Then
                        ' ALL_UNITS is appended as stored, without thousands separators, e.g. 1500
                        ' becomes '1500単位'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS_CNV") _
                            = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS").ToString & "単位"
                    Else
                        ' Only a null ALL_UNITS shows '-'. An empty string passes the IsDBNull
                        ' test and prints just '単位', and 0 prints '0単位'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS_CNV") = "-"
                    End If

                    '給付単位数(単位)が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_UNIT_FEES").ToString) = True Then
                        ' The value is formatted with separators and '円', so 1200 becomes
                        ' '1,200円'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_UNIT_FEES_CNV") _
                             = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_UNIT_FEES"), "#,0") + "円"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_UNIT_FEES_CNV") = "-"
                    End If

                    '給付単位数(期間)が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REGISTER_KIKAN").ToString) = True Then

                        ' The registration period uses '#,0' followed by '月', e.g. 12 becomes
                        ' '12月'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_KIKAN_CNV") _
                        = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REGISTER_KIKAN"), "#,0") + "月"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_KIKAN_CNV") = "-"
                    End If

                    '給付単位数(単位)が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("UNITS").ToString) = True Then
                        ' Registered units use separators, e.g. 1500 becomes '1,500単位'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_UNITS_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("UNITS"), "#,0") + "単位"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_UNITS_CNV") = "-"
                    End If

                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-3)
                    '支給額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES").ToString) = True Then
                        ' The shown fee and the fee used for the net amount are both Floor(FEES +
                        ' clsCalcCommon.HOSEI_GAKU), so the printed value and the calculated value
                        ' always agree.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES_CNV") _
                            = Format(Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES")) + clsCalcCommon.HOSEI_GAKU), "#,0") + "円"
                        ' Worked example: if FEES plus HOSEI_GAKU came to 12,345.7, Floor gives
                        ' 12,345. That figure is both printed above and used as the fee in the net
                        ' amount.
                        intGET_JITUGAKU = Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES")) + clsCalcCommon.HOSEI_GAKU)
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES_CNV") = "-"
                        ' Resetting to zero on the missing path keeps the previous row's fee out
                        ' of this row's net amount.
                        intGET_JITUGAKU = 0
                    End If

                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-4)
                    '減額月数が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_MONTH").ToString) = True Then
                        ' Here REDUCE_MONTH is handled as a yen amount: HOSEI_GAKU is added, the
                        ' sum is floored, and the result is printed with '円' in REDUCE_AMOUNT_CNV.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT_CNV") _
                            = Format(Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU), "#,0") + "円"
                        intGET_KASANGAKU_HOSEI = Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU)
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REDUCE_AMOUNT_CNV") = "-"
                        ' Same reset for the reduction, so an earlier row's reduction is never
                        ' subtracted here.
                        intGET_KASANGAKU_HOSEI = 0
                    End If

                    '支給額(元)がある場合、実額を算出
                    If CStr(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("FEES_CNV")) <> "-" Then
                        ' The net amount is the floored fee minus the floored reduction. The test
                        ' above reads the FEES_CNV written earlier in this same row, so those
                        ' steps must stay in this order. Example: 12,000 - 3,000 gives '9,000円'.
                        intGET_SEIKYUGAKU = intGET_JITUGAKU - intGET_KASANGAKU_HOSEI
                        intGET_SEIKYUGAKU = Math.Floor(intGET_SEIKYUGAKU)
                        ' A negative result is not printed: 2,000 - 3,000 = -1,000 shows '-' and
                        ' the working value goes back to zero. A result of exactly zero prints as
                        ' '0円'.
                        If intGET_SEIKYUGAKU >= 0 Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("JITUGAKU_CNV") _
                                = Format(intGET_SEIKYUGAKU, "#,0") + "円"
                        Else
                            intGET_SEIKYUGAKU = 0
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("JITUGAKU_CNV") = "-"
                        End If
                    Else
                        ' With no fee the net amount shows '-' even when a reduction was found,
                        ' because the test above reads only FEES_CNV.
                        intGET_SEIKYUGAKU = 0
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("JITUGAKU_CNV") = "-"
                    End If

                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-9)
                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-6)
                    '上下限ラインが取得できない場合、[-]を設定する
                    If (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("UNIT_GENDO")) = False) _
                        Or (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REGISTER_KIKAN")) = False) _
                        Or (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_UNITS")) = False) Then
                        ' If any of UNIT_GENDO, REGISTER_KIKAN or CREDIT_REGISTER_UNITS fails
                        ' CheckSetValue, the limit is not computed and stays zero. Whether that
                        ' zero prints as '-' is decided by the CheckSetValue test below.
                        intGET_SIKYU_GENDOGAKU = 0
                    Else
                        '単位限度額の単価に単価調整を掛けずに算出する
                        intGET_SIKYU_GENDOGAKU _
                            = clsCalcCommon.funcGetSikyuGendogakuTsuki(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("UNIT_GENDO") _
                                                                     , dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("REGISTER_KIKAN") _
                                                                     , dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CREDIT_REGISTER_UNITS"))

                    End If


                    ' The limit is worked out again for every row from that row's own values. The
                    ' zero from the missing path goes through the same test as a computed amount.
                    If clsCommon.CheckSetValue(intGET_SIKYU_GENDOGAKU) = True Then
                        ' The limit is formatted with separators and '円', so 45000 becomes
                        ' '45,000円'.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("RIMIT_CNV") _
                            = Format(intGET_SIKYU_GENDOGAKU, "#,0") + "円"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("RIMIT_CNV") = "-"
                    End If

                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-8)
                    '加算区分が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = "-"
                    ElseIf String.IsNullOrEmpty(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = True Then
                        ' In this branch the fallback text overwrites KASAN_KBN_NAME itself rather
                        ' than a _CNV column. Repeated rows later get '-' in that same column.
                        If dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = "申請なし"
                        Else
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = "書類不備"
                        End If
                    End If
                    ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-10)
                    '基本額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"), "#,0") + "円"
                        ' Only the first row of each insured person reaches this line. Repeated
                        ' rows are handled in the inner loop below, which adds nothing to the
                        ' totals, so each person's plan amounts count once.
                        intALL_SHIKYUGAKU_SYUMOKU = intALL_SHIKYUGAKU_SYUMOKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                    End If

                    '加算額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"), "#,0") + "円"
                        ' Worked example: a person with rows for three months and a
                        ' PLAN_ADD_AMOUNT of 2,000 on the first row adds 2,000 to the total once,
                        ' not 6,000.
                        intALL_KASANGAKU = intALL_KASANGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                    End If

                    '請求額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"), "#,0") + "円"
                        ' The billed total likewise counts only the first row of each group, even
                        ' when the repeated rows hold their own PLAN_PAY_AMOUNT.
                        intALL_SEIKYUGAKU = intALL_SEIKYUGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                    End If

                    ' Only the first row of a group gets this null default. Repeated rows get '-'
                    ' from the inner loop whatever they hold.
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN")) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN") = "-"
                    End If

                    '申請書情報から、被保険者の重複チェックを行う(複数申請月がある場合、重複する)
                    intCount = 0

                    ' (作成仕様書 2013/12/25 Ver0.9 6/42 No-5)
                    'チェック時の保険者番号を退避する
                    strchkID = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CERTIFICATION_ID").ToString

                    '重複する保険者番号の件数を取得
                    intCount = 1
                    ' AndAlso stops before a row index past the end is read, so a group that runs
                    ' to the last row ends cleanly. A null ID becomes an empty string through
                    ' ToString, so consecutive rows with null IDs form one group. Matching rows
                    ' that are not next to each other are not grouped.
                    Do While intCounter + intCount < dsReport.Tables("REPORT_TABLE").Rows.Count AndAlso dsReport.Tables("REPORT_TABLE").Rows(intCounter + intCount).Item("CERTIFICATION_ID").ToString = strchkID
                        ' Worked example: with IDs A, A, B, the count at row 0 reaches 2 and row 1
                        ' becomes a repeat. The outer loop then moves on to row 2, where B starts
                        ' its own count of 1.
                        intCount = intCount + 1
                    Loop
                    ' Only this row and the rows straight after it with the same CERTIFICATION_ID
                    ' are counted, and the inner loop handles those as repeats. Example: rows 4, 5
                    ' and 6 share an ID; at row 4 the count is 3 and rows 5 and 6 are handled as
                    ' repeats.
                    If intCount >= 2 Then
                        ' (作成仕様書 2013/12/25 Ver0.9 6/42 No-6)
                        For intCounter2 As Integer = intCounter + 1 To (intCounter + intCount - 1)
                            ' Repeated rows keep only their per-month figures: registration
                            ' period, units, fee, reduction, net amount and limit are still worked
                            ' out for each of them. Identity, unit totals, addition type, plan
                            ' amounts, income period and remarks show '-', so the person appears
                            ' once.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REGISTER_ID") = "-"
                            ' The inner For range was fixed when that loop began, so raising
                            ' intCounter inside it does not change which rows it visits. The outer
                            ' loop never visits these rows, so this block is the only place that
                            ' writes every column added above for them.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("NAME") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("BIRTHDAY_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("ZANKIKAN_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("ALL_UNITS_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_UNIT_FEES_CNV") = "-"
                            ' Writing '-' into REGISTER_ID, NAME, KASAN_KBN_NAME, INCOME_KIKAN and
                            ' BIKOU replaces source columns. Their stored values are gone for any
                            ' later reader of dsReport.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("KASAN_KBN_NAME") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("INCOME_KIKAN") = "-"
                            ' BIKOU is cleared only on repeated rows. Single rows and the first
                            ' row of a group keep their remarks.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("BIKOU") = "-"

                            '給付単位数(期間)が取得できない場合、[-]を設定する
                            If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REGISTER_KIKAN").ToString) = True Then

                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_KIKAN_CNV") _
                                = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REGISTER_KIKAN"), "#,0") + "月"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_KIKAN_CNV") = "-"
                            End If

                            '給付単位数(単位)が取得できない場合、[-]を設定する
                            If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("UNITS").ToString) = True Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_UNITS_CNV") _
                                    = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("UNITS"), "#,0") + "単位"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_UNITS_CNV") = "-"
                            End If

                            ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-3)
                            '支給額が取得できない場合、[-]を設定する
                            If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES").ToString) = True Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES_CNV") _
                                    = Format(Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES")) + clsCalcCommon.HOSEI_GAKU), "#,0") + "円"
                                ' The shared working values are overwritten for this row, so
                                ' nothing carries over from the first row of the group or from an
                                ' earlier repeat.
                                intGET_JITUGAKU = Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES")) + clsCalcCommon.HOSEI_GAKU)
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES_CNV") = "-"
                                intGET_JITUGAKU = 0
                            End If


                            ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-4)
                            '減額月数が取得できない場合、[-]を設定する
                            If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REDUCE_MONTH").ToString) = True Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REDUCE_AMOUNT_CNV") _
                                    = Format(Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU), "#,0") + "円"
                                intGET_KASANGAKU_HOSEI = Math.Floor(CDec(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU)

                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REDUCE_AMOUNT_CNV") = "-"
                                intGET_KASANGAKU_HOSEI = 0
                            End If

                            '支給額(元)がある場合、実額を算出
                            If CStr(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("FEES_CNV")) <> "-" Then
                                ' Worked example: a repeated row with a floored fee of 8,000 and a
                                ' floored reduction of 1,500 prints '6,500円' in its own
                                ' JITUGAKU_CNV.
                                intGET_SEIKYUGAKU = intGET_JITUGAKU - intGET_KASANGAKU_HOSEI
                                intGET_SEIKYUGAKU = Math.Floor(intGET_SEIKYUGAKU)

                                If intGET_SEIKYUGAKU >= 0 Then
                                    dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("JITUGAKU_CNV") _
                                        = Format(intGET_SEIKYUGAKU, "#,0") + "円"
                                Else
                                    intGET_SEIKYUGAKU = 0
                                    dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("JITUGAKU_CNV") = "-"
                                End If
                            Else
                                intGET_SEIKYUGAKU = 0
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("JITUGAKU_CNV") = "-"
                            End If


                            ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-9)
                            ''(作成仕様書 2013/12/25　Ver.0.9 6/42 No-6)
                            '上下限ラインが取得できない場合、[-]を設定する
                            If (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("UNIT_GENDO")) = False) _
                                Or (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REGISTER_KIKAN")) = False) _
                                Or (clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_UNITS")) = False) Then
                                intGET_SIKYU_GENDOGAKU = 0
                            Else
                                '単位限度額の単価に単価調整を掛けずに算出する
                                intGET_SIKYU_GENDOGAKU _
                                    = clsCalcCommon.funcGetSikyuGendogakuTsuki(dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("UNIT_GENDO") _
                                                                             , dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("REGISTER_KIKAN") _
                                                                             , dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("CREDIT_REGISTER_UNITS"))

                            End If
                            If clsCommon.CheckSetValue(intGET_SIKYU_GENDOGAKU) = True Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("RIMIT_CNV") _
                                    = Format(intGET_SIKYU_GENDOGAKU, "#,0") + "円"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter2).Item("RIMIT_CNV") = "-"
                            End If


                            ' Each repeated row lowers the footer head count by one; three rows
                            ' for one person lower it by two.
                            intGET_SHIKYUGAKU_SYUMOKU = intGET_SHIKYUGAKU_SYUMOKU - 1
                            ' Moving the outer loop variable past the rows handled here makes the
                            ' outer For skip them. After rows 5 and 6 it stands at 6, and Next
                            ' moves on to 7. The outer loop's end was fixed when the loop started,
                            ' so it still stops at the last row.
                            intCounter = intCounter + 1 'Array0のためカウンタ調整
                        Next
                    End If

                Next
                '
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(intGET_SHIKYUGAKU_SYUMOKU) + "名"
                ' In this branch the base amount total goes to TextBox40, not TextBox28 as in the
                ' other branches.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox40"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SHIKYUGAKU_SYUMOKU, "#,0")) + "円"
                ' The addition and billed totals go to the same boxes as in 021. Only the
                ' base-total box differs.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_KASANGAKU, "#,0")) + "円"
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SEIKYUGAKU, "#,0")) + "円"

                '療養費支給申請(4)の場合
            ElseIf (strREPORT_KIND = REPORT_ID_051) Then

                '件数、金額の初期化
                intGET_SHIKYUGAKU_SYUMOKU = dsReport.Tables("REPORT_TABLE").Rows.Count
                ' 051 keeps the same three footer totals as 021 but adds no FEES_CNV or
                ' REDUCE_AMOUNT_CNV column.
                intALL_SHIKYUGAKU_SYUMOKU = 0
                intALL_KASANGAKU = 0
                intALL_SEIKYUGAKU = 0

                'データセットに編集用のカラムを追加する
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("BIRTHDAY_CNV", GetType(String)))      '生年月日
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ZANKIKAN_CNV", GetType(String)))      '残存罹災期間
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("KASAN_KBN_NAME_CNV", GetType(String))) '加算区分
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))      '基本額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))      '加算額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))      '請求額

                'レコード数分の編集を行う
                For intCounter = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                    '氏名が取得できない場合[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME")) Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME") = "-"
                    End If

                    '生年月日が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY")) = False Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") _
                            = clsWarekiCommon.str2Wareki(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY"), clsWarekiCommon.enDateType.e11RyGgYyMmDd, True)
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") = "-"
                    End If

                    '残存罹災期間
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2")) = False Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                             = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2").ToString & "月"
                    Else

                        If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN")) = False Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                             = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN").ToString & "月"
                        Else
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") = "-"
                        End If
                    End If
                    ' (作成仕様書 2013/12/25 Ver0.9 6/42 No-4)

                    '申請区分が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CODE_NAME")) = True Then
                        ' Only this branch defaults CODE_NAME. As with NAME, '-' replaces the
                        ' stored null in place.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("CODE_NAME") = "-"
                    End If

                    '加算区分が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = False Then
                        If String.IsNullOrEmpty(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = True Then
                            If dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                                ' Unlike 021 and 052, this branch writes the flag text into
                                ' KASAN_KBN_NAME itself, the same column the 022 branch writes.
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = "申請なし"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = "書類不備"
                            End If

                        Else
                            ' The name is written back to its own column as its ToString text, so
                            ' a text column keeps the same value.
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME") = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString
                        End If
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "-"
                    End If

                    ' (作成仕様書 2013/12/25 Ver0.9 6/42 No-7)
                    '基本額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"), "#,0") + "円"
                        ' Totals follow the 021 rule: one addition for each row that passes
                        ' CheckSetValue, with no grouping of repeated persons.
                        intALL_SHIKYUGAKU_SYUMOKU = intALL_SHIKYUGAKU_SYUMOKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                    End If

                    '加算額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"), "#,0") + "円"
                        intALL_KASANGAKU = intALL_KASANGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                    End If

                    '請求額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"), "#,0") + "円"
                        intALL_SEIKYUGAKU = intALL_SEIKYUGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                    End If

                    ' As in 021 and 022, a null income period is replaced in place with '-'.
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN")) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("INCOME_KIKAN") = "-"
                    End If
                Next
                '
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(intGET_SHIKYUGAKU_SYUMOKU) + "名"
                ' The base total goes to TextBox28 as in 021. The head count written just above is
                ' the plain row count taken before the loop.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SHIKYUGAKU_SYUMOKU, "#,0")) + "円"
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_KASANGAKU, "#,0")) + "円"
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SEIKYUGAKU, "#,0")) + "円"

                '療養費支給申請(3)の場合
            ElseIf (strREPORT_KIND = REPORT_ID_052) Then

                '件数・金額の初期化
                intALL_Cnt = dsReport.Tables("REPORT_TABLE").Rows.Count
                ' This branch counts people with intALL_Cnt, taken straight from the row count.
                ' There is no duplicate handling here, so every row counts as one person.
                intALL_SHIKYUGAKU_SYUMOKU = 0
                intALL_KASANGAKU = 0
                intALL_SEIKYUGAKU = 0

                'データセットに編集用のカラムを追加する
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("BIRTHDAY_CNV", GetType(String)))      '生年月日
                ' 052 adds ALL_UNITS_CNV and ZANKIKAN_CNV as 022 does, but adds no fee, reduction,
                ' net-amount, limit or credit columns.
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("KASAN_KBN_NAME_CNV", GetType(String))) '加算区分
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))      '基本額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))      '加算額
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))      '請求額
                '' (作成仕様書 2013/12/25 Ver0.9 7/42 No-8)
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ZANKIKAN_CNV", GetType(String)))      '残存罹災期間
                Call IsDBNull(dsReport.Tables("REPORT_TABLE").Columns.Add("ALL_UNITS_CNV", GetType(String)))   '単位数

                'レコード数分の編集を行う
                For intCounter = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                    '' (作成仕様書　2013/12/25 Ver0.9 7/42 No-1)
                    '氏名が取得できないとき、[-]を設定
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME")) Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("NAME") = "-"
                    End If


                    '生年月日が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY")) = False Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") _
                            = clsWarekiCommon.str2Wareki(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY"), clsWarekiCommon.enDateType.e11RyGgYyMmDd, True)
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("BIRTHDAY_CNV") = "-"
                    End If

                    '残存罹災期間
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2")) = False Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                             = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SETVALUE2").ToString & "月"
                    Else
                        If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN")) = False Then
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") _
                                = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN").ToString & "月"
                        Else
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ZANKIKAN_CNV") = "-"

                        End If

                    End If

                    '' (作成仕様書　2013/12/25 Ver0.9 7/42 No-2)
                    '単位数が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS")) = False Then
                        ' ALL_UNITS is appended as stored with '単位', without separators, just as
                        ' in 022.
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS_CNV") _
                            = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS").ToString & "単位"
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("ALL_UNITS_CNV") = "-"
                    End If

                    '加算区分が取得できない場合、[-]を設定する
                    If IsDBNull(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = False Then
                        If String.IsNullOrEmpty(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString) = True Then
                            ' The flag rule matches 021. The result goes to KASAN_KBN_NAME_CNV,
                            ' and KASAN_KBN_NAME keeps its stored value.
                            If dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("SHINSEI_SHINAI_FLG").ToString = "1" Then
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "申請なし"
                            Else
                                dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "書類不備"
                            End If

                        Else
                            dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME").ToString
                        End If
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("KASAN_KBN_NAME_CNV") = "-"
                    End If

                    '' (作成仕様書 2013/12/25 Ver0.9 7/42 No-7)
                    '基本額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"), "#,0") + "円"
                        ' Every row adds to the totals on its own. A person listed on several rows
                        ' here adds the amounts of each row.
                        intALL_SHIKYUGAKU_SYUMOKU = intALL_SHIKYUGAKU_SYUMOKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                    End If

                    '加算額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"), "#,0") + "円"
                        intALL_KASANGAKU = intALL_KASANGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                    End If

                    '請求額が取得できない場合、[-]を設定する
                    If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT").ToString) = True Then
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") _
                            = Format(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"), "#,0") + "円"
                        intALL_SEIKYUGAKU = intALL_SEIKYUGAKU + CInt(dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT"))
                    Else
                        dsReport.Tables("REPORT_TABLE").Rows(intCounter).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                    End If

                Next
                '
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(intALL_Cnt) + "名"
                ' The 052 totals go to TextBox28, TextBox25 and TextBox19, as in 021 and 051. Only
                ' 022 uses TextBox40 for the base total.
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox28"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SHIKYUGAKU_SYUMOKU, "#,0")) + "円"
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_KASANGAKU, "#,0")) + "円"
                DirectCast(srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = CStr(Format(intALL_SEIKYUGAKU, "#,0")) + "円"

            ElseIf (strREPORT_KIND = REPORT_ID_08) Then
                '[実績報告書：申請書]
                clsRpt080.editRecord(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_11) Then
                '[実績報告書：内訳書]
                clsRpt110.editRecord(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_14) Then
                '[実績報告書：その他図面]
                clsRpt140.editRecord(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_161) Then
                '[実績報告受理点検票：その他図面]
                clsRpt161.editRecord(dsReport)
                ' Rows are edited before the footer is created, the same order the inline branches
                ' above follow.
                clsRpt161.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_162) Then
                '[実績報告受理点検票：修正・追記依頼書]
                clsRpt162.editRecord(dsReport)
                ' For delegated reports this method adds no columns and writes no footer boxes
                ' itself. What the report shows comes from the called class working on the shared
                ' dsReport.
                clsRpt162.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_17) Then
                '[不支給決定通知書]
                clsRpt170.editRecord(dsReport)
                ' 170 pairs editRecord with createfooter. The 08, 11, 14 and 19 branches call only
                ' editRecord, and this method makes no footer call for them.
                clsRpt170.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_19) Then
                '[実績報告差戻し通知書]
                clsRpt190.editRecord(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_22) Then
                '[業種区分対象者情報（業種別の公表）]
                clsRpt220.editRecord(dsReport)
                ' 220 and 230 are both edited and footed by their own classes, in the same
                ' edit-then-footer order.
                clsRpt220.createfooter(dsReport)
            ElseIf (strREPORT_KIND = REPORT_ID_23) Then
                '[業種区分対象者情報（地区別の公表）]
                clsRpt230.editRecord(dsReport)
                clsRpt230.createfooter(dsReport)
            ElseIf (strREPORT_KIND = REPORT_ID_261) Then
                '[事業所総括票]
                clsRpt261.editRecord(dsReport)
                clsRpt261.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_262) Then
                '[事業所予定表]
                clsRpt262.editRecord(dsReport)
                clsRpt262.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_27) Then
                '[提出物一覧票]
                clsRpt270.editRecord(dsReport)
                clsRpt270.createfooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_381) Then
                '療養費支給申請(11)
                clsRpt381.editRecord(dsReport)
                ' 381 and 382 follow the same two-step pattern as the branches above. Each class
                ' gets the whole dataset and reads the tables and columns it needs from it.
                clsRpt381.createFooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_382) Then
                '療養費支給申請(22)
                clsRpt382.editRecord(dsReport)
                clsRpt382.createFooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_401) Then
                '療養費支給申請(4-1)
                clsRpt401.editRecord(dsReport)
                clsRpt401.createFooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_402) Then
                '療養費支給申請(4-2)
                clsRpt402.editRecord(dsReport)
                clsRpt402.createFooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_431) Then
                '療養費支給申請(4-3-1)
                clsRpt431.editRecord(dsReport)
                clsRpt431.createFooter(dsReport)

            ElseIf (strREPORT_KIND = REPORT_ID_432) Then
                '療養費支給申請(4-3-2)
                clsRpt432.editRecord(dsReport)
                ' 431 and 432 complete the delegated chain. After this call control goes straight
                ' to the Finally trace.
                clsRpt432.createFooter(dsReport)

            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' This runs on both success and failure, so every start trace has a matching end
            ' trace.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[clsReportCommon] editRecord：終了")
        End Try
    End Sub

 End Class
