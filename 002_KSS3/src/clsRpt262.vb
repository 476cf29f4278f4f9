' Builds the data and text for a section report of students whose applications have status '3',
' application type '03' and credit flag '1', and picks one of three layouts by school type. The
' two SQL builders share the same joins and filters. createHeader reads their results from a table
' named HEADER_TABLE, and editRecord reads them from REPORT_TABLE. createHeader fills the page
' header of the shared clsReportcommon.srReport. editRecord converts REPORT_TABLE into display
' strings in a new table and stores the head count and totals on its first row. createfooter then
' copies those totals into the report footer, so it must run after editRecord.
Option Explicit On

Imports System.Text
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document.Section

Public Class clsRpt262

    ''' <summary>
    ''' Name of the display table that editRecord adds to the data set and createfooter reads back.
    ''' Adding a table with this name twice to the same DataSet throws, so editRecord runs once per
    ''' data set.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"

    ''' <summary>
    ''' Value that getReportSyu hands back as the report kind. It is Shared and writable, so a
    ''' change here affects every later call.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

    '帳票種類の取得
    '（引数１）出力帳票の種類
    '（引数２）出力帳票(rpxファイル名)
    '（引数３）学校種
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, _
                            ByRef SelectedReport As String, _
                            ByVal SchoolShu As String)
        ' School type codes "01" and "04" share one layout, while "02" and "03" each get their
        ' own. Any other code leaves SelectedReport as the caller passed it.
        Try
            '出力帳票の種類
            ReportSyu = REPORT_TYPE

            If (SchoolShu = "01" Or SchoolShu = "04") Then
                SelectedReport = "KokusiYoshiki26-2.rpx"            '国のみ記入様式
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki26-2.rpx"           '県立記入様式
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki26-2.rpx"           '市立記入様式
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '*******************************************************************************
    '  機能    : 帳票のヘッダー取得処理を行う
    '  戻り値  : なし
    '  機能説明: 
    '
    '　 備考    : 
    '*******************************************************************************
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)

        ' Only the first row of HEADER_TABLE is read, so an empty table makes Rows(0) throw, and
        ' the exception is rethrown to the caller.
        Try
            '処理に使用する項目の定義
            Dim ary As New ArrayList

            '機関の種類・所管
            ary.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString)
            '該当校名称
            ary.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString)
            '該当コース名称
            ary.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1))
            '出力年月日
            ary.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString), clsWarekiCommon.enDateType.e12RyGgYyMm, True))

            ' Both prefectural and municipal kinds print as the single word for public. Any other
            ' kind name prints unchanged.
            If ary(0).ToString() = "都道府県立" Or ary(0).ToString() = "市町村立" Then ary(0) = "公立"

            ' The rpx chosen by getReportSyu must have a section named PageHeader holding TextBox1
            ' to TextBox4, filled in the order kind, school, course and wareki start month.
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), SectionReportModel.TextBox).Text = ary(0).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), SectionReportModel.TextBox).Text = ary(1).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), SectionReportModel.TextBox).Text = ary(2).ToString()
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), SectionReportModel.TextBox).Text = ary(3).ToString()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '*******************************************************************************
    '  機能    : レコードの編集処理を行う
    '  戻り値  : なし
    '  機能説明: 
    '
    '　 備考    : 
    '*******************************************************************************
    Public Shared Sub editRecord(ByRef dsReport As DataSet)

        ' rowCount starts as the raw detail row count. The duplicate pass below takes one off for
        ' each repeated row of a certificate, so it ends as the number of distinct certificates.
        Try
            '処理に使用する項目の定義
            Dim rowCount As Integer = dsReport.Tables("REPORT_TABLE").Rows.Count
            ' Running totals for the whole report. Despite their names, nKikinGaku collects
            ' PLAN_BASE_AMOUNT, nKanzangaku collects PLAN_ADD_AMOUNT and nKikinHasu collects
            ' PLAN_PAY_AMOUNT. They end up in BASETOTAL, ADDTOTAL and PAYTOTAL.
            Dim nKikinGaku As Integer = 0
            ' Per-row working values: the fee and reduction after rounding, and their difference.
            ' They are reset or overwritten on every row.
            Dim nKikinGaku_int As Decimal = 0
            Dim nKikinHasu As Integer = 0
            Dim nJitugaku As Decimal = 0
            Dim nKanzangaku As Integer = 0
            Dim nKanzangaku_int As Decimal = 0
            Dim sikyuGendoGaku As Decimal = 0      '支給限度額

            '****************************************************************************************
            Dim dr As DataRow

            'A88 個人毎情報 --追加更新情報取得
            '表示項目をテーブルに追加する
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))

            'クラス　追加更新用
            '証明書ID
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            '氏名
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            '単位あたり授業料額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))
            '登録開始月
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_REGISTER_KIKAN_CNV", GetType(String)))
            '登録単位数
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_REGISTER_UNITS_CNV", GetType(String)))
            '授業料額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(String)))
            '免除額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))
            '差額実額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("JITUGAKU_CNV", GetType(String)))
            '所得限度額_より広
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("RIMIT_CNV", GetType(String)))
            '所得限度額区分　'加算区分　'適用開始時の所得限度額区分の値を表示
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(String)))
            'プラン毎の支給額合計　訓練基本額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))
            'プラン毎の支給額合計　訓練加算額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))
            'プラン毎の支給額合計　支給額合計
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))
            '収入認定期間
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(String)))
            'その他の特記事項
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))
            '上の計算用集計
            '授業料
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(Integer)))
            'プラン毎の支給額合計　訓練基本額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(Integer)))
            'プラン毎の支給額合計　訓練加算額
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(Integer)))
            'プラン毎の支給額合計　支給額合計
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(Integer)))

            ' The IsDBNull calls above discard their result, so only Columns.Add matters there.
            ' The string columns hold per-row display text, and the Integer columns are filled on
            ' row 0 only. cnt is the index of the row just added to REPORT_TABLE_CNV. Each source
            ' row adds exactly one row, in the same order, so index cnt means the same record in
            ' both tables. The duplicate pass relies on that.
            Dim cnt As Integer = 0
            '表示単位で繰り返し
            '***** 集計処理
            With dsReport.Tables(C_REPORT_TABLE)
                ' One display row per detail row. A certificate with several T_GROUP_INFO rows
                ' therefore appears several times here until the pass after this loop blanks its
                ' repeats.
                For Each dr In dsReport.Tables("REPORT_TABLE").Rows

                    '行追加
                    .Rows.Add()

                    'クラステーブルに番号やクラス名等をセット
                    .Rows(cnt).Item("CERTIFICATION_ID") = dr.Item("CERTIFICATION_ID").ToString()           '証明書ID
                    .Rows(cnt).Item("NAME") = dr.Item("NAME")            '氏名

                    ' convReportDispAmount is called with True throughout. Its "-" result is
                    ' treated below as an amount that cannot be shown.
                    .Rows(cnt).Item("CREDIT_UNIT_FEES_CNV") = clsReportcommon.convReportDispAmount(dr.Item("CREDIT_UNIT_FEES"), True)            '単位あたり授業料額
                    .Rows(cnt).Item("CREDIT_REGISTER_KIKAN_CNV") = clsReportcommon.convReportDispMonth(dr.Item("REGISTER_KIKAN").ToString())      '登録開始月
                    .Rows(cnt).Item("CREDIT_REGISTER_UNITS_CNV") = clsReportcommon.convReportDispUnits(dr.Item("UNITS").ToString())         '登録単位数

                    .Rows(cnt).Item("FEES_CNV") = clsReportcommon.convReportDispAmount(dr.Item("FEES"), True)            '授業料額
                    .Rows(cnt).Item("REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr.Item("REDUCE_MONTH"), True)            '免除額
                    .Rows(cnt).Item("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr.Item("PLAN_BASE_AMOUNT"), True)            'プラン毎の支給額合計　訓練基本額
                    .Rows(cnt).Item("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr.Item("PLAN_ADD_AMOUNT"), True)            'プラン毎の支給額合計　訓練加算額
                    .Rows(cnt).Item("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dr.Item("PLAN_PAY_AMOUNT"), True)            'プラン毎の支給額合計　支給額合計

                    .Rows(cnt).Item("BIKOU") = dr.Item("BIKOU").ToString()            '備考

                    '授業料端数修正
                    If clsCommon.CheckSetValue(dr.Item("FEES").ToString) = True Then
                        ' An unset fee counts as 0. Otherwise HOSEI_GAKU is added before flooring,
                        ' so the fee is cut to a whole amount only after that adjustment.
                        nKikinGaku_int = Math.Floor((CDec(dr.Item("FEES")) + clsCalcCommon.HOSEI_GAKU))
                    Else
                        nKikinGaku_int = 0
                    End If

                    '免除
                    If clsCommon.CheckSetValue(dr.Item("REDUCE_MONTH").ToString) = True Then
                        ' The reduction is rounded the same way as the fee, and an unset reduction
                        ' counts as 0.
                        nKanzangaku_int = Math.Floor((CDec(dr.Item("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU))
                    Else
                        nKanzangaku_int = 0
                    End If

                    '差額実額
                    If clsReportcommon.convReportDispAmount(dr.Item("FEES").ToString, True) <> "-" Then
                        ' The difference uses the two floored amounts. For example, 12000 and 4000
                        ' give 8000, while 3000 and 5000 give -2000, which prints as "-".
                        nJitugaku = CDec(nKikinGaku_int - nKanzangaku_int)
                        nJitugaku = Math.Floor(nJitugaku)
                        If nJitugaku >= 0 Then
                            .Rows(cnt).Item("JITUGAKU_CNV") = clsReportcommon.convReportDispAmount(nJitugaku, True)            '差額実額
                        Else
                            .Rows(cnt).Item("JITUGAKU_CNV") = "-"
                        End If
                    Else
                        ' When the fee itself displays as "-", no difference is computed. This
                        ' check uses the display conversion, while the rounding above uses
                        ' CheckSetValue.
                        .Rows(cnt).Item("JITUGAKU_CNV") = "-"
                    End If

                    '支給限度額 算出
                    If clsCommon.CheckSetValue(dr.Item("UNIT_GENDO")) = False Or _
                        clsCommon.CheckSetValue(dr.Item("REGISTER_KIKAN")) = False Or _
                        clsCommon.CheckSetValue(dr.Item("CREDIT_REGISTER_UNITS")) = False Then
                        ' If any of the unit limit, the registration period or the registered
                        ' units is unset, the limit is 0. That 0 is then formatted like any other
                        ' amount.
                        sikyuGendoGaku = 0
                    Else
                        sikyuGendoGaku = clsCalcCommon.funcGetSikyuGendogakuTsuki(CDec(dr.Item("UNIT_GENDO")), CInt(dr.Item("REGISTER_KIKAN")), CInt(dr.Item("CREDIT_REGISTER_UNITS")))
                    End If

                    .Rows(cnt).Item("RIMIT_CNV") = clsReportcommon.convReportDispAmount(sikyuGendoGaku, True)                 '上限額

                    ' The start date comes from the header data set, not from the row, so it is
                    ' the same for every row. clsReportcommon.dsReportHeader must be loaded before
                    ' editRecord runs. funcGetMonth picks the suffix of the KASAN_KBN_ column read
                    ' next, so it must yield 1 to 12 to match the twelve columns selected by
                    ' getPrintSQL. Any other value makes the column lookup throw.
                    Dim dtKStart As Date = CDate(clsCommon.funcStartKikan(CDate(clsReportcommon.dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("START_YM").ToString())))   '収入認定期間名称 取得用で年、月を造成

                    '所得限度額区分　'加算区分　'適用開始時の所得限度額区分の値を表示
                    .Rows(cnt).Item("KASAN_KBN_NAME") = clsCommon.ConvSyotokuGendoName(dr.Item("KASAN_KBN_" & clsReportcommon.funcGetMonth(dtKStart)).ToString(), clsDefine._strSchoolShu, clsDefine._strSchoolCource)            '所得限度額区分　'加算区分　'月フィールドの指定（月ごとで取得月を変更）

                    ' The income period text is built from the same start date, so it is also
                    ' identical on every row.
                    .Rows(cnt).Item("INCOME_KIKAN") = clsCommon.funcGeIncomeKikan(dtKStart)            '収入認定期間名称　入力された'開始月から１２カ月間

                    '計算用関数に添字とフィールド指定
                    clsReportcommon.calcTotalData(dr.Item("PLAN_BASE_AMOUNT"), nKikinGaku)            '集計計算処理をコールする　訓練基本額
                    ' Each row's plan amounts are passed to calcTotalData together with the
                    ' running totals: PLAN_BASE_AMOUNT with nKikinGaku, PLAN_ADD_AMOUNT with
                    ' nKanzangaku and PLAN_PAY_AMOUNT with nKikinHasu. The duplicate pass below
                    ' uses the same pairing when it subtracts.
                    clsReportcommon.calcTotalData(dr.Item("PLAN_ADD_AMOUNT"), nKanzangaku)            '集計計算処理をコールする　訓練加算額
                    clsReportcommon.calcTotalData(dr.Item("PLAN_PAY_AMOUNT"), nKikinHasu)             '集計計算処理をコールする　支給額合計

                    ' This keeps cnt equal to the index of the next row to be added.
                    cnt = cnt + 1

                Next
            End With
            '***** 集計処理ここまで
            '****************************************************************************************

            '証明書IDごとに件数が２件以上で３件目の起算に基づいて計算した内容の行を消去する。
            '削除件数分rowCountを減ずる
            'さらにトータル金額を算出するため計算した内容を減ずる。

            Dim strKey As String = Nothing
            Dim i As Integer
            Dim j As Integer
            ' The upper bound is evaluated once at loop entry. The loop variable is also advanced
            ' inside the body to skip rows already handled as part of a group.
            For i = 0 To (dsReport.Tables("REPORT_TABLE").Rows.Count - 1)
                strKey = dsReport.Tables("REPORT_TABLE").Rows(i).Item("CERTIFICATION_ID").ToString

                'strKeyに該当する行数を取得する
                ' Counts this row and the rows directly after it that carry the same ID.
                cnt = 1
                ' AndAlso stops Rows(i + cnt) from being read once i + cnt passes the last row.
                Do While i + cnt < dsReport.Tables("REPORT_TABLE").Rows.Count AndAlso dsReport.Tables("REPORT_TABLE").Rows(i + cnt).Item("CERTIFICATION_ID").ToString = strKey
                    cnt += 1
                Loop

                ' The range i to i+cnt-1 covers only the adjacent rows with this ID, which the SQL
                ' ordering groups together. For an ID on rows 4, 5 and 6, cnt is 3, rows 5 and 6
                ' are blanked and rowCount drops by 2.
                If cnt >= 2 Then
                    ' Only the certificate-level columns of the repeated rows are blanked. Fee,
                    ' reduction, difference, registration month, units, limit and remarks stay
                    ' visible on every row.
                    For j = i + 1 To i + cnt - 1

                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("CERTIFICATION_ID") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("NAME") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("CREDIT_UNIT_FEES_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("KASAN_KBN_NAME") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("PLAN_BASE_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("PLAN_ADD_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("PLAN_PAY_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(j).Item("INCOME_KIKAN") = "-"


                        'レコードの総数減ずる
                        rowCount -= 1

                        '上の計算用集計を減ずる
                        '授業料
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_BASE_AMOUNT")) = True Then
                            ' The repeated rows' plan amounts are taken back out of the running
                            ' totals, using the raw values in REPORT_TABLE. Unset values are
                            ' skipped here just as they are on the adding side.
                            nKikinGaku = CInt(nKikinGaku - dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_BASE_AMOUNT"))
                        End If
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_ADD_AMOUNT")) = True Then
                            nKanzangaku = CInt(nKanzangaku - dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_ADD_AMOUNT"))
                        End If
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_PAY_AMOUNT")) = True Then
                            nKikinHasu = CInt(nKikinHasu - dsReport.Tables("REPORT_TABLE").Rows(j).Item("PLAN_PAY_AMOUNT"))
                        End If

                    Next

                    ' With the For step of one, this moves i to the first row after the group. For
                    ' a group on rows 4 to 6, i becomes 6 here and the next pass starts at 7.
                    i += cnt - 1

                End If
            Next

            'トータルの件数と金額の算出結果をテーブルに追加する
            'トータルの件数
            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TOTAL") = rowCount
            'トータル金額
            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("BASETOTAL") = nKikinGaku
            ' The count and the three totals are stored on row 0 only, which is where createfooter
            ' reads them. For IDs A, A, B, C, C, C, TOTAL is 6 - 1 - 2 = 3. If REPORT_TABLE is
            ' empty, there is no row 0 and these assignments throw.
            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("ADDTOTAL") = nKanzangaku
            dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("PAYTOTAL") = nKikinHasu

            '****************************************************************************************

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '*******************************************************************************
    '  機能    : フッター情報の編集処理を行う
    '  戻り値  : なし
    '  機能説明: 
    '
    '　 備考    : 
    '*******************************************************************************
    Public Shared Sub createfooter(ByRef dsReport As DataSet)

        ' editRecord must have run first, because this reads row 0 of the table it creates.
        Try

            ' TOTAL is printed with the counter word for persons appended. The three amounts go
            ' through the same display conversion used for the rows.
            Dim dt As DataTable = dsReport.Tables(C_REPORT_TABLE)

            'totalを追加する
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox22"), SectionReportModel.TextBox).Text = dt.Rows(0).Item("TOTAL") & "名"

            'totalBaseを追加する
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox40"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0).Item("BASETOTAL"), True)

            'totalAddを追加する
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox25"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0).Item("ADDTOTAL"), True)

            'totalPayを追加する
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox19"), SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dt.Rows(0).Item("PAYTOTAL"), True)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '*******************************************************************************
    '  機能    : ヘッダー情報用のSQLステートメントを取得する
    '  戻り値  : SQLステートメント
    '  機能説明: 
    '
    '　 備考    : 
    '*******************************************************************************
    Public Shared Function getPrintSQL_Header( _
                ByVal param As ArrayList, _
                ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder

        ' DISTINCT collapses the repeated rows that the T_GROUP_INFO join produces for each
        ' certificate, so createHeader's Rows(0) sees one set of header values. CODE_NAME is
        ' selected twice, once per code alias.
        Try
            Dim strSQL As New StringBuilder
            strSQL.AppendLine("SELECT DISTINCT ")
            strSQL.AppendLine("M_CODE_1.CODE_NAME, ")
            strSQL.AppendLine("M_CODE_2.CODE_NAME, ")
            strSQL.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strSQL.AppendLine("T_SHINSEIINFO.START_YM ")
            strSQL.AppendLine("FROM ")
            ' Each join except the last closes one of the six leading parentheses, so adding or
            ' removing a join needs a matching change to this count.
            strSQL.AppendLine("((((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            ' The code master is joined on value alone. The CATEGORY_CODE filters in the WHERE
            ' clause restrict M_CODE_1 to school kinds and M_CODE_2 to courses, and without them
            ' one value would match entries in every category.
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            ' Only the add-on records of the processing year are joined. A certificate without one
            ' still appears, because this is a LEFT JOIN.
            strSQL.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')) ")
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            strSQL.AppendLine("WHERE ")

            ' param holds the prefecture, school type, school and course at indexes 0 to 3. Single
            ' quotes are doubled before they go inside the SQL literals.
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")          '都道府県
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")    '学種
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")     '学校
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")        'コース
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            strSQL.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            strSQL.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")

            ' With bflg set, the query is narrowed to one serial number. That number is read from
            ' param(4) under the key "03", so param must then have a fifth element indexable by
            ' that key.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("03").ToString.Replace("'", "''") & "') ")
            End If
            ' Only certified applications (status '3', type '03') with credit flag '1' are
            ' reported.
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")              '認定通知
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")      '認定済み
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")    '30単位＝１

            ' A non-empty key limits START_YM to a one-month window starting at the key. The key
            ' must parse with CDate, and the upper bound is written as yyyy-MM-dd.
            If Not strKey = "" Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & (CDate(strKey).AddMonths(1)).ToString("yyyy-MM-dd") & "') ")
            End If
            ' This closes the parenthesis opened at the start of the WHERE conditions.
            strSQL.AppendLine(") ")
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID,")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID; ")

            getPrintSQL_Header = strSQL

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    '*******************************************************************************
    '  機能    : 明細情報を取得し、表示処理を行う
    '  戻り値  : なし
    '  機能説明: 
    '
    '　 備考    : 
    '*******************************************************************************
    Public Shared Function getPrintSQL( _
                ByVal param As ArrayList, _
                ByVal bflg As Boolean, Optional ByVal strKey As String = "") As StringBuilder

        ' strSQL is declared outside the Try so that it can be returned after it.
        Dim strSQL As New StringBuilder

        Try
            strSQL.AppendLine("SELECT ")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")      '証明書ID
            strSQL.AppendLine("T_JKSDAITYO_BASE.NAME, ")      '氏名
            strSQL.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")   '単位あたり授業料額

            '登録開始月 追加修正部
            strSQL.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")   '開始年

            strSQL.AppendLine("T_GROUP_INFO.UNITS, ")        '登録単位数

            strSQL.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS, ")        '登録単位数 追加修正部

            strSQL.AppendLine("T_GROUP_INFO.FEES, ")         '授業料額
            strSQL.AppendLine("T_GROUP_INFO.REDUCE_MONTH, ")          '免除額
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")          'プラン毎の支給額合計　訓練基本額
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")          'プラン毎の支給額合計　訓練加算額
            strSQL.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")          'プラン毎の支給額合計　支給額合計

            ' Columns KASAN_KBN_1 to KASAN_KBN_12 run from April to March. editRecord reads the
            ' one that matches the header start month.
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_1, ")     '加算区分　４月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_2, ")     '加算区分　５月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_3, ")     '加算区分　６月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_4, ")     '加算区分　７月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_5, ")     '加算区分　８月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_6, ")     '加算区分　９月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_7, ")     '加算区分　１０月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_8, ")     '加算区分　１１月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_9, ")     '加算区分　１２月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_10, ")    '加算区分　１月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_11, ")    '加算区分　２月
            strSQL.AppendLine("T_JKSDAITYO_KASAN.KASAN_KBN_12, ")    '加算区分　３月
            strSQL.AppendLine("T_SHINSEIINFO.BIKOU, ")                '備考
            strSQL.AppendLine("M_GENDO.UNIT_GENDO ")        '上限単位数
            strSQL.AppendLine("FROM ")
            ' Five leading parentheses, one closed by each join except the final LEFT JOIN.
            strSQL.AppendLine("(((((T_JKSDAITYO_BASE ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            strSQL.AppendLine("INNER JOIN ")
            strSQL.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")

            '加算情報
            strSQL.AppendLine("LEFT JOIN ")
            strSQL.AppendLine("T_JKSDAITYO_KASAN ")
            strSQL.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_KASAN.CERTIFICATION_ID) ")
            strSQL.AppendLine("AND (T_JKSDAITYO_KASAN.TARGET_YEAR = '" & clsDefine._intShoriNendo & "')) ")

            '登録単位情報
            strSQL.AppendLine("LEFT JOIN ")
            ' This join yields one row per group of a certificate, or a single row with empty
            ' group fields when there is none. editRecord collapses the repeats.
            strSQL.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")

            strSQL.AppendLine("WHERE ")
            strSQL.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param(0).ToString.Replace("'", "''") & "') ")          '都道府県
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param(1).ToString.Replace("'", "''") & "') ")    '学種
            strSQL.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param(2).ToString.Replace("'", "''") & "') ")     '学校
            strSQL.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param(3).ToString.Replace("'", "''") & "') ")        'コース
            strSQL.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' These filters repeat getPrintSQL_Header's, so the detail rows and the header
            ' describe the same set of records.
            If bflg = True Then
                strSQL.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param(4)("03").ToString.Replace("'", "''") & "') ")
            End If
            strSQL.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")              '認定通知
            strSQL.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='03') ")      '認定済み
            strSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")    '30単位＝１

            If Not strKey = "" Then
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & strKey.Replace("'", "''") & "') ")
                strSQL.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & (CDate(strKey).AddMonths(1)).ToString("yyyy-MM-dd") & "') ")
            End If
            strSQL.AppendLine(") ")
            ' Ordering by certificate ID keeps a certificate's rows next to each other.
            ' editRecord's duplicate count only looks at adjacent rows.
            strSQL.AppendLine("ORDER BY ")
            strSQL.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strSQL.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID,")
            strSQL.AppendLine("T_GROUP_INFO.GROUP_ID; ")
        Catch ex As Exception
            Throw ex
        End Try

        getPrintSQL = strSQL

    End Function

End Class
