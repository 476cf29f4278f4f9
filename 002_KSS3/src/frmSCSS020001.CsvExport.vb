Option Explicit On

Imports KSS3.clsCsvCommon
Imports KSS3.clsDataBaseCommon.clsDatabaseMgr
Imports KSS3.clsFileCommon
Imports System.Text
Imports System.Data.SqlClient
Imports KSS3.clsCalcCommon

Partial Public Class frmSCSS020001
    Inherits System.Windows.Forms.Form

#Region "プロパティ定義"
#End Region

#Region "メンバー変数"
#End Region


#Region "メソッド(CSVデータ出力処理)"
    ''' <summary>
    ''' CSVデータ出力処理
    ''' </summary>
    ''' <param name="p_strFullFilePath">CSVファイルの出力先パス</param>
    ''' <param name="p_strCertificationId"></param>
    ''' <remarks></remarks>
    Private Sub CsvFileOut(ByVal p_strFullFilePath As String, ByVal p_strCertificationId As String)
        ' Builds the whole CSV in memory as a list of rows in arlSeitoInfo, where each row is an
        ' object array, and writes it in one call at the end. Sections appear in this order: the
        ' three student grids, the group rows, then a state row and seven amount rows for each
        ' year, and finally the application grid.
        Const M_FUNCTION_NAME As String = "CsvFileOut"
        Dim strTargetYear As String = ""
        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：開始", Nothing)

            '出力処理。
            'DataTableオブジェクトのCSV出力
            Dim dtbJksDaityoState() As DataRow = g_dstData.Tables("T_JKSDAITYO_STATE").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")
            ' Like the state lookup above, this reads the tables already loaded into g_dstData
            ' rather than the database. The state rows each produce one receipt block further
            ' down, and the group rows become the group section.
            Dim dtbGroupInfo() As DataRow = g_dstData.Tables("T_GROUP_INFO").Select("CERTIFICATION_ID = '" & p_strCertificationId & "'")

            '生徒情報（出力データ）
            Dim arlSeitoInfo As New ArrayList
            ' Scratch buffer reused for every single-line row. ToArray copies its current cells
            ' into a new array that is added to arlSeitoInfo, so the buffer must be cleared after
            ' each add, or the next row would begin with the previous row's cells.
            Dim arlSeitoInfoTitleLine As New ArrayList '出力行
            '受給情報 行
            Dim arlJyukyuShokai1 As New ArrayList 'データ行 授業料
            ' The seven amount-row buffers are filled side by side for one year, then flushed in a
            ' fixed order and cleared at the end of that year's pass.
            Dim arlJyukyuShokai2 As New ArrayList 'データ行 減免額
            Dim arlJyukyuShokai3 As New ArrayList 'データ行 基準額
            Dim arlJyukyuShokai4 As New ArrayList 'データ行 加算1.5倍
            Dim arlJyukyuShokai5 As New ArrayList 'データ行 加算2.0倍
            Dim arlJyukyuShokai6 As New ArrayList 'データ行 加算2.5倍
            Dim arlJyukyuShokai7 As New ArrayList 'データ行 支給額

            '出力処理。
            ''●生徒情報
            arlSeitoInfoTitleLine.Clear()
            ' A one-cell row serves as a section caption. The three grid dumps below append their
            ' own rows to the same list directly after it.
            arlSeitoInfoTitleLine.Add("[生徒情報]")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            '生徒情報
            clsCsvCommon.setCsvDataFromDataGridView(dgvList1, arlSeitoInfo, True, True)
            '保護者情報
            clsCsvCommon.setCsvDataFromDataGridView(dgvList2, arlSeitoInfo, True, True)
            '来日年月日情報
            clsCsvCommon.setCsvDataFromDataGridView(dgvList3, arlSeitoInfo, True, True)

            '●グループ情報
            arlSeitoInfoTitleLine.Clear()
            ' A one-cell empty row separates sections in the output.
            arlSeitoInfoTitleLine.Add("")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            arlSeitoInfoTitleLine.Clear()
            arlSeitoInfoTitleLine.Add("[グループ情報]")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            arlSeitoInfoTitleLine.Clear()
            Dim intCount As Integer 'カウンタ
            ' The header row lists only the visible dgvList5 columns, taken from their header
            ' text, so hidden columns get no header cell.
            For intCount = 0 To dgvList5.Columns.Count - 1
                '出力対象列が非表示かをチェックする
                If dgvList5.Columns(intCount).Visible = True Then
                    arlSeitoInfoTitleLine.Add(dgvList5.Columns(intCount).HeaderCell.Value.ToString)
                End If
            Next
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)

            arlSeitoInfoTitleLine.Clear()
            ' Group rows are written from the table, not from the grid, with seven cells in a
            ' fixed order. The header above lines up only while dgvList5 shows exactly these seven
            ' columns, in this order, as its visible ones. With no group rows, the section holds
            ' just its caption and header.
            If dtbGroupInfo.Length > 0 Then
                For intCount = 0 To dtbGroupInfo.Length - 1
                    arlSeitoInfoTitleLine.Add(dtbGroupInfo(intCount).Item("GROUP_NAME"))
                    arlSeitoInfoTitleLine.Add(dtbGroupInfo(intCount).Item("UNITS"))
                    arlSeitoInfoTitleLine.Add(clsCommon.cnvDateYearMonth(dtbGroupInfo(intCount).Item("START_YM")))
                    arlSeitoInfoTitleLine.Add(dtbGroupInfo(intCount).Item("REGISTER_KIKAN"))
                    arlSeitoInfoTitleLine.Add(dtbGroupInfo(intCount).Item("CREDIT_REGISTER_UNITS"))
                    ' PLAN_BASE_AMOUNT goes through convArbcharDecimal and CDec, then
                    ' funcRoundDown with zero digits, so the amount is written with no decimal
                    ' part. START_YM is reformatted by cnvDateYearMonth above.
                    arlSeitoInfoTitleLine.Add(clsCalcCommon.funcRoundDown(CDec(clsCommon.convArbcharDecimal(dtbGroupInfo(intCount).Item("PLAN_BASE_AMOUNT"))), 0))
                    arlSeitoInfoTitleLine.Add(dtbGroupInfo(intCount).Item("BIKOU"))
                    arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
                    arlSeitoInfoTitleLine.Clear()
                Next
            End If


            '●受給情報照会
            arlSeitoInfoTitleLine.Add("")
            ' The buffer is empty here: it was cleared after the group header and after every
            ' group row. This therefore writes the blank separator row.
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            arlSeitoInfoTitleLine.Clear()
            arlSeitoInfoTitleLine.Add("[受給情報]")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            arlSeitoInfoTitleLine.Clear()
            '年度見出し
            arlSeitoInfoTitleLine.Add("年度")
            ' The receipt header begins with a fixed 年度 cell, then the visible dgvList6 headers.
            ' That first cell matches the year cell that opens each state and amount row below.
            For intCount = 0 To dgvList6.Columns.Count - 1
                '出力対象列が非表示かをチェックする
                If dgvList6.Columns(intCount).Visible = True Then
                    arlSeitoInfoTitleLine.Add(dgvList6.Columns(intCount).HeaderCell.Value.ToString)
                End If
            Next
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)

            '各年度情報出力
            arlSeitoInfoTitleLine.Clear()
            ' Each state row yields one block: a state row followed by seven amount rows, all
            ' keyed by that row's TARGET_YEAR. With no state rows, the receipt section has only
            ' its caption and header.
            For intCount = 0 To dtbJksDaityoState.Length - 1

                ' Declared with upper bound 12, so each array has 13 slots, but only indexes 0 to
                ' 11 (months 1 to 12) are used. They are redeclared on every pass, so no values
                ' carry over from the previous year.
                Dim strKasangaku1(12) As String
                Dim strKasangaku2(12) As String
                Dim strKasangaku3(12) As String
                Dim sumK1 As Integer = 0
                Dim sumK2 As Integer = 0
                Dim sumK3 As Integer = 0
                '#############################################################################################
                'GridView6、GridView7の読込処理(対象年度の国庫負担額[加算1.5倍],国庫負担額[加算2.0倍],国庫負担額[加算2.5倍]を取得)
                'TARGET_YEARは西暦４桁
                strTargetYear = CStr(dtbJksDaityoState(intCount).Item("TARGET_YEAR"))
                ' Populates the three arrays for this certification and year. Arrays are reference
                ' types, so elements set inside the call are visible here. The call must precede
                ' the loop below, which normalises and totals them.
                getDataKasangaku(p_strCertificationId, strTargetYear, strKasangaku1, strKasangaku2, strKasangaku3)

                'null対応_Nothing変換
                Dim k As Integer
                ' Month k maps to index k-1. Empty strings become Nothing before convNullToZero is
                ' applied. The monthly values stay in the arrays for the per-month cells further
                ' down, while sumK1 to sumK3 become the yearly totals of the 加算1.5倍, 2.0倍 and 2.5倍
                ' rows.
                For k = 1 To 12
                    If strKasangaku1(k - 1) = "" Then
                        strKasangaku1(k - 1) = Nothing
                    End If
                    If strKasangaku2(k - 1) = "" Then
                        strKasangaku2(k - 1) = Nothing
                    End If
                    If strKasangaku3(k - 1) = "" Then
                        strKasangaku3(k - 1) = Nothing
                    End If

                    ' Example: suppose a year's first array holds "1000", "" and "500", with the
                    ' other months empty. If convNullToZero yields 1000, 0 and 500 for them, sumK1
                    ' ends at 1500.
                    sumK1 = sumK1 + clsCommon.convNullToZero(strKasangaku1(k - 1))
                    sumK2 = sumK2 + clsCommon.convNullToZero(strKasangaku2(k - 1))
                    sumK3 = sumK3 + clsCommon.convNullToZero(strKasangaku3(k - 1))
                Next
                '#############################################################################################

                arlSeitoInfoTitleLine.Add(strTargetYear)
                ' The constant C_CATEGORY_STATUS is written as the row's label cell. It is also
                ' the code category that ConvCodeMaster uses to turn each month's JUKYU_STATE_1 to
                ' JUKYU_STATE_12 code into display text.
                arlSeitoInfoTitleLine.Add(C_CATEGORY_STATUS)
                For intCount2 As Integer = 1 To 12
                    arlSeitoInfoTitleLine.Add(clsCommon.ConvCodeMaster(C_CATEGORY_STATUS, dtbJksDaityoState(intCount).Item("JUKYU_STATE_" & intCount2).ToString))
                Next
                ' A blank trailing cell keeps the state row as wide as the amount rows, which end
                ' with a yearly total: year, label, 12 months, total, 15 cells in all.
                arlSeitoInfoTitleLine.Add("")
                arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
                arlSeitoInfoTitleLine.Clear()

                '受給情報

                arlJyukyuShokai1.Add(strTargetYear)
                ' Every amount row also starts with the year and then a label, so all seven stay
                ' aligned with the state row cell by cell.
                arlJyukyuShokai2.Add(strTargetYear)
                arlJyukyuShokai3.Add(strTargetYear)
                arlJyukyuShokai4.Add(strTargetYear)
                arlJyukyuShokai5.Add(strTargetYear)
                arlJyukyuShokai6.Add(strTargetYear)
                arlJyukyuShokai7.Add(strTargetYear)

                '// 項目別
                arlJyukyuShokai1.Add("授業料")
                arlJyukyuShokai2.Add("減免額")
                arlJyukyuShokai3.Add("基準額")
                arlJyukyuShokai4.Add("加算1.5倍")
                arlJyukyuShokai5.Add("加算2.0倍")
                arlJyukyuShokai6.Add("加算2.5倍")
                arlJyukyuShokai7.Add("支給額")

                ' Detail and addition rows are looked up by both certification and year. Only the
                ' first match of each is read below, and an absent detail row switches to the
                ' blank branch.
                Dim dtbJksDaityoDetail() As DataRow = g_dstData.Tables("T_JKSDAITYO_DETAIL").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & strTargetYear & "'")
                Dim dtbJksDaityoKasan() As DataRow = g_dstData.Tables("T_JKSDAITYO_KASAN").Select("CERTIFICATION_ID = '" & p_strCertificationId & "' AND TARGET_YEAR = '" & strTargetYear & "'")

                '[T_JKSDAITYO_DETATIL]に値が存在する場合
                If dtbJksDaityoDetail.Length > 0 Then
                    '各種データを出力
                    For intCount2 As Integer = 1 To 12
                        ' The month's receipt state is read fresh for every month.
                        ' ConvNullToZeroByJukyuStatus uses it to decide what an amount cell shows.
                        Dim jukuStatus As String = dtbJksDaityoState(intCount).Item("JUKYU_STATE_" & intCount2).ToString '受給状態
                        Dim kasanKbn As String = ""
                        ' Without an addition row, kasanKbn stays empty and is passed that way for
                        ' every month of the year.
                        If dtbJksDaityoKasan.Length > 0 Then
                            kasanKbn = dtbJksDaityoKasan(0).Item("KASAN_KBN_" & intCount2).ToString '減額種別
                        End If

                        ' Fees, reductions and payment come straight from the first detail row's
                        ' FEES_AMOUNT_n, REDUCE_AMOUNT_n and TOTAL_AMOUNT_n columns, where n is
                        ' the month, each passed through convArbchar.
                        arlJyukyuShokai1.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("FEES_AMOUNT_" & intCount2).ToString))
                        arlJyukyuShokai2.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("REDUCE_AMOUNT_" & intCount2).ToString))
                        ' The base row passes no kind and no code. The three addition rows pass
                        ' kasanKbn with codes 3, 4 and 5, one per multiplier row, and take their
                        ' monthly values from the arrays filled by getDataKasangaku rather than
                        ' from the detail row.
                        arlJyukyuShokai3.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, dtbJksDaityoDetail(0).Item("PAY_AMOUNT_" & intCount2).ToString, "", "")))
                        arlJyukyuShokai4.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, strKasangaku1(intCount2 - 1), kasanKbn, "3")))
                        arlJyukyuShokai5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, strKasangaku2(intCount2 - 1), kasanKbn, "4")))
                        arlJyukyuShokai6.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, strKasangaku3(intCount2 - 1), kasanKbn, "5")))
                        arlJyukyuShokai7.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("TOTAL_AMOUNT_" & intCount2).ToString))
                    Next

                    '合計
                    arlJyukyuShokai1.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("FEES_TOTAL").ToString))
                    arlJyukyuShokai2.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("REDUCE_TOTAL").ToString))
                    arlJyukyuShokai3.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("PAY_TOTAL").ToString))
                    arlJyukyuShokai4.Add(sumK1)
                    arlJyukyuShokai5.Add(sumK2)
                    arlJyukyuShokai6.Add(sumK3)
                    arlJyukyuShokai7.Add(clsCommon.convArbchar(dtbJksDaityoDetail(0).Item("ALL_TOTAL").ToString))

                Else '[T_JKSDAITYO_DETAIL]に値が存在しない場合(すべての受給状態に対して戻り值空文字)

                    ' Without a detail row, fees and reductions stay blank. The other five rows
                    ' get ConvNullToZeroByJukyuStatus of an empty value, still shaped by the
                    ' month's state. Payment uses the same call as base, with no kind.
                    For intCount2 As Integer = 1 To 12
                        Dim jukuStatus As String = dtbJksDaityoState(intCount).Item("JUKYU_STATE_" & intCount2).ToString '受給状態
                        Dim kasanKbn As String = ""
                        If dtbJksDaityoKasan.Length > 0 Then
                            kasanKbn = dtbJksDaityoKasan(0).Item("KASAN_KBN_" & intCount2).ToString '減額種別
                        End If

                        arlJyukyuShokai1.Add("")
                        arlJyukyuShokai2.Add("")
                        arlJyukyuShokai3.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, "", "", "")))
                        arlJyukyuShokai4.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, "", kasanKbn, "3")))
                        arlJyukyuShokai5.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, "", kasanKbn, "4")))
                        arlJyukyuShokai6.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, "", kasanKbn, "5")))
                        arlJyukyuShokai7.Add(clsCommon.convArbchar(clsCommon.ConvNullToZeroByJukyuStatus(jukuStatus, "", "", "")))
                    Next

                    '合計部分　全て0を返す
                    arlJyukyuShokai1.Add("0")
                    arlJyukyuShokai2.Add("0")
                    arlJyukyuShokai3.Add("0")
                    arlJyukyuShokai4.Add("0")
                    arlJyukyuShokai5.Add("0")
                    arlJyukyuShokai6.Add("0")
                    arlJyukyuShokai7.Add("0")
                End If

                ' The seven rows are flushed in a fixed order, which is their order in the file.
                ' Each buffer is cleared so the next year starts empty.
                arlSeitoInfo.Add(arlJyukyuShokai1.ToArray)
                arlJyukyuShokai1.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai2.ToArray)
                arlJyukyuShokai2.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai3.ToArray)
                arlJyukyuShokai3.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai4.ToArray)
                arlJyukyuShokai4.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai5.ToArray)
                arlJyukyuShokai5.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai6.ToArray)
                arlJyukyuShokai6.Clear()

                arlSeitoInfo.Add(arlJyukyuShokai7.ToArray)
                arlJyukyuShokai7.Clear()

            Next

            ' The buffer is empty here: it was cleared after the receipt header and after each
            ' state row. This writes the blank separator before the application section.
            arlSeitoInfoTitleLine.Add("")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            arlSeitoInfoTitleLine.Clear()
            arlSeitoInfoTitleLine.Add("[申請情報]")
            arlSeitoInfo.Add(arlSeitoInfoTitleLine.ToArray)
            ' The application section is copied from dgvList7 through the same grid dump used for
            ' the student grids.
            clsCsvCommon.setCsvDataFromDataGridView(dgvList7, arlSeitoInfo, True, True)
            ' Nothing is handed to OutputCSV until every section has been built, so an exception
            ' at any earlier step means no OutputCSV call is made by this method.
            arlSeitoInfoTitleLine.Clear()

            'CSV出力
            clsCsvCommon.OutputCSV(p_strFullFilePath, arlSeitoInfo, False, True)

        Catch ex As Exception
            ' The exception goes on to the caller. The Finally block still writes the end trace
            ' first.
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Sub

#End Region

#Region " SQL作成 "
    ''' <summary>
    ''' SQL作成処理(T_JKSDAITYO_BASE)
    ''' </summary>
    ''' <param name="csvFlg">csv要flg</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Base(Optional ByVal csvFlg As Boolean = False) As String
        ' Returns SQL text only and does not execute it. It selects T_JKSDAITYO_BASE rows joined
        ' to T_JKSDAITYO_STATE for the year in clsDefine._intShoriNendo, adding ROWID as ROW_ID
        ' and a literal STATUS of '0' to every row.
        Const M_FUNCTION_NAME As String = "CreateSQL_SelectJksDaityo_Base"

        Try
            ' Each builder logs a start trace here. The matching end trace sits in Finally, so it
            ' is written even when building the SQL fails.
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：開始", Nothing)

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.* ")
            sbSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("     ,'0' AS STATUS ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            ' With csvFlg False, the screen's search fields narrow the result, each one only when
            ' filled. With True, the search fields are ignored and the query is pinned to the
            ' certification in the first row of dgvList1.
            If csvFlg = False Then
                '画面の場合

                '認定ID
                If String.IsNullOrEmpty(txtCertificationId.Text) = False Then
                    ' Certification ID is a prefix match: entering 12 matches every ID that starts
                    ' with 12.
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                'ステータス
                If String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    ' cmbStatus.Tag is indexed by SelectedIndex, so it must hold one status code
                    ' per combo item. An empty code for the selected item means no status
                    ' condition is added.
                    sbSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                '生徒名
                If String.IsNullOrEmpty(txtName.Text) = False Then
                    ' Name and kana are substring matches, wrapped in % on both sides.
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If
                '生徒名かな
                If String.IsNullOrEmpty(txtNameKana.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else
                'CSVＯＵＴの場合
                Dim cerId As String = dgvList1.Rows(0).Cells(0).Value.ToString()
                ' Requires dgvList1 to have at least one row with a value in its first cell.
                ' Otherwise, reading Rows(0) or calling ToString throws before any SQL is
                ' returned.
                sbSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(cerId) & "' ")
            End If
            ' Ordering by certification ID keeps all rows for one certification together.
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' SQL作成処理(T_SHINSEIINFO)
    ''' </summary>
    ''' <param name="csvFlg">csv要flg</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectShinseiInfo(Optional ByVal csvFlg As Boolean = False) As String
        ' Uses the same filters as the base builder but returns T_SHINSEIINFO columns plus the
        ' base ROW_ID. The extra inner join on certification ID drops any certification without an
        ' application row in the listed statuses.
        Const M_FUNCTION_NAME As String = "CreateSQL_SelectShinseiInfo"

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：開始", Nothing)

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("     T_SHINSEIINFO.* ")
            sbSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_SHINSEIINFO ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")
            '申請中[１],決定[３]の表示時のみ表示
            sbSQL.AppendLine("AND  (T_SHINSEIINFO.STATUS = '1' OR T_SHINSEIINFO.STATUS = '3') ")

            ' These branches repeat the base builder's conditions line for line. A change to one
            ' search condition must be made in all four builders to keep their result sets
            ' matching.
            If csvFlg = False Then
                '画面の場合

                '認定ID
                If String.IsNullOrEmpty(txtCertificationId.Text) = False Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                'ステータス
                If String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    sbSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                '生徒名
                If String.IsNullOrEmpty(txtName.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If
                '生徒名かな
                If String.IsNullOrEmpty(txtNameKana.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else
                'CSVＯＵＴの場合
                Dim cerId As String = dgvList1.Rows(0).Cells(0).Value.ToString()
                sbSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(cerId) & "' ")
            End If
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' SQL作成処理(T_JKSDAITYO_DETAIL)
    ''' </summary>
    ''' <param name="csvFlg">csv要flg</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Detail(Optional ByVal csvFlg As Boolean = False) As String
        ' Returns T_JKSDAITYO_DETAIL columns plus the base ROW_ID, joined on certification ID
        ' only. The year condition applies to T_JKSDAITYO_STATE, not to the detail table, so
        ' detail rows of every year come back for a matching certification.
        Const M_FUNCTION_NAME As String = "CreateSQL_SelectJksDaityo_Detail"

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：開始", Nothing)

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("     T_JKSDAITYO_DETAIL.* ")
            sbSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_DETAIL ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_DETAIL.CERTIFICATION_ID ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            If csvFlg = False Then
                '画面の場合

                '認定ID
                If String.IsNullOrEmpty(txtCertificationId.Text) = False Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                'ステータス
                If String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    sbSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                '生徒名
                If String.IsNullOrEmpty(txtName.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If
                '生徒名かな
                If String.IsNullOrEmpty(txtNameKana.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else
                'CSVＯＵＴの場合
                Dim cerId As String = dgvList1.Rows(0).Cells(0).Value.ToString()
                ' As in the other builders, CSV mode uses only the certification shown in dgvList1
                ' and adds no screen conditions.
                sbSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(cerId) & "' ")
            End If
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Function
    ''' <summary>
    ''' SQL作成処理(T_JKSDAITYO_SYUNYU)
    ''' </summary>
    ''' <param name="csvFlg">csv要flg</param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Private Function CreateSQL_SelectJksDaityo_Syunyu(Optional ByVal csvFlg As Boolean = False) As String
        ' Follows the same pattern for T_JKSDAITYO_SYUNYU: its columns plus the base ROW_ID,
        ' joined by certification ID, with the year limit again on the state table only.
        Const M_FUNCTION_NAME As String = "CreateSQL_SelectJksDaityo_Syunyu"

        Try
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：開始", Nothing)

            Dim sbSQL As New StringBuilder

            sbSQL.AppendLine("SELECT ")
            sbSQL.AppendLine("     T_JKSDAITYO_SYUNYU.* ")
            sbSQL.AppendLine("     ,T_JKSDAITYO_BASE.ROWID AS ROW_ID ")
            sbSQL.AppendLine("FROM ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_STATE.CERTIFICATION_ID ")
            sbSQL.AppendLine("INNER JOIN ")
            sbSQL.AppendLine("     T_JKSDAITYO_SYUNYU ")
            sbSQL.AppendLine("ON ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID = T_JKSDAITYO_SYUNYU.CERTIFICATION_ID ")
            sbSQL.AppendLine("WHERE ")
            sbSQL.AppendLine("     T_JKSDAITYO_STATE.TARGET_YEAR ='" & clsDefine._intShoriNendo & "' ")

            If csvFlg = False Then
                '画面の場合

                '認定ID
                If String.IsNullOrEmpty(txtCertificationId.Text) = False Then
                    sbSQL.AppendLine("AND ((T_JKSDAITYO_BASE.CERTIFICATION_ID) LIKE '" & clsDBCommon.RpKg(txtCertificationId.Text) & "%')")
                End If
                'ステータス
                If String.IsNullOrEmpty(cmbStatus.Tag(cmbStatus.SelectedIndex)) = False Then
                    sbSQL.AppendLine("AND ((CERTIFICATE_STATUS) = '" & cmbStatus.Tag(cmbStatus.SelectedIndex) & "')")
                End If
                '生徒名
                If String.IsNullOrEmpty(txtName.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME) LIKE '%" & clsDBCommon.RpKg(txtName.Text) & "%') ")
                End If
                '生徒名かな
                If String.IsNullOrEmpty(txtNameKana.Text) = False Then
                    sbSQL.AppendLine("AND  ((T_JKSDAITYO_BASE.NAME_KANA) LIKE '%" & clsDBCommon.RpKg(txtNameKana.Text) & "%') ")
                End If

            Else
                'CSVＯＵＴの場合
                Dim cerId As String = dgvList1.Rows(0).Cells(0).Value.ToString()
                ' The CSV branch again reads the first cell of dgvList1's first row and so carries
                ' the same precondition as the other builders.
                sbSQL.AppendLine("AND  T_JKSDAITYO_BASE.CERTIFICATION_ID ='" & clsDBCommon.RpKg(cerId) & "' ")
            End If
            sbSQL.AppendLine("ORDER BY ")
            sbSQL.AppendLine("     T_JKSDAITYO_BASE.CERTIFICATION_ID ")
            Return sbSQL.ToString
        Catch ex As Exception
            Throw ex
        Finally
            clsLogCommon.WriteLog(clsDefine.enmLogType.LOG_TRACE, "[frmSCSS020001][受給実績照会]" & M_FUNCTION_NAME & "：終了", Nothing)
        End Try
    End Function
#End Region

End Class
