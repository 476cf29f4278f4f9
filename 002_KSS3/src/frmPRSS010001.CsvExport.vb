' Exports one certification's records to a CSV file and builds the SELECT statements for the same
' tables. CsvFileOut reads the tables already held in g_dstData and the contents of the form's
' grids. It queues rows section by section: student grids, groups, yearly payment status and
' amounts, and applications. Only at the end does it hand all rows to clsCsvCommon.OutputCSV. The
' four CreateSQL_ functions share one shape: they join T_JKSDAITYO_BASE to T_JKSDAITYO_STATE for
' the processing year clsDefine._intShoriNendo. They then filter either by the search controls or,
' when csvFlg is True, by the ID in the first cell of dgvList1. EscapeFilterValue prepares values
' for the DataTable.Select filters used by the export.
Imports System.Text

Partial Public Class frmPRSS010001
    Inherits System.Windows.Forms.Form

#Region " 定数/変数定義 "



#End Region

#Region " CSV出力処理 "

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSVファイル出力処理
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------------
    Private Sub CsvFileOut(ByVal p_strFullFilePath As String, p_strCertificationId As String)
        ' Reassigned for each state row at the top of the year loop and reused in that year's
        ' detail and add-on filters.
        Dim strNendo As String = ""
        Try
            '-------------------------------------------------------------------------------------------------
            ' ログイン済のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CsvFileOut：開始", Nothing)

            ' The ID is placed inside a quoted filter literal, and EscapeFilterValue doubles any
            ' apostrophe so the literal cannot end early. DataSet.Tables(name) returns Nothing for
            ' an unknown name, so each named table must already be loaded in g_dstData, or Select
            ' throws.
            Dim rowsJksDaityoState() As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" + EscapeFilterValue(p_strCertificationId) + "'")
            ' Group rows for the same ID. Each match becomes one CSV line in the group section, in
            ' the order Select returns them.
            Dim rowsGroupInfo() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" + EscapeFilterValue(p_strCertificationId) + "'")

            'CSVデータ
            Dim aryCsvData As New ArrayList

            '行データ
            Dim aryRowData As New ArrayList

            ' There is one buffer for each of the seven amount lines written per year: tuition,
            ' reduction, base, the three add-on multipliers and paid amount. Each is filled for
            ' one year and cleared right after it is queued, so years never mix.
            Dim aryRowDataJugyouryou As New ArrayList
            Dim aryRowDataGenmengaku As New ArrayList
            Dim aryRowDataKijundaku As New ArrayList
            Dim aryRowDataKasan1_5 As New ArrayList
            Dim aryRowDataKasan2 As New ArrayList
            Dim aryRowDataKasan2_5 As New ArrayList
            Dim aryRowDataShikyuugaku As New ArrayList

            '見出し行の作成
            aryRowData.Clear()

            '生徒ー情報
            aryRowData.Add("[生徒情報]")
            ' ToArray takes a snapshot of the current contents. This is why aryRowData can be
            ' cleared and refilled for the next line without changing lines already queued in
            ' aryCsvData.
            aryCsvData.Add(aryRowData.ToArray)
            ' The three student grids are appended in the order dgvList1, dgvList2, dgvList3
            ' directly after the section label, with both flags passed as True.
            clsCsvCommon.setCsvDataFromDataGridView(Me.dgvList1, aryCsvData, True, True)
            clsCsvCommon.setCsvDataFromDataGridView(Me.dgvList2, aryCsvData, True, True)
            clsCsvCommon.setCsvDataFromDataGridView(Me.dgvList3, aryCsvData, True, True)

            '改行
            aryRowData.Clear()
            ' A row holding a single empty string yields the blank separator line between
            ' sections.
            aryRowData.Add("")
            aryCsvData.Add(aryRowData.ToArray)

            '【グループ情報】
            aryRowData.Clear()
            aryRowData.Add("[グループ情報]")
            ' The label line for the group section. The header and value rows follow.
            aryCsvData.Add(aryRowData.ToArray)

            ' The header comes from dgvList5's visible columns in column-index order. Each group
            ' row below always has seven cells, so header and data line up only while dgvList5
            ' shows exactly those seven columns in that order.
            aryRowData.Clear()
            '見出し行の作成 
            For intCol As Integer = 0 To dgvList5.Columns.Count - 1
                If Me.dgvList5.Columns(intCol).Visible = True Then
                    ' A visible column whose header cell has no value would throw
                    ' NullReferenceException here.
                    aryRowData.Add(Me.dgvList5.Columns(intCol).HeaderCell.Value.ToString)
                End If
            Next
            ' The header row is queued before any group rows, even when the group list is empty.
            aryCsvData.Add(aryRowData.ToArray)

            '-------------------------------------------------------------------------------
            '   値データの設定
            '-------------------------------------------------------------------------------
            '行データ
            aryRowData.Clear()
            ' With no group rows, the section ends with its header and goes straight to the blank
            ' line.
            If rowsGroupInfo.Length > 0 Then
                ' Field values are added as the raw objects from the DataRow. Only START_YM and
                ' PLAN_BASE_AMOUNT are converted before output, and a DBNull in either would fail
                ' the CStr conversion.
                For i As Integer = 0 To rowsGroupInfo.Length - 1

                    'グループ名
                    aryRowData.Add(rowsGroupInfo(i).Item("GROUP_NAME"))

                    '単位数
                    aryRowData.Add(rowsGroupInfo(i).Item("UNITS"))

                    '加算開始年月
                    aryRowData.Add(clsCommon.cnvDateYearMonth(CStr(rowsGroupInfo(i).Item("START_YM"))))

                    '就学期間
                    aryRowData.Add(rowsGroupInfo(i).Item("REGISTER_KIKAN"))

                    '単位数
                    aryRowData.Add(rowsGroupInfo(i).Item("CREDIT_REGISTER_UNITS"))

                    '基準額
                    aryRowData.Add(clsCalcCommon.funcRoundDown(CDec(clsCommon.convArbcharDecimal(CStr(rowsGroupInfo(i).Item("PLAN_BASE_AMOUNT")))), 0))

                    '備考
                    aryRowData.Add(rowsGroupInfo(i).Item("BIKOU"))

                    ' The group's seven cells are queued as one line. The Clear that follows gives
                    ' the next group an empty row.
                    aryCsvData.Add(aryRowData.ToArray)
                    ' After the loop, aryRowData is empty, so the blank line below holds only the
                    ' empty cell.
                    aryRowData.Clear()
                Next
            End If

            '改行
            aryRowData.Add("")
            ' The blank separator after the group section.
            aryCsvData.Add(aryRowData.ToArray)

            '【受給情報】
            aryRowData.Clear()
            ' The label line for the payment section.
            aryRowData.Add("[受給情報]")
            aryCsvData.Add(aryRowData.ToArray)
            ' The Clear starts the header row empty after the label is queued.
            aryRowData.Clear()

            '見出し行の作成 
            aryRowData.Add("年度")
            ' The header starts with the literal year cell, followed by dgvList6's visible
            ' headers. Every data row below has fifteen cells: year, a label, twelve months, and a
            ' total or blank. So the header lines up only when dgvList6 shows fourteen visible
            ' columns.
            For intCol As Integer = 0 To dgvList6.Columns.Count - 1
                If Me.dgvList6.Columns(intCol).Visible = True Then
                    aryRowData.Add(Me.dgvList6.Columns(intCol).HeaderCell.Value.ToString)
                End If
            Next

            ' The header is queued and cleared before the per-year rows begin.
            aryCsvData.Add(aryRowData.ToArray)
            aryRowData.Clear()
            '-------------------------------------------------------------------------------
            '   値データの設定
            '-------------------------------------------------------------------------------
            '行データ
            For i As Integer = 0 To rowsJksDaityoState.Length - 1
                ' Dim arr(12) creates thirteen elements, indices 0 to 12, but only 0 to 11 (months
                ' 1 to 12) are read. Arrays are reference types, so getDataKasangaku can fill
                ' these elements for the loop below to read.
                Dim arryKasanSum(12) As String
                ' This array holds the monthly values for the 2.0 add-on row. It is indexed the
                ' same way as arryKasanSum.
                Dim arryKasan2Sum(12) As String
                ' This array holds the monthly values for the 2.5 add-on row. It is indexed the
                ' same way.
                Dim arryKasan2_5Sum(12) As String
                ' These are running yearly totals of the three add-on arrays, reset for each state
                ' row. They are written as the last cell of the add-on rows only when a detail row
                ' exists.
                Dim aryKasan1_5SumTmp As Integer = 0
                Dim aryKasan2SumTmp As Integer = 0
                Dim aryKasan2_5SumTmp As Integer = 0
                ' TARGET_YEAR is converted implicitly to String. A DBNull value would throw
                ' InvalidCastException here.
                strNendo = rowsJksDaityoState(i).Item("TARGET_YEAR")
                ' The certification and year select which add-on amounts get written into the
                ' three arrays.
                getDataKasangaku(p_strCertificationId, strNendo, arryKasanSum, arryKasan2Sum, arryKasan2_5Sum)
                ' Loop variable j is the month number. Index j - 1 maps month 1 to element 0.
                For j As Integer = 1 To 12
                    ' In Visual Basic string comparison, Nothing equals "". So this test is true
                    ' both for an element never written and for an empty string, and both end as
                    ' Nothing.
                    If arryKasanSum(j - 1) = "" Then
                        arryKasanSum(j - 1) = Nothing
                    End If
                    ' The same normalisation for the 2.0 add-on month.
                    If arryKasan2Sum(j - 1) = "" Then
                        arryKasan2Sum(j - 1) = Nothing
                    End If
                    ' The same normalisation for the 2.5 add-on month.
                    If arryKasan2_5Sum(j - 1) = "" Then
                        arryKasan2_5Sum(j - 1) = Nothing
                    End If
                    ' Each month's value goes through convNullToZero before it is added to the
                    ' Integer total. Example: months holding "1000" and "2500" contribute 3500,
                    ' and empty months contribute whatever that helper returns for Nothing.
                    aryKasan1_5SumTmp = aryKasan1_5SumTmp + clsCommon.convNullToZero(arryKasanSum(j - 1))
                    aryKasan2SumTmp = aryKasan2SumTmp + clsCommon.convNullToZero(arryKasan2Sum(j - 1))
                    aryKasan2_5SumTmp = aryKasan2_5SumTmp + clsCommon.convNullToZero(arryKasan2_5Sum(j - 1))
                Next

                '年度
                aryRowData.Add(strNendo)
                '支給状況
                aryRowData.Add(C_CATEGORY_STATUS)

                ' The second cell is the C_CATEGORY_STATUS value itself, used as the row label.
                ' The twelve cells come from columns JUKYU_STATE_1 to JUKYU_STATE_12, each
                ' converted through ConvCodeMaster under that same category.
                For n As Integer = 1 To 12
                    aryRowData.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, rowsJksDaityoState(i).Item("JUKYU_STATE_" & n.ToString).ToString))
                Next

                ' The blank cell fills the total column, so the status row has the same
                ' fifteen-cell width as the amount rows.
                aryRowData.Add("")
                ' The status row is queued before the seven amount rows of the same year.
                aryCsvData.Add(aryRowData.ToArray)
                aryRowData.Clear()


                '授業料のデータを取得
                aryRowDataJugyouryou.Add(strNendo)
                aryRowDataGenmengaku.Add(strNendo)
                aryRowDataKijundaku.Add(strNendo)
                aryRowDataKasan1_5.Add(strNendo)
                aryRowDataKasan2.Add(strNendo)
                aryRowDataKasan2_5.Add(strNendo)
                aryRowDataShikyuugaku.Add(strNendo)

                ' These labels identify each of the seven lines within a year's block.
                aryRowDataJugyouryou.Add("授業料")
                aryRowDataGenmengaku.Add("減免額")
                aryRowDataKijundaku.Add("基準額")
                aryRowDataKasan1_5.Add("加算1.5倍")
                aryRowDataKasan2.Add("加算2.0倍")
                aryRowDataKasan2_5.Add("加算2.5倍")
                aryRowDataShikyuugaku.Add("支給額")

                ' The detail rows for this certification and year. Only element 0 is read below,
                ' so any further matches are ignored.
                Dim objDetailRows() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & EscapeFilterValue(p_strCertificationId) & "' AND TARGET_YEAR = '" & EscapeFilterValue(strNendo) & "'")
                ' The add-on classification rows for the same key. Only the first match is read
                ' here too.
                Dim objSyunyuYouRows() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & EscapeFilterValue(p_strCertificationId) & "' AND TARGET_YEAR = '" & EscapeFilterValue(strNendo) & "'")
                ' With a detail row, amounts come from its columns and from the add-on arrays.
                ' Without one, tuition and reduction cells are blank, the other cells depend only
                ' on status codes, and every total is "0".
                If objDetailRows.Length > 0 Then
                    For n As Integer = 1 To 12
                        'アノテーションロック
                        Dim lockMonth As String = rowsJksDaityoState(i).Item("JUKYU_STATE_" & n.ToString).ToString
                        ' Stays "" when no T_JKSDAITYO_KASAN row exists for this year.
                        Dim lockKasan As String = ""

                        If objSyunyuYouRows.Length > 0 Then
                            ' The month's KASAN_KBN_n value. It is paired with the codes "3", "4"
                            ' and "5" passed for the 1.5, 2.0 and 2.5 rows.
                            lockKasan = objSyunyuYouRows(0).Item("KASAN_KBN_" & n.ToString).ToString
                        End If
                        ' Column names are built from the month number. For example, n = 4 reads
                        ' FEES_AMOUNT_4, REDUCE_AMOUNT_4, PAY_AMOUNT_4 and TOTAL_AMOUNT_4.
                        aryRowDataJugyouryou.Add(clsCommon.convArbchar(objDetailRows(0).Item("FEES_AMOUNT_" & n.ToString).ToString))
                        aryRowDataGenmengaku.Add(clsCommon.convArbchar(objDetailRows(0).Item("REDUCE_AMOUNT_" & n.ToString).ToString))
                        ' The base amount passes "" for both classification arguments, so only the
                        ' status code affects it.
                        aryRowDataKijundaku.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, objDetailRows(0).Item("PAY_AMOUNT_" & n.ToString).ToString, "", "")))
                        ' arryKasanSum(n - 1) is month n's add-on value. For example, n = 1 reads
                        ' element 0.
                        aryRowDataKasan1_5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, arryKasanSum(n - 1), lockKasan, "3")))
                        aryRowDataKasan2.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, arryKasan2Sum(n - 1), lockKasan, "4")))
                        aryRowDataKasan2_5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, arryKasan2_5Sum(n - 1), lockKasan, "5")))
                        ' The paid amount is copied from TOTAL_AMOUNT_n without the status-based
                        ' helper.
                        aryRowDataShikyuugaku.Add(clsCommon.convArbchar(objDetailRows(0).Item("TOTAL_AMOUNT_" & n.ToString).ToString))
                    Next

                    ' The tuition, reduction, base and paid totals come from stored total columns.
                    aryRowDataJugyouryou.Add(clsCommon.convArbchar(objDetailRows(0).Item("FEES_TOTAL").ToString))
                    aryRowDataGenmengaku.Add(clsCommon.convArbchar(objDetailRows(0).Item("REDUCE_TOTAL").ToString))
                    aryRowDataKijundaku.Add(clsCommon.convArbchar(objDetailRows(0).Item("PAY_TOTAL").ToString))
                    ' The add-on totals are the locally summed Integers, added as numbers rather
                    ' than passed through convArbchar.
                    aryRowDataKasan1_5.Add(aryKasan1_5SumTmp)
                    aryRowDataKasan2.Add(aryKasan2SumTmp)
                    aryRowDataKasan2_5.Add(aryKasan2_5SumTmp)
                    aryRowDataShikyuugaku.Add(clsCommon.convArbchar(objDetailRows(0).Item("ALL_TOTAL").ToString))
                Else
                    ' There is no detail row for this year. The loop still emits twelve cells per
                    ' row, so the layout stays fifteen cells wide.
                    For n As Integer = 1 To 12
                        'アノテーションロック
                        Dim lockMonth As String = rowsJksDaityoState(i).Item("JUKYU_STATE_" & n.ToString).ToString
                        Dim lockKasan As String = ""

                        ' The classification is still read here, so add-on cells can reflect it
                        ' even without amounts.
                        If objSyunyuYouRows.Length > 0 Then
                            lockKasan = objSyunyuYouRows(0).Item("KASAN_KBN_" & n.ToString).ToString
                        End If
                        ' Tuition and reduction have no source in this branch and are left blank.
                        aryRowDataJugyouryou.Add("")
                        aryRowDataGenmengaku.Add("")
                        ' An empty amount is passed, so the result depends only on lockMonth, and
                        ' for add-on rows on lockKasan.
                        aryRowDataKijundaku.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, "", "", "")))
                        aryRowDataKasan1_5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, "", lockKasan, "3")))
                        aryRowDataKasan2.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, "", lockKasan, "4")))
                        aryRowDataKasan2_5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, "", lockKasan, "5")))
                        ' Unlike the detail branch, the paid amount here uses the same status-only
                        ' value as the base row.
                        aryRowDataShikyuugaku.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(lockMonth, "", "", "")))
                    Next

                    ' Every total cell in this branch is the literal "0".
                    aryRowDataJugyouryou.Add("0")
                    aryRowDataGenmengaku.Add("0")
                    aryRowDataKijundaku.Add("0")
                    aryRowDataKasan1_5.Add("0")
                    aryRowDataKasan2.Add("0")
                    aryRowDataKasan2_5.Add("0")
                    aryRowDataShikyuugaku.Add("0")
                End If

                ' The seven rows are queued in a fixed order: tuition, reduction, base, 1.5, 2.0,
                ' 2.5, paid. Each is cleared at once so the next year starts empty.
                aryCsvData.Add(aryRowDataJugyouryou.ToArray)
                aryRowDataJugyouryou.Clear()
                aryCsvData.Add(aryRowDataGenmengaku.ToArray)
                aryRowDataGenmengaku.Clear()
                aryCsvData.Add(aryRowDataKijundaku.ToArray)
                aryRowDataKijundaku.Clear()
                aryCsvData.Add(aryRowDataKasan1_5.ToArray)
                aryRowDataKasan1_5.Clear()
                aryCsvData.Add(aryRowDataKasan2.ToArray)
                aryRowDataKasan2.Clear()
                aryCsvData.Add(aryRowDataKasan2_5.ToArray)
                aryRowDataKasan2_5.Clear()
                aryCsvData.Add(aryRowDataShikyuugaku.ToArray)
                aryRowDataShikyuugaku.Clear()


            Next

            '改行
            aryRowData.Add("")
            ' aryRowData was cleared after each status row, so this blank line holds only the
            ' empty cell.
            aryCsvData.Add(aryRowData.ToArray)

            '【申請情報】
            aryRowData.Clear()
            ' The label line for the application section.
            aryRowData.Add("[申請情報]")
            aryCsvData.Add(aryRowData.ToArray)

            '見出し行の作成
            clsCsvCommon.setCsvDataFromDataGridView(Me.dgvList7, aryCsvData, True, True)

            '-------------------------------------------------------------------------------
            '   CSVファイルに出力
            '-------------------------------------------------------------------------------
            aryRowData.Clear()
            ' Nothing is written to disk before this call. An exception at any earlier step leaves
            ' no file written by this method.
            clsCsvCommon.OutputCSV(p_strFullFilePath, aryCsvData, False, True)

        Catch ex As Exception
            ' The exception goes to the caller, and Finally writes the end trace on both success
            ' and failure.
            Throw ex
        Finally
            '-------------------------------------------------------------------------------------------------
            ' ログアウト状態のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CsvFileOut：終了", Nothing)
        End Try

    End Sub

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSV出力処理でのSELECT文作成(JKSDAITYO_BASE)
    ''' </summary>
    ''' <param name="csvFlg">True:csv出力用から呼ばれた場合</param>
    ''' <returns>SELECT文</returns> 
    ''' -------------------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Base(Optional ByVal csvFlg As Boolean = False) As String

        ' Returns SELECT text for every T_JKSDAITYO_BASE column, plus the ROWID pseudo-column as
        ' ROW_ID and a constant STATUS of '0'. The inner join keeps only certifications with a
        ' state row for the processing year. A base row appears once per matching state row.
        Try
            '-------------------------------------------------------------------------------------------------
            ' ログイン済のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Base：開始", Nothing)

            ' The statement is assembled line by line, with a line break after each fragment.
            Dim builder As New StringBuilder
            builder.AppendLine("SELECT ")
            builder.AppendLine("     T_JKSDAITYO_BASE.* ")
            builder.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            builder.AppendLine("     ,'0' AS STATUS ")
            builder.AppendLine("FROM ")
            builder.AppendLine("     T_JKSDAITYO_BASE ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_STATE ")
            builder.AppendLine("ON ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            builder.AppendLine("WHERE ")
            ' The processing year is concatenated inside quotes, so it is compared as a string
            ' literal.
            builder.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            ' With csvFlg False, the search controls narrow the result, and each empty control
            ' adds no condition. With True, the query is fixed to a single ID taken from the grid.
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    ' A prefix match on the ID: input "12" gives LIKE '12%'. The text goes through
                    ' clsDBCommon.RpKg before concatenation.
                    builder.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
                End If
                ' Tag is indexed late-bound by SelectedIndex, so it must hold a collection in step
                ' with the combo items. An empty code means no status filter.
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    ' CERTIFICATE_STATUS is unqualified, so it must resolve to exactly one column
                    ' across the joined tables.
                    builder.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    ' A contains match on the name: input "abc" becomes LIKE '%abc%'.
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    ' The same contains match on the kana name column.
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                ' Export mode reads the ID from the first cell of dgvList1's first row. The grid
                ' must have a row with a non-null value there, or this line throws.
                Dim strCertificationId As String = Me.dgvList1.Rows(0).Cells(0).Value.ToString
                builder.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strCertificationId) & "' ")
            End If
            ' Rows are sorted by certification ID.
            builder.AppendLine("ORDER BY ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ' The value is returned from inside Try, and Finally still writes the end trace before
            ' the caller gets it.
            Return builder.ToString

        Catch ex As Exception
            Throw ex
        Finally
            '-------------------------------------------------------------------------------------------------
            ' ログアウト状態のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Base：終了", Nothing)

        End Try

    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSV出力処理でのSELECT文作成(SHINSEIINFO)
    ''' </summary>
    ''' <param name="csvFlg">True:csv出力用から呼ばれた場合</param>
    ''' <returns>SELECT文</returns> 
    ''' -------------------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectShinseiInfo(Optional ByVal csvFlg As Boolean = False) As String

        ' Returns SELECT text for the T_SHINSEIINFO columns of matching certifications, plus the
        ' base table's ROWID as ROW_ID. It uses the same year join and the same search or
        ' single-ID filters as the base query. Its trace messages use the name
        ' CreateSQL_SelectJksDaityo_ShinseiInfo.
        Try
            '-------------------------------------------------------------------------------------------------
            ' ログイン済のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_ShinseiInfo：開始", Nothing)

            Dim builder As New StringBuilder
            builder.AppendLine("SELECT ")
            builder.AppendLine("     T_SHINSEIINFO.* ")
            builder.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            builder.AppendLine("FROM ")
            builder.AppendLine("     T_JKSDAITYO_BASE ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_STATE ")
            builder.AppendLine("ON ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_SHINSEIINFO ")
            builder.AppendLine("ON ")
            ' T_SHINSEIINFO is joined on ID only. A certification yields one row per application
            ' row that passes the STATUS condition.
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            builder.AppendLine("WHERE ")
            builder.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            ' Only application rows whose STATUS is '2' are selected.
            builder.AppendLine("AND  T_SHINSEIINFO.STATUS = '2' ")
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    builder.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    ' The unqualified CERTIFICATE_STATUS must now resolve to exactly one column
                    ' across three joined tables.
                    builder.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                ' Export mode again depends on dgvList1 holding a first row with an ID in its
                ' first cell.
                Dim strCertificationId As String = Me.dgvList1.Rows(0).Cells(0).Value.ToString
                builder.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strCertificationId) & "' ")
            End If
            builder.AppendLine("ORDER BY ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ' Sorted by ID like the other queries, then returned after the end trace in Finally.
            Return builder.ToString

        Catch ex As Exception
            Throw ex
        Finally
            '-------------------------------------------------------------------------------------------------
            ' ログアウト状態のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_ShinseiInfo：終了", Nothing)

        End Try

    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSV出力処理でのSELECT文作成(JKSDAITYO_DETAIL)
    ''' </summary>
    ''' <param name="csvFlg">True:csv出力用から呼ばれた場合</param>
    ''' <returns>SELECT文</returns> 
    ''' -------------------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Detail(Optional ByVal csvFlg As Boolean = False) As String

        ' Returns SELECT text for T_JKSDAITYO_DETAIL columns plus the base ROWID as ROW_ID.
        ' Filters and ordering are the same as in the base query.
        Try
            '-------------------------------------------------------------------------------------------------
            ' ログイン済のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Detail：開始", Nothing)

            Dim builder As New StringBuilder
            builder.AppendLine("SELECT ")
            builder.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            builder.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            builder.AppendLine("FROM ")
            builder.AppendLine("     T_JKSDAITYO_BASE ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_STATE ")
            builder.AppendLine("ON ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_DETAIL ")
            builder.AppendLine("ON ")
            ' The detail join uses ID alone, while only the state join is limited to the
            ' processing year. Detail rows for any year of a matching certification are returned.
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            builder.AppendLine("WHERE ")
            builder.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    builder.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    ' The same unqualified status condition as in the other queries.
                    builder.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                ' The single-ID condition used when building the export.
                Dim strCertificationId As String = Me.dgvList1.Rows(0).Cells(0).Value.ToString
                builder.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strCertificationId) & "' ")
            End If
            builder.AppendLine("ORDER BY ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ' The text is returned after the end trace in Finally.
            Return builder.ToString

        Catch ex As Exception
            Throw ex
        Finally
            '-------------------------------------------------------------------------------------------------
            ' ログアウト状態のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Detail：終了", Nothing)

        End Try

    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CSV出力処理でのSELECT文作成(JKSDAITYO_SYUNYU)
    ''' </summary>
    ''' <param name="csvFlg">True:csv出力用から呼ばれた場合</param>
    ''' <returns>SELECT文</returns> 
    ''' -------------------------------------------------------------------------------------------------
    Private Function CreateSQL_SelectJksDaityo_Syunyu(Optional ByVal csvFlg As Boolean = False) As String

        ' Returns SELECT text for T_JKSDAITYO_SYUNYU columns plus the base ROWID as ROW_ID. It
        ' follows the same pattern of year join, search or single-ID filter, and ordering by ID.
        Try
            '-------------------------------------------------------------------------------------------------
            ' ログイン済のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Syunyu：開始", Nothing)

            Dim builder As New StringBuilder
            builder.AppendLine("SELECT ")
            builder.AppendLine("     T_JKSDAITYO_SYUNYU.* ")
            builder.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            builder.AppendLine("FROM ")
            builder.AppendLine("     T_JKSDAITYO_BASE ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_STATE ")
            builder.AppendLine("ON ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            builder.AppendLine("INNER JOIN ")
            builder.AppendLine("     T_JKSDAITYO_SYUNYU ")
            builder.AppendLine("ON ")
            ' Like the detail join, this one matches on ID alone. Its rows are not limited to the
            ' processing year.
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            builder.AppendLine("WHERE ")
            builder.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            If csvFlg = False Then
                If String.IsNullOrEmpty(Me.txtCertificationId.Text) = False Then
                    builder.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(Me.txtCertificationId.Text) & "%')")
                End If
                If String.IsNullOrEmpty(Me.cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    ' The same unqualified status condition as in the other queries.
                    builder.AppendLine("AND ((CERTIFICATE_STATUS) = '" & Me.cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                If String.IsNullOrEmpty(Me.txtName.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(Me.txtName.Text) & "%') ")
                End If
                If String.IsNullOrEmpty(Me.txtNameKana.Text) = False Then
                    builder.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(Me.txtNameKana.Text) & "%') ")
                End If
            Else
                ' The same export-mode read of the first grid cell.
                Dim strCertificationId As String = Me.dgvList1.Rows(0).Cells(0).Value.ToString
                builder.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(strCertificationId) & "' ")
            End If
            builder.AppendLine("ORDER BY ")
            builder.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")

            ' The text is returned after the end trace in Finally.
            Return builder.ToString

        Catch ex As Exception
            Throw ex
        Finally
            '-------------------------------------------------------------------------------------------------
            ' ログアウト状態のLOG出力
            '-------------------------------------------------------------------------------------------------
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, _
                                  "[frmPRSS010001][支給実績照会]CreateSQL_SelectJksDaityo_Syunyu：終了", Nothing)

        End Try

    End Function

    ''' -------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' DataTable.Select用の文字列リテラル値変換
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------------
    Private Shared Function EscapeFilterValue(ByVal p_strValue As String) As String
        ' Makes a value fit inside a single-quoted DataTable.Select string literal, where an
        ' apostrophe is written as two. Example: O'Neil becomes O''Neil. Nothing becomes "", so
        ' the filter compares against an empty literal instead of failing on Replace.
        If p_strValue Is Nothing Then
            Return ""
        End If
        Return p_strValue.Replace("'", "''")
    End Function

#End Region

End Class
