''' <summary>
''' Builds a tabular report from school-application data. It picks a layout file by school type and
''' produces two SQL queries that return a StringBuilder to the caller: a header query and a detail
''' query. It then reshapes the fetched detail rows into a display table and fills the page header
''' and report footer of the shared report clsReportcommon.srReport. Header data is read from
''' HEADER_TABLE and detail data from REPORT_TABLE of a DataSet. editRecord adds REPORT_TABLE_CNV
''' and stores the totals on its first row, which createfooter then reads, so editRecord must run
''' before createfooter. Every member is Shared, and the class keeps no state of its own besides
''' REPORT_TYPE.
''' </summary>
Public Class clsRpt162
    ''' <summary>
    ''' Name of the display table that editRecord adds to the DataSet with Tables.Add. Because a
    ''' DataSet cannot hold two tables with the same name, each DataSet can go through editRecord
    ''' only once.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE_CNV"
    ''' <summary>
    ''' Value that getReportSyu copies into ReportSyu. It starts at 0 and, being Public Shared, can
    ''' be changed by any caller before getReportSyu runs.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 0

    ''' <summary>
    ''' 帳票種類を取得します
    ''' </summary>
    ''' <param name="ReportSyu">帳票区分</param>
    ''' <param name="SelectedReport">選択帳票名</param>
    ''' <param name="SchoolShu">校種</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE
            ' Maps school type codes to layout files: "01" and "04" share the Kokusi layout, "02"
            ' uses Kenritu and "03" uses Itiritu. Any other code leaves SelectedReport as the
            ' caller passed it, because this ByRef argument is never assigned then.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki16-2.rpx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki16-2.rpx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki16-2.rpx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダー生成。
    ''' </summary>
    ''' <param name="dsReportHeader">ヘッダーデータ格納データセット</param>
    ''' <remarks></remarks>
    Public Shared Sub createHeader(dsReportHeader As System.Data.DataSet)
        Try

            'ヘッダーに表示する情報を格納(例）課程：全日制、学校名...）
            Dim templ As New ArrayList
            ' Only the first row of HEADER_TABLE is read. Further rows are ignored, and an empty
            ' table makes Rows(0) throw, which the Catch rethrows.
            templ.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME").ToString())    '課程
            templ.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("SCHOOL_NAME").ToString())  '校名
            ' CODE_NAME1 carries the course name, the second CODE_NAME column of the header query.
            ' Substring(1) drops its first character, so "Xabc" prints as "abc", and an empty
            ' value throws.
            templ.Add(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("CODE_NAME1").ToString().Substring(1))  '学科
            ' START_YM is parsed with CDate and shown as an era-based year and month through
            ' clsWarekiCommon. A value CDate cannot parse raises an exception that is rethrown.
            templ.Add(clsWarekiCommon.str2Wareki(CDate(dsReportHeader.Tables("HEADER_TABLE").Rows(0)("START_YM").ToString()), clsWarekiCommon.enDateType.e12RyGgYyMm, True))  '作成日時

            '課程が「都道府県立」「市町村立」は「公立」に切り替えよ
            If templ(0).ToString() = "都道府県立" Or templ(0).ToString() = "市町村立" Then
                templ(0) = "公立"
            End If

            'ヘッダーに各種情報を設定
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox1"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = templ(0).ToString()        '課程
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox2"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = templ(1).ToString()        '校名
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox3"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = templ(2).ToString()        '学科
            CType(clsReportcommon.srReport.Sections("PageHeader").Controls("TextBox4"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = templ(3).ToString()        '作成日時
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 明細データ編集。
    ''' </summary>
    ''' <param name="dsReport">帳票データ格納データセット</param>
    ''' <remarks></remarks>
    Public Shared Sub editRecord(ByRef dsReport As System.Data.DataSet)
        ' editRecord builds REPORT_TABLE_CNV one row per REPORT_TABLE row, in the same order, so
        ' row i of both tables is the same record. The duplicate pass below depends on that match.
        ' The decimal variables are reused across rows and reassigned in every branch.
        Dim strCertId As String
        Dim intRow As Integer
        Dim decFees As Decimal
        Dim decJitugaku As Decimal
        Dim decReduce As Decimal
        Dim decRimit As Decimal
        Dim intAddTotal As Integer
        Dim intBaseTotal As Integer
        Dim intPayTotal As Integer
        Dim intTotal As Integer
        Dim intIndex As Integer
        Dim intDup As Integer
        Try
            ' intTotal starts as the raw row count and drops by one for each dashed duplicate, so
            ' it ends as the number of certificate runs. Example: 5 rows in which one ID appears
            ' three times gives 5 - 2 = 3.
            intTotal = dsReport.Tables("REPORT_TABLE").Rows.Count
            decFees = 0
            decReduce = 0
            decJitugaku = 0
            decRimit = 0
            intBaseTotal = 0
            intAddTotal = 0
            intPayTotal = 0

            '変換後データ格納テーブル作成
            dsReport.Tables.Add(New System.Data.DataTable(C_REPORT_TABLE))
            ' Every display column is String so that "-" and formatted amounts both fit. Only the
            ' four total columns are Integer, and they are filled on row 0 alone.
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CERTIFICATION_ID", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_UNIT_FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REGISTER_KIKAN_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("CREDIT_REGISTER_UNITS_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("FEES_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("REDUCE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("JITUGAKU_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("RIMIT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("KASAN_KBN_NAME", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_BASE_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_ADD_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PLAN_PAY_AMOUNT_CNV", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("INCOME_KIKAN", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BIKOU", GetType(String)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("TOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("BASETOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("ADDTOTAL", GetType(Integer)))
            IsDBNull(dsReport.Tables(C_REPORT_TABLE).Columns.Add("PAYTOTAL", GetType(Integer)))

            intRow = 0
            With dsReport.Tables(C_REPORT_TABLE)
                For Each drRow As System.Data.DataRow In dsReport.Tables("REPORT_TABLE").Rows
                    ' Rows.Add() with no arguments appends an empty row. intRow tracks its index
                    ' because the With block targets the new table while the loop walks the source
                    ' table.
                    .Rows.Add()
                    .Rows(intRow)("CERTIFICATION_ID") = drRow("CERTIFICATION_ID").ToString()
                    .Rows(intRow)("NAME") = drRow("NAME")
                    .Rows(intRow)("CREDIT_UNIT_FEES_CNV") = clsReportcommon.convReportDispAmount(drRow("CREDIT_UNIT_FEES"), True)
                    .Rows(intRow)("KASAN_KBN_NAME") = clsReportcommon.convReportDispNon(drRow("KASAN_KBN_NAME").ToString())
                    .Rows(intRow)("PLAN_BASE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow("PLAN_BASE_AMOUNT"), True)
                    .Rows(intRow)("PLAN_ADD_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow("PLAN_ADD_AMOUNT"), True)
                    .Rows(intRow)("PLAN_PAY_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(drRow("PLAN_PAY_AMOUNT"), True)
                    .Rows(intRow)("INCOME_KIKAN") = clsReportcommon.convReportDispNon(drRow("INCOME_KIKAN").ToString())
                    .Rows(intRow)("BIKOU") = drRow("BIKOU").ToString()
                    .Rows(intRow)("REGISTER_KIKAN_CNV") = clsReportcommon.convReportDispMonth(drRow("REGISTER_KIKAN").ToString())
                    ' CREDIT_REGISTER_UNITS_CNV is filled from the UNITS column. The
                    ' CREDIT_REGISTER_UNITS column is read only for the limit calculation further
                    ' down.
                    .Rows(intRow)("CREDIT_REGISTER_UNITS_CNV") = clsReportcommon.convReportDispUnits(drRow("UNITS").ToString())

                    '授業料
                    If clsCommon.CheckSetValue(drRow("FEES").ToString()) Then
                        decFees = Math.Floor(CDec(drRow("FEES")) + clsCalcCommon.HOSEI_GAKU)
                    Else
                        decFees = 0
                    End If
                    .Rows(intRow)("FEES_CNV") = clsReportcommon.convReportDispAmount(decFees, True)

                    '軽減額
                    If clsCommon.CheckSetValue(drRow("REDUCE_MONTH").ToString()) Then
                        decReduce = Math.Floor(CDec(drRow("REDUCE_MONTH")) + clsCalcCommon.HOSEI_GAKU)
                    Else
                        decReduce = 0
                    End If
                    .Rows(intRow)("REDUCE_AMOUNT_CNV") = clsReportcommon.convReportDispAmount(decReduce, True)

                    '実額
                    If clsReportcommon.convReportDispAmount(drRow("FEES").ToString(), True) <> "-" Then
                        decJitugaku = decFees - decReduce
                        decJitugaku = Math.Floor(decJitugaku)
                        If decJitugaku >= 0 Then
                            .Rows(intRow)("JITUGAKU_CNV") = clsReportcommon.convReportDispAmount(decJitugaku, True)
                        Else
                            .Rows(intRow)("JITUGAKU_CNV") = "-"
                        End If
                    Else
                        .Rows(intRow)("JITUGAKU_CNV") = "-"
                    End If

                    '支給限度額
                    If Not clsCommon.CheckSetValue(drRow("UNIT_GENDO")) Or Not clsCommon.CheckSetValue(drRow("REGISTER_KIKAN")) Or Not clsCommon.CheckSetValue(drRow("CREDIT_REGISTER_UNITS")) Then
                        decRimit = 0
                    Else
                        ' Passes the UNIT_GENDO value from M_GENDO, the register period and the
                        ' registered units to funcGetSikyuGendogakuTsuki. CInt requires the period
                        ' and units to be numeric.
                        decRimit = clsCalcCommon.funcGetSikyuGendogakuTsuki(CDec(drRow("UNIT_GENDO")), CInt(drRow("REGISTER_KIKAN")), CInt(drRow("CREDIT_REGISTER_UNITS")))
                    End If
                    .Rows(intRow)("RIMIT_CNV") = clsReportcommon.convReportDispAmount(decRimit, True)

                    '合計
                    clsReportcommon.calcTotalData(drRow("PLAN_BASE_AMOUNT"), intBaseTotal)
                    clsReportcommon.calcTotalData(drRow("PLAN_ADD_AMOUNT"), intAddTotal)
                    clsReportcommon.calcTotalData(drRow("PLAN_PAY_AMOUNT"), intPayTotal)
                    intRow += 1
                Next
            End With

            '同一証明書IDの2行目以降は「-」表示とし、合計から除く
            strCertId = Nothing
            ' Reads IDs and raw amounts from REPORT_TABLE but writes dashes into REPORT_TABLE_CNV
            ' at the same index, which works only because both tables share one row order.
            For intIndex = 0 To dsReport.Tables("REPORT_TABLE").Rows.Count - 1
                strCertId = dsReport.Tables("REPORT_TABLE").Rows(intIndex)("CERTIFICATION_ID").ToString()
                ' Counts this row and the rows directly after it that carry the same ID.
                intRow = 1
                Do While intIndex + intRow < dsReport.Tables("REPORT_TABLE").Rows.Count AndAlso dsReport.Tables("REPORT_TABLE").Rows(intIndex + intRow)("CERTIFICATION_ID").ToString() = strCertId
                    intRow += 1
                Loop
                If intRow >= 2 Then
                    ' This range covers only the adjacent rows with the same ID, which the ORDER BY
                    ' in getPrintSQL groups together. Example: one ID at rows 3, 4 and 5 gives a
                    ' count of 3, so rows 4 and 5 are dashed.
                    For intDup = intIndex + 1 To intIndex + intRow - 1
                        ' Only the columns that repeat per certificate are dashed. The period,
                        ' units, fee, reduction, net amount, limit and BIKOU columns keep their
                        ' own values on every row.
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("CERTIFICATION_ID") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("NAME") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("CREDIT_UNIT_FEES_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("KASAN_KBN_NAME") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("PLAN_BASE_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("PLAN_ADD_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("PLAN_PAY_AMOUNT_CNV") = "-"
                        dsReport.Tables(C_REPORT_TABLE).Rows(intDup)("INCOME_KIKAN") = "-"
                        intTotal -= 1
                        ' A duplicate's amount is subtracted only when CheckSetValue accepts it.
                        ' Example: a base total of 30000 that includes two rows of 10000 for one
                        ' ID becomes 20000 once the second row is removed.
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_BASE_AMOUNT")) Then
                            intBaseTotal = CInt(intBaseTotal - dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_BASE_AMOUNT"))
                        End If
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_ADD_AMOUNT")) Then
                            intAddTotal = CInt(intAddTotal - dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_ADD_AMOUNT"))
                        End If
                        If clsCommon.CheckSetValue(dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_PAY_AMOUNT")) Then
                            intPayTotal = CInt(intPayTotal - dsReport.Tables("REPORT_TABLE").Rows(intDup)("PLAN_PAY_AMOUNT"))
                        End If
                    Next
                    ' Moving intIndex to the last row of the run makes Next continue at the first
                    ' row after it, so no run is counted twice. Example: a run at rows 0 and 1
                    ' sets intIndex to 1, and the loop resumes at 2.
                    intIndex = intIndex + intRow - 1
                End If
            Next

            ' The totals live only on row 0 of REPORT_TABLE_CNV, which is where createfooter reads
            ' them. An empty REPORT_TABLE leaves no row 0, and this assignment throws.
            dsReport.Tables(C_REPORT_TABLE).Rows(0)("TOTAL") = intTotal
            dsReport.Tables(C_REPORT_TABLE).Rows(0)("BASETOTAL") = intBaseTotal
            dsReport.Tables(C_REPORT_TABLE).Rows(0)("ADDTOTAL") = intAddTotal
            dsReport.Tables(C_REPORT_TABLE).Rows(0)("PAYTOTAL") = intPayTotal
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' フッター生成。
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub createfooter(ByRef dsReport As System.Data.DataSet)
        Try

            ' Reads the totals that editRecord stored on row 0 of REPORT_TABLE_CNV into four fixed
            ' TextBox controls of section ReportFooter1. The head count gets the suffix 名, and the
            ' three amounts go through convReportDispAmount.
            Dim dtRepoeTable As System.Data.DataTable
            dtRepoeTable = dsReport.Tables(C_REPORT_TABLE)

            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox22"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = dtRepoeTable.Rows(0)("TOTAL") & "名"                'TOTALカラム
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox40"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtRepoeTable.Rows(0)("BASETOTAL"), True)         'BASETOTALカラム
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox25"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtRepoeTable.Rows(0)("ADDTOTAL"), True)          'ADDTOTALカラム
            CType(clsReportcommon.srReport.Sections("ReportFooter1").Controls("TextBox19"), GrapeCity.ActiveReports.SectionReportModel.TextBox).Text = clsReportcommon.convReportDispAmount(dtRepoeTable.Rows(0)("PAYTOTAL"), True)          'PAYTOTALカラム

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' SQL文字列リテラル用に単一引用符をエスケープします
    ''' </summary>
    Private Shared Function escapeSqlValue(ByVal value As String) As String
        ' Doubles each single quote so the value can sit inside a '...' literal, for example ab'c
        ' becomes ab''c. Nothing is returned unchanged.
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' データ取得SQL
    ''' </summary>
    ''' <param name="param">各コンボボックスのKeyList</param>
    ''' <param name="bflg">選択フラグ</param>
    ''' <returns>抽出SQL</returns>
    ''' <remarks>項目設定</remarks>
    Public Shared Function getPrintSQL_Header(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As System.Text.StringBuilder
        Try
            ' Builds the header query: two M_CODE names, the school name, START_YM and the
            ' normalised flag, with DISTINCT merging rows that repeat. param is read by position:
            ' 0 for TDFK_ID, 1 for school type, 2 for school ID, 3 for course, and 4 for the
            ' serial number only when bflg is True.
            Dim sqlstr As New System.Text.StringBuilder

            sqlstr.AppendLine("SELECT DISTINCT ")
            sqlstr.AppendLine("M_CODE_1.CODE_NAME, ")           '課程
            sqlstr.AppendLine("M_CODE_2.CODE_NAME, ")           '学科
            sqlstr.AppendLine("M_SCHOOL.SCHOOL_NAME, ")         '学校名
            sqlstr.AppendLine("T_SHINSEIINFO.START_YM ")       '初回入力された年月
            ' The CASE turns every flag value other than '1', NULL included, into '0', so the flag
            ' has exactly two values in the output and in the ordering.
            sqlstr.AppendLine(", (case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END) AS SHINSEI_SHINAI_FLG ")   '申請を行わない
            sqlstr.AppendLine("FROM ")
            sqlstr.AppendLine("((((((((T_JKSDAITYO_BASE ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sqlstr.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sqlstr.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
            sqlstr.AppendLine("INNER JOIN ")
            ' M_SYOTOKU_GENDO is joined on KASAN_KBN with a fixed TARGET_YEAR literal. It is
            ' narrowed by param(1) and param(3), the same values used to filter T_STATE_MANAGE.
            sqlstr.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")    '年度条件
            sqlstr.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString()) & "') ")
            sqlstr.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & escapeSqlValue(param(3).ToString()) & "')) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_GENDO AS M_GENDO ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON M_SCHOOL.SCHOOL_SYU = M_CODE_1.CODE_VALUE) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON M_SCHOOL.COURSE = M_CODE_2.CODE_VALUE ")
            sqlstr.AppendLine("LEFT JOIN ")
            ' TBL1 lists status-1 records with APPLY_KUBUN '01'. Together with the IS NULL test in
            ' the WHERE clause, the LEFT JOIN keeps only applications whose certificate ID and
            ' school serial number have no such record.
            sqlstr.AppendLine("(SELECT ")
            sqlstr.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sqlstr.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sqlstr.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sqlstr.AppendLine("FROM ")
            sqlstr.AppendLine("T_SHINSEIINFO ")
            sqlstr.AppendLine("WHERE ")
            sqlstr.AppendLine("((T_SHINSEIINFO.STATUS)='1') ")
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            sqlstr.AppendLine(") AS TBL1 ")

            sqlstr.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sqlstr.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER)) ")
            sqlstr.AppendLine("LEFT JOIN ")
            sqlstr.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            sqlstr.AppendLine("WHERE ")
            sqlstr.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(param(0).ToString()) & "') ")
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString()) & "') ")      '学校種別
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(param(2).ToString()) & "') ")
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(param(3).ToString()) & "') ")
            ' The processing year from clsDefine is concatenated directly, without going through
            ' escapeSqlValue.
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")    '年度
            ' The category codes choose which M_CODE rows supply the two name columns: '0007' for
            ' the first and '0005' for the second.
            sqlstr.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0007') ")
            sqlstr.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0005') ")
            'SerialNumberで抽出
            If bflg Then
                sqlstr.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(param(4).ToString()) & "') ")
            End If

            ' Keeps only status-1 records with APPLY_KUBUN '04' whose base row has CREDIT_FLAG
            ' '1'.
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sqlstr.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            sqlstr.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL)) ")
            ' A non-empty strKey must be a date CDate can parse. The range runs from strKey up to,
            ' but not including, one month later in yyyy-MM-dd form, so a key on the first day of
            ' a month selects exactly that month.
            If Not String.IsNullOrEmpty(strKey) Then
                sqlstr.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & escapeSqlValue(strKey) & "') ")
                sqlstr.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            ' strKey2 "1" keeps only flag '1', and "0" keeps rows whose flag is anything else or
            ' NULL. Any other value adds no filter. Only the literal "1" is ever inlined here.
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                sqlstr.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                sqlstr.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If
            sqlstr.AppendLine("ORDER BY ")
            ' Orders by START_YM and then the normalised flag, matching the CASE used in the
            ' SELECT list.
            sqlstr.AppendLine("T_SHINSEIINFO.START_YM,(case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)")
            Return sqlstr

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' データ取得SQL
    ''' </summary>
    ''' <param name="param">各コンボボックスのKeyList</param>
    ''' <param name="bflg">選択フラグ</param>
    ''' <returns>抽出SQL</returns>
    ''' <remarks>項目設定</remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean, Optional ByVal strKey As String = "", Optional ByVal strKey2 As String = "") As System.Text.StringBuilder
        ' Builds the detail query with the same joins and filters as getPrintSQL_Header, returning
        ' the columns that editRecord reads by name from REPORT_TABLE. Renaming or dropping one
        ' here breaks that lookup.
        Dim sqlstr As New System.Text.StringBuilder
        Try
            sqlstr.AppendLine("SELECT ")
            sqlstr.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")    '証明書ID
            sqlstr.AppendLine("T_JKSDAITYO_BASE.NAME, ")                '氏名
            sqlstr.AppendLine("T_JKSDAITYO_BASE.CREDIT_UNIT_FEES, ")    '単位あたり額
            sqlstr.AppendLine("T_GROUP_INFO.REGISTER_KIKAN, ")           '登録期間(月)
            sqlstr.AppendLine("T_GROUP_INFO.UNITS, ")                    '単位数
            sqlstr.AppendLine("T_GROUP_INFO.CREDIT_REGISTER_UNITS, ")
            sqlstr.AppendLine("T_GROUP_INFO.FEES, ")                '授業料
            sqlstr.AppendLine("T_GROUP_INFO.REDUCE_MONTH, ")        '軽減額
            sqlstr.AppendLine("M_SYOTOKU_GENDO.KASAN_KBN_NAME, ")   '加算区分名
            sqlstr.AppendLine("T_JKSDAITYO_BASE.PLAN_BASE_AMOUNT, ")    '基本額
            sqlstr.AppendLine("T_JKSDAITYO_BASE.PLAN_ADD_AMOUNT, ") '加算額
            sqlstr.AppendLine("T_JKSDAITYO_BASE.PLAN_PAY_AMOUNT, ") '支給額
            sqlstr.AppendLine("T_JKSDAITYO_SYUNYU.INCOME_KIKAN, ")      '収入
            sqlstr.AppendLine("T_SHINSEIINFO.BIKOU, ")                  '備考
            sqlstr.AppendLine("M_GENDO.UNIT_GENDO ")                    '単位あたり限度額
            sqlstr.AppendLine("FROM ")
            sqlstr.AppendLine("(((((((T_JKSDAITYO_BASE ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_JKSDAITYO_SYUNYU ON (T_SHINSEIINFO.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sqlstr.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER = T_JKSDAITYO_SYUNYU.SERIAL_NUMBER)) ")    '証明書ID結合 シリアルNo.結合
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sqlstr.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")                  '学校ID結合
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")               '学校種別結合
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")                      '学科結合
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("T_STATE_MANAGE ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER)) ")
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_SYOTOKU_GENDO AS M_SYOTOKU_GENDO ON (T_JKSDAITYO_SYUNYU.KASAN_KBN = M_SYOTOKU_GENDO.KASAN_KBN_CODE AND M_SYOTOKU_GENDO.TARGET_YEAR = '201404' ) ")    '年度条件
            sqlstr.AppendLine("AND ((M_SYOTOKU_GENDO.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString()) & "') ")          '学校種別条件
            sqlstr.AppendLine("AND ((M_SYOTOKU_GENDO.COURSE)='" & escapeSqlValue(param(3).ToString()) & "')) ")              '学科類型指定
            sqlstr.AppendLine("INNER JOIN ")
            sqlstr.AppendLine("MASTERDB.M_GENDO AS M_GENDO ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_GENDO.SCHOOL_SYU) ")    '学校種別結合
            sqlstr.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_GENDO.COURSE)) ")                       '学科結合
            sqlstr.AppendLine("LEFT JOIN ")
            sqlstr.AppendLine("(SELECT ")
            sqlstr.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sqlstr.AppendLine("T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER, ")
            sqlstr.AppendLine("T_SHINSEIINFO.APPLY_KUBUN ")
            sqlstr.AppendLine("FROM ")
            sqlstr.AppendLine("T_SHINSEIINFO ")
            sqlstr.AppendLine("WHERE ")
            sqlstr.AppendLine("((T_SHINSEIINFO.STATUS)='1') ")
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='01') ")
            sqlstr.AppendLine(") AS TBL1 ")

            sqlstr.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID = TBL1.CERTIFICATION_ID) ")
            sqlstr.AppendLine("AND (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = TBL1.SCHOOL_SERIAL_NUMBER)) ")
            sqlstr.AppendLine("LEFT JOIN ")
            ' T_GROUP_INFO is joined only on CERTIFICATION_ID. A certificate with several group
            ' rows therefore comes back once per group, and one with none still appears with NULL
            ' group fields. These repeats are the rows editRecord dashes.
            sqlstr.AppendLine("T_GROUP_INFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_GROUP_INFO.CERTIFICATION_ID ")
            sqlstr.AppendLine("WHERE ")
            sqlstr.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & escapeSqlValue(param(0).ToString()) & "') ")            '都道府県
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escapeSqlValue(param(1).ToString()) & "') ")       '学校種別
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escapeSqlValue(param(2).ToString()) & "') ")        '学校ID
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escapeSqlValue(param(3).ToString()) & "') ")           '学科
            sqlstr.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ") '年度
            'SerialNumberで抽出
            If bflg Then
                sqlstr.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escapeSqlValue(param(4).ToString()) & "') ")    '連番が一致する物を抽出
            End If
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.STATUS)='1') ")
            sqlstr.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sqlstr.AppendLine("AND ((T_JKSDAITYO_BASE.CREDIT_FLAG) = '1') ")
            sqlstr.AppendLine("AND ((TBL1.APPLY_KUBUN) IS NULL)) ")
            If Not String.IsNullOrEmpty(strKey) Then
                sqlstr.AppendLine("AND ((T_SHINSEIINFO.START_YM)>='" & escapeSqlValue(strKey) & "') ")
                sqlstr.AppendLine("AND ((T_SHINSEIINFO.START_YM)<'" & CDate(strKey).AddMonths(1).ToString("yyyy-MM-dd") & "') ")
            End If
            If Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("1") Then
                sqlstr.AppendLine("AND ((T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG)='" & strKey2 & "') ")
            ElseIf Not String.IsNullOrEmpty(strKey2) And strKey2.Equals("0") Then
                sqlstr.AppendLine("AND ((case when T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG='1' THEN T_JKSDAITYO_SYUNYU.SHINSEI_SHINAI_FLG ELSE '0' END)='0') ")
            End If
            sqlstr.AppendLine("ORDER BY ")
            ' GROUP_ID as the last sort key fixes the order inside a certificate's run, which
            ' decides which group row stays undashed. The trailing semicolon ends the statement.
            sqlstr.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sqlstr.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID,T_GROUP_INFO.GROUP_ID; ")
        Catch ex As Exception
            Throw ex
        End Try
        Return sqlstr
    End Function


End Class
