' Builds and prepares one report: it picks a template by school type, fills the page header text
' boxes, and builds the header and detail SQL for the processing fiscal year. It also reshapes the
' detail rows into a display table with one row per certification ID. Both queries share the same
' joins and filters, driven by the same param list and clsDefine._intShoriNendo. editRecord
' expects dsReport to already hold a "REPORT_TABLE" with the columns selected by getPrintSQL.
' createHeader expects clsReportcommon.srReport to already be loaded with a template whose
' PageHeader has TextBox1 to TextBox3.
Option Explicit On

Imports System.Text

Public Class clsRpt140

#Region "定数"
    '帳票テーブル名
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
#End Region
    ''' <summary>
    ''' Public shared and writable, so whatever value it holds when getReportSyu runs is what the
    ''' caller receives; it starts at 0.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

#Region "対象の帳票のテンプレートを返す"
    ''' <summary>
    ''' 対象の帳票のテンプレートを返す
    ''' </summary>
    ''' <param name="ReportSyu"></param>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' ReportSyu is always overwritten. SelectedReport is set only for codes "01" to "04",
            ' with "01" and "04" sharing one template; any other code leaves the caller's value
            ' unchanged.
            ReportSyu = REPORT_TYPE
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki14.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki14.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki14.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "ヘッダーフィールドの設定をします"
    ''' <summary>
    ''' ヘッダーフィールドの設定をします
    ''' </summary>
    ''' <param name="dsReportHeader"></param>
    Public Shared Sub createHeader(ByVal dsReportHeader As DataSet)
        Try
            ' Only the first row of HEADER_TABLE is read, so an empty table throws here. The list
            ' order 0, 1, 2 is the order the values are later written to TextBox1, TextBox2 and
            ' TextBox3.
            Dim header_ArrayList As New ArrayList
            header_ArrayList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME").ToString) '設置区分（公立の場合は地方公共団体を表示）
            header_ArrayList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("SCHOOL_NAME").ToString) '学校名
            ' Substring(1) drops the first character of the course name, so a blank value throws
            ' ArgumentOutOfRangeException. The header query selects two CODE_NAME columns, and a
            ' data adapter names the second one CODE_NAME1 when filling the table.
            header_ArrayList.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0).Item("CODE_NAME1").ToString.Substring(1)) '学校課程

            ' Both "都道府県立" and "市町村立" are shown as "公立"; any other establishment name is shown
            ' unchanged.
            If header_ArrayList(0).ToString = "都道府県立" Or header_ArrayList(0).ToString = "市町村立" Then
                header_ArrayList(0) = "公立"
            End If

            Dim obj As Object
            ' Each control is looked up by name and cast directly, so a template without these
            ' PageHeader text boxes, or one where they are not TextBox controls, makes the cast or
            ' lookup fail.
            obj = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1")
            DirectCast(obj, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = header_ArrayList(0).ToString
            obj = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2")
            DirectCast(obj, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = header_ArrayList(1).ToString
            obj = clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3")
            DirectCast(obj, GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = header_ArrayList(2).ToString
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "表示用に修正"
    ''' <summary>
    ''' 表示用に修正
    ''' </summary>
    ''' <param name="dsReport"></param>
    Public Shared Sub editRecord(ByRef dsReport As DataSet)
        ' Adds REPORT_TABLE_CNV to the passed dataset, so calling this twice on the same dataset
        ' throws DuplicateNameException at the Add. All output columns are strings because every
        ' value is stored already formatted for display.
        Try

            '帳票用テーブルを追加
            dsReport.Tables.Add(New DataTable(C_REPORT_TABLE))
            '同じように帳票項目定義
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("RIMIT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BEFORE_FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BEFORE_REDUCE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BEFORE_RF_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("AFTER_FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("AFTER_REDUCE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("AFTER_RF_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BEFORE_SUPPLY", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BEFORE_ADDITION", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("AFTER_SUPPLY", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("AFTER_ADDITION", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("RIMIT_DAY", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))

            ' rowCount is the index of the next report row to create, and CERTIFICATION_ID holds
            ' the ID of the previous source row. dctTotal_Gendo and isGentei carry the running
            ' limit for the current ID across its source rows.
            Dim rowCount As Integer = 0                 '行カウント
            Dim GringKingaku As Decimal = 0             '月額限度額
            Dim dctTotal_Gendo As Decimal = 0           '月額限度額数量(加算)
            Dim isGentei As Boolean = False             '月額限度額があるか
            Dim CERTIFICATION_ID As String = ""         '認定ID

            With dsReport.Tables(C_REPORT_TABLE) '帳票テーブル

                ' Rows for one ID must be adjacent for the merge to work. The detail query orders
                ' by serial number and then certification ID, and emits one row per group of the
                ' ID; an ID that reappeared later would get a second report row.
                For Each dataRow As DataRow In dsReport.Tables("REPORT_TABLE").Rows
                    If CERTIFICATION_ID.Equals(dataRow.Item("CERTIFICATION_ID").ToString) = False Then
                        '別行のデータの場合（初回も含む）
                        '限度額の初期化
                        dctTotal_Gendo = 0
                        isGentei = False
                        '現在の修業証明書IDに更新
                        CERTIFICATION_ID = CStr(dataRow.Item("CERTIFICATION_ID"))
                        '新規行を追加
                        .Rows.Add()
                        .Rows(rowCount).Item("CERTIFICATION_ID") = dataRow.Item("CERTIFICATION_ID").ToString
                        .Rows(rowCount).Item("NAME") = dataRow.Item("NAME").ToString
                        '----- 上限額 -----
                        If dataRow.Item("CREDIT_FLAG").ToString = "0" Then
                            ' ①　取得区分=単位：月額限度額を表示
                            .Rows(rowCount).Item("RIMIT_CNV") = clsReportcommon.convReportDispAmount(dataRow.Item("MONTH_GENDO"), True)
                        Else
                            ' ②　取得区分=時間数:限度額×（J8登録単位数-J9的確取得単位数）
                            '未設定の場合は、空欄とする
                            If clsCommon.CheckSetValue(dataRow.Item("UNIT_GENDO")) = False _
                             Or clsCommon.CheckSetValue(dataRow.Item("REGISTER_KIKAN")) = False _
                            Or clsCommon.CheckSetValue(dataRow.Item("GROUP_CREDIT_REGISTER_UNITS")) = False Then
                            Else
                                ' The limit is computed only when the unit limit, the period and
                                ' the group's units are all set; otherwise nothing is added for
                                ' this row. It is counted only if the group's fee column for the
                                ' START_YM month is set. For example, two groups that each yield
                                ' 10000 with fees set show 10000, then 20000.
                                GringKingaku = clsCalcCommon.funcGetSikyuGendogakuTsuki(CDec(dataRow.Item("UNIT_GENDO")), CInt(dataRow.Item("REGISTER_KIKAN")), CInt(dataRow.Item("GROUP_CREDIT_REGISTER_UNITS")))
                                ' isGentei becomes true even when the fee check fails, so the row
                                ' shows the formatted total (possibly 0) rather than a blank.
                                isGentei = True
                                '各月の学費が入っていたら加算
                                If clsCommon.CheckSetValue(dataRow.Item("GROUP_FEES_AMOUNT_" & clsReportcommon.funcGetMonth(CDate(dataRow.Item("START_YM"))))) Then
                                    dctTotal_Gendo = dctTotal_Gendo + GringKingaku
                                End If
                            End If
                            '1件でも限度額を含む行があった場合、限度額の合計を表示する
                            If isGentei Then
                                .Rows(rowCount).Item("RIMIT_CNV") = clsReportcommon.convReportDispAmount(dctTotal_Gendo, True)
                            Else
                                .Rows(rowCount).Item("RIMIT_CNV") = ""
                            End If
                        End If
                        ' The before-change figures come from column 1 of
                        ' T_SHINSEIINFO_BEF_KINGAKU. The net amount is fee minus reduction, for
                        ' example 30000 - 10000 = 20000. CInt needs both values to be present, and
                        ' a DBNull there throws InvalidCastException.
                        .Rows(rowCount).Item("BEFORE_FEES_CNV") = clsReportcommon.convReportDispAmount(dataRow.Item("FEES_AMOUNT_1"), True)
                        .Rows(rowCount).Item("BEFORE_REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dataRow.Item("REDUCE_AMOUNT_1"), True)
                        .Rows(rowCount).Item("BEFORE_RF_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(CInt(dataRow.Item("FEES_AMOUNT_1")) - CInt(dataRow.Item("REDUCE_AMOUNT_1")), True)
                        .Rows(rowCount).Item("AFTER_FEES_CNV") = clsReportcommon.convReportDispAmount(dataRow.Item("FEES"), True)
                        .Rows(rowCount).Item("AFTER_REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(dataRow.Item("REDUCE_AMOUNT"), True)
                        .Rows(rowCount).Item("AFTER_RF_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(CInt(dataRow.Item("FEES")) - CInt(dataRow.Item("REDUCE_AMOUNT")), True)
                        .Rows(rowCount).Item("BEFORE_SUPPLY") = clsReportcommon.convReportDispAmount(dataRow.Item("BEF_TOTAL_AMOUNT"), True)
                        .Rows(rowCount).Item("BEFORE_ADDITION") = clsReportcommon.convReportDispAmount(dataRow.Item("BEF_ADD_AMOUNT"), True)
                        ' The month number from START_YM picks which of the twelve TOTAL_AMOUNT_n
                        ' and ADD_AMOUNT_n columns is shown. These come from the left-joined
                        ' detail table, so they may be null for an ID without detail rows.
                        .Rows(rowCount).Item("AFTER_SUPPLY") = clsReportcommon.convReportDispAmount(dataRow.Item("TOTAL_AMOUNT_" & clsReportcommon.funcGetMonth(CDate(dataRow.Item("START_YM")))), True)
                        .Rows(rowCount).Item("AFTER_ADDITION") = clsReportcommon.convReportDispAmount(dataRow.Item("ADD_AMOUNT_" & clsReportcommon.funcGetMonth(CDate(dataRow.Item("START_YM")))), True)
                        ' START_YM is read from the first column of that name, which is the
                        ' application's START_YM; the group's START_YM is selected later in the
                        ' query. It is rendered as a Japanese-era year and month.
                        .Rows(rowCount).Item("RIMIT_DAY") = clsWarekiCommon.str2Wareki(CDate(dataRow.Item("START_YM")), clsWarekiCommon.enDateType.e02GgYyMm, False)
                        .Rows(rowCount).Item("BIKOU") = dataRow.Item("BIKOU").ToString
                        ' rowCount advances only when a new ID starts, so continuation rows never
                        ' create report rows.
                        rowCount += 1
                    Else
                        '同一行のデータの場合（限度額の処理のみする）
                        '取得区分の確認
                        If dataRow.Item("CREDIT_FLAG").ToString = "0" Then
                            ' ①　取得区分=単位：無視
                        ElseIf dataRow.Item("CREDIT_FLAG").ToString = "1" Then
                            ' ②　取得区分=時間数:金額入力
                            If clsCommon.CheckSetValue(dataRow.Item("UNIT_GENDO")) = False _
                             Or clsCommon.CheckSetValue(dataRow.Item("REGISTER_KIKAN")) = False _
                             Or clsCommon.CheckSetValue(dataRow.Item("GROUP_CREDIT_REGISTER_UNITS")) = False Then
                            Else
                                ' Same computation and fee check as the first-row branch, so the
                                ' total keeps growing across all groups of the ID.
                                GringKingaku = clsCalcCommon.funcGetSikyuGendogakuTsuki(CDec(dataRow.Item("UNIT_GENDO")), CInt(dataRow.Item("REGISTER_KIKAN")), CInt(dataRow.Item("GROUP_CREDIT_REGISTER_UNITS")))
                                isGentei = True
                                '各月の学費が入っていたら加算
                                If clsCommon.CheckSetValue(dataRow.Item("GROUP_FEES_AMOUNT_" & clsReportcommon.funcGetMonth(CDate(dataRow.Item("START_YM"))))) Then
                                    dctTotal_Gendo = dctTotal_Gendo + GringKingaku
                                End If
                            End If
                            '最終行（限度額を入れている行）を上書き
                            If isGentei Then
                                ' The last report row is the current ID's row because its source
                                ' rows are adjacent. isGentei carries over from earlier rows, so
                                ' once any group had complete inputs the total is shown even if
                                ' this group's inputs are missing.
                                .Rows(.Rows.Count - 1).Item("RIMIT_CNV") = clsReportcommon.convReportDispAmount(dctTotal_Gendo, True)
                            Else
                                .Rows(.Rows.Count - 1).Item("RIMIT_CNV") = ""
                            End If
                        End If
                    End If
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "ヘッダー部データを返します"
    ''' <summary>
    ''' ヘッダー部データを返します
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function getPrintSQL_Header(param As ArrayList, bflg As Boolean) As StringBuilder
        ' Returns SQL for the distinct header values: two code names and the school name. param
        ' items 0 to 3 are matched to TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE, item 5 to
        ' CREDIT_FLAG, and item 4 is indexed by "07" only when bflg is true. Each item has its
        ' single quotes doubled before it is inserted into a literal.
        Try
            Dim sb As New StringBuilder
            Dim intIndex As Integer
            sb.AppendLine("SELECT DISTINCT ")
            sb.AppendLine("M_CODE_1.CODE_NAME, ")
            sb.AppendLine("M_CODE_2.CODE_NAME, ")
            sb.AppendLine("M_SCHOOL.SCHOOL_NAME ")
            sb.AppendLine("FROM ")
            ' Each of the six opening parentheses is closed by one join; adding or removing a join
            ' must keep the count matched.
            sb.AppendLine("((((((T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE) ")
            sb.AppendLine("INNER JOIN ")
            ' The two code rows are picked by CATEGORY_CODE '0007' and '0005' in the WHERE clause;
            ' without those filters, each code value could match rows in several categories.
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            ' The group subquery and M_GENDO add no selected columns here; DISTINCT collapses the
            ' extra rows they produce into one header row per distinct value set.
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("(SELECT ")
            sb.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            sb.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            sb.AppendLine("T_GROUP_INFO.START_YM, ")
            sb.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            sb.AppendLine("T_GROUP_INFO.UNITS, ")
            For intIndex = 1 To 12
                sb.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & intIndex.ToString & ", ")
                sb.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & intIndex.ToString & ", ")
            Next
            sb.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            sb.AppendLine("FROM ")
            sb.AppendLine("T_GROUP_INFO ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_JKSDAITYO_UNITS ")
            sb.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") AS T_GROUP ")
            sb.AppendLine("ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID) ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("( ")
            sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            ' With bflg true the query narrows to one state-management serial number, read from
            ' param item 4 under key "07".
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4)("07").ToString.Replace("'", "''") & "') ")
            End If
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='07') ")
            sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '" & param.Item(5).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sb.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            ' For processing year N, START_YM must fall between N-04-01 inclusive and (N+1)-04-01
            ' exclusive, which is the fiscal-year window.
            sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & clsDefine._intShoriNendo.ToString & "-04-01') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & (clsDefine._intShoriNendo + 1).ToString & "-04-01') ")
            sb.AppendLine(") ")
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

            getPrintSQL_Header = sb

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "明細部データを返します"
    ''' <summary>
    ''' 明細部データを返します
    ''' </summary>
    ''' <param name="param"></param>
    ''' <returns></returns>
    Public Shared Function getPrintSQL(param As ArrayList, bflg As Boolean) As StringBuilder
        ' sb is declared outside Try so that it can be returned after the block.
        Dim sb As New StringBuilder
        Try
            Dim intIndex As Integer

            sb.AppendLine("SELECT ")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            ' These column names are what editRecord reads; MONTH_GENDO, UNIT_GENDO, FEES and
            ' REDUCE_AMOUNT feed its limit and amount columns.
            sb.AppendLine("M_GENDO.MONTH_GENDO, ")
            sb.AppendLine("M_GENDO.UNIT_GENDO, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CREDIT_REGISTER_KIKAN, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CREDIT_REGISTER_UNITS, ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.FEES_AMOUNT_1, ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.REDUCE_AMOUNT_1, ")
            sb.AppendLine("T_JKSDAITYO_BASE.FEES, ")
            sb.AppendLine("T_JKSDAITYO_BASE.REDUCE_AMOUNT, ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.TOTAL_AMOUNT_1 AS BEF_TOTAL_AMOUNT, ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.ADD_AMOUNT_1 AS BEF_ADD_AMOUNT, ")
            sb.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ")
            sb.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ")
            sb.AppendLine("T_SHINSEIINFO.START_YM, ")
            sb.AppendLine("T_SHINSEIINFO.BIKOU, ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            ' T_GROUP.START_YM repeats a column name already selected. editRecord's START_YM
            ' therefore means the application's value, and this one arrives under a renamed
            ' column.
            sb.AppendLine("T_GROUP.GROUP_ID, ")
            sb.AppendLine("T_GROUP.START_YM, ")
            sb.AppendLine("T_GROUP.REGISTER_KIKAN, ")
            sb.AppendLine("T_GROUP.UNITS, ")
            sb.AppendLine("T_GROUP.CREDIT_REGISTER_UNITS AS GROUP_CREDIT_REGISTER_UNITS, ")
            ' The group fee columns are aliased GROUP_FEES_AMOUNT_n, the names editRecord checks
            ' by month. CREDIT_FLAG comes last without a comma, so every loop line can end with
            ' one.
            For intIndex = 1 To 12
                sb.AppendLine("T_GROUP.FEES_AMOUNT_" & intIndex.ToString & " AS GROUP_FEES_AMOUNT_" & intIndex.ToString & ", ")
                sb.AppendLine("T_GROUP.REDUCE_AMOUNT_" & intIndex.ToString & ", ")
                sb.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" & intIndex.ToString & ", ")
                sb.AppendLine("T_JKSDAITYO_DETAIL.ADD_AMOUNT_" & intIndex.ToString & ", ")
            Next
            sb.AppendLine("T_JKSDAITYO_BASE.CREDIT_FLAG ")
            sb.AppendLine("FROM ")
            ' The same six-level nesting as the header query, with the detail and group tables
            ' added as left joins.
            sb.AppendLine("((((((T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            sb.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_GENDO AS M_GENDO ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("T_JKSDAITYO_DETAIL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            ' The detail join is limited to the processing year and is a left join, so an ID
            ' without detail rows still appears, with null monthly totals.
            sb.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "')) ")
            sb.AppendLine("LEFT JOIN ")
            sb.AppendLine("(SELECT ")
            sb.AppendLine("T_GROUP_INFO.CERTIFICATION_ID, ")
            sb.AppendLine("T_GROUP_INFO.GROUP_ID, ")
            sb.AppendLine("T_GROUP_INFO.START_YM, ")
            sb.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")
            sb.AppendLine("T_GROUP_INFO.UNITS, ")
            For intIndex = 1 To 12
                sb.AppendLine("T_JKSDAITYO_UNITS.FEES_AMOUNT_" & intIndex.ToString & ", ")
                sb.AppendLine("T_JKSDAITYO_UNITS.REDUCE_AMOUNT_" & intIndex.ToString & ", ")
            Next
            sb.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS ")
            sb.AppendLine("FROM ")
            sb.AppendLine("T_GROUP_INFO ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_JKSDAITYO_UNITS ")
            sb.AppendLine("ON (T_GROUP_INFO.CERTIFICATION_ID = T_JKSDAITYO_UNITS.CERTIFICATION_ID) ")
            sb.AppendLine("AND (T_GROUP_INFO.GROUP_ID = T_JKSDAITYO_UNITS.GROUP_ID) ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("((T_JKSDAITYO_UNITS.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sb.AppendLine(") AS T_GROUP ")
            ' One output row is produced for each group of the ID in the processing year; this is
            ' what editRecord merges into a single report row.
            sb.AppendLine("ON  T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP.CERTIFICATION_ID ")
            sb.AppendLine("WHERE ")
            sb.AppendLine("( ")
            sb.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4)("07").ToString.Replace("'", "''") & "') ")
            End If
            ' Same fixed status, apply-kind and credit-flag filters as the header query, but
            ' without the code-category filters, since M_CODE is not joined here.
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='07') ")
            sb.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '" & param.Item(5).ToString.Replace("'", "''") & "') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & clsDefine._intShoriNendo.ToString & "-04-01') ")
            sb.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & (clsDefine._intShoriNendo + 1).ToString & "-04-01') ")
            sb.AppendLine(") ")
            ' Sorting by certification ID within each serial number keeps an ID's group rows
            ' adjacent, which editRecord relies on.
            sb.AppendLine("ORDER BY ")
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")
        Catch ex As Exception
            Throw ex
        End Try
        Return sb
    End Function
#End Region

End Class
