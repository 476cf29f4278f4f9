''' <summary>
''' Builds the data and layout choice for one report. getPrintSQL composes a single SELECT that
''' gathers, for each qualifying certification, its application, the amount columns for the
''' processing year and the first three slots of the next year, earlier applications' dates and
''' numbers, earlier totals, and school, founder and prefecture master data, filtered by the values
''' in param. makeTable reads a REPORT_TABLE whose column names are the names and aliases that query
''' selects, and turns every input row into one row of display strings in a new REPORT_TABLE.
''' getReportSyu picks the .rdlx layout from the SchoolShu code and returns the shared REPORT_TYPE;
''' makeTable uses the same code to choose which prefecture column feeds the addressee text.
''' getReportSyu, makeTable and getPrintSQL rethrow any exception to their caller.
''' </summary>
Public Class clsRpt500

#Region "定数・変数設定"

    ''' <summary>
    ''' Reporterへ渡す出力DataSetテーブル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"

    ''' <summary>
    ''' フォームへ渡すレポート種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared REPORT_TYPE As Integer = 1

#End Region

#Region "帳票の出力の設定リストを取得（変更する必要はありません）"
    ''' <summary>
    ''' 帳票の出力の設定リストを取得（変更する必要はありません）
    ''' </summary>
    ''' <param name="ReportSyu">Printerコントロールに渡すReportSyu</param>
    ''' <param name="SelectedReport">Printerコントロールで選択する帳票クラス</param>
    ''' <remarks></remarks>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)

        ' ReportSyu always receives the shared REPORT_TYPE, which is public and writable, so a
        ' change to it elsewhere changes what every later call returns. SelectedReport is assigned
        ' only for the codes "01" to "04"; for any other code it keeps whatever value the caller
        ' passed in.
        Try
            '==========================================================================
            '戻り値を指定        
            ReportSyu = REPORT_TYPE
            '==========================================================================

            '国私区分により帳票を切り替え
            If SchoolShu = "01" Or _
               SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout, and makeTable groups the same two codes
                ' when it reads the CHIJI column.
                SelectedReport = "KokusiYoshiki50.rdlx" '国立・小・中高一貫校
            ElseIf SchoolShu = "02" Then
                ' "02" and "03" get separate layouts here, although makeTable treats them alike
                ' and reads KYOUIKU_IINKAI_NAME for both.
                SelectedReport = "KenrituYoshiki50.rdlx" '公立
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki50.rdlx" '私立
            End If

        Catch ex As Exception

            ' ReportSyu is assigned before the layout choice, so when an exception reaches the
            ' caller that ByRef argument may already hold its new value.
            Throw ex

        End Try

    End Sub
#End Region

#Region "帳票へ渡すデータセット作成"

    ''' <summary>
    ''' 帳票へ渡すデータセット作成
    ''' </summary>
    ''' <param name="dsReport">作成するデータセット</param>
    ''' <remarks></remarks>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable

        '定数・変数定義
        Dim dtReport As New DataTable       '要素紐付帳票出力テーブル

        Try

            ' Collects the sixteen amount strings for the current input row: index 0 for the
            ' subsidy total and 1 to 15 for the breakdown slots. It is reused across rows and
            ' emptied at the end of each pass.
            Dim alResult As New ArrayList                   '帳票出力設定行

            'Repoeter用テーブル作成
            dtReport.TableName = C_REPORT_TABLE

            '列の定義               
            dtReport.Columns.Add("WORD01", GetType(String)) '年度
            ' Column order is the contract for the Rows.Add call in the loop, which binds values
            ' by position, not by name. Inserting, removing or reordering a column here must be
            ' mirrored in that argument list.
            dtReport.Columns.Add("WORD02", GetType(String)) '文書番号
            dtReport.Columns.Add("WORD03", GetType(String)) '決定年月日
            dtReport.Columns.Add("WORD04", GetType(String)) '申請年月日

            dtReport.Columns.Add("CERTIFICATION_ID", GetType(String))               ' 認定ID
            dtReport.Columns.Add("SETVALUE10", GetType(String))                     ' 文書番号
            dtReport.Columns.Add("SETVALUE9", GetType(String))                      ' 決定年月日
            dtReport.Columns.Add("SETTISYA_NAME", GetType(String))                  ' 設置者名
            dtReport.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))    ' 代表者役職 and 代表者名
            dtReport.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))           ' 学校名 and 名前
            dtReport.Columns.Add("SCHOOL_NAME", GetType(String))            ' 学校名
            dtReport.Columns.Add("NAME", GetType(String))            ' 名前
            dtReport.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))      ' 都道府県名 and 学校名
            dtReport.Columns.Add("TDFK_NAME", GetType(String))                      ' 都道府県名
            dtReport.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))        ' 役職　代表者
            dtReport.Columns.Add("ALREADY_ALL_TOTAL", GetType(String))              ' 既交付額合計
            ' This is the seventeenth column, so by position it receives alResult(0), the value
            ' built from getSikyugakuForReports.
            dtReport.Columns.Add("ALREADY_ALL_TOTAL_DETAIL", GetType(String))              ' 既交付額合計
            '④～⑮
            For i As Integer = 1 To 12
                ' Both loops use the same name pattern, so the table ends up with TOTAL_AMOUNT_1
                ' through TOTAL_AMOUNT_15 in order. Slots 13 to 15 are filled from the next-year
                ' columns that getPrintSQL renames to those numbers.
                dtReport.Columns.Add("TOTAL_AMOUNT_" + i.ToString, GetType(String))
            Next

            For i As Integer = 13 To 15
                dtReport.Columns.Add("TOTAL_AMOUNT_" + i.ToString, GetType(String))
            Next
            ' KIKAN is the 33rd and last column, matching the 33 arguments of Rows.Add: 4 words,
            ' 11 fields from the input row, the already-paid total, 16 alResult entries and the
            ' period string.
            dtReport.Columns.Add("KIKAN", GetType(String))                    ' 期間

            '帳票出力設定データを取得
            Dim Word01 As String = Nothing
            Dim Word02 As String = Nothing
            Dim Word03 As String = Nothing
            Dim Word04 As String = Nothing

            '帳票設定声明データを取得
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)

            '取得データ格納
            Dim syoriyear As String '処理年度3桁
            ' TARGET_YEAR is read from the first input row only, so every output row shares this
            ' syoriyear in WORD02 and WORD03, even if later rows carry a different year. An input
            ' table with no rows throws IndexOutOfRangeException here, before any output row
            ' exists.
            syoriyear = clsWarekiCommon.str2YyWareki(dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("TARGET_YEAR").ToString, clsWarekiCommon.enYearType.e02GanYaer)  '文書番号　対象

            ' These lookups follow the setIniData call for clsReportcommon.SelectedReport. WORD01,
            ' WORD02 and WORD04 are computed once per call and copied into every output row; only
            ' WORD02 gets an argument (syoriyear), and the other slots are passed "".
            Word01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "") '年度
            Word02 = clsReportcommon.GetIniWord("WORD02", syoriyear, "", "", "", "") '文書番号
            Word04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "") '申請年月日


            Dim strChiji As String = Nothing '教育委員会の名称など

            ' Every branch in the loop assigns these three values, so nothing carries over from
            ' one row to the next.
            Dim dt As String = Nothing              ' 決定年月日
            Dim dt02 As String = Nothing            ' 決定年月日
            Dim alreadyAlltotal As String = Nothing ' 既交付額合計

            ' The CHIJI or KYOUIKU_IINKAI_NAME value also comes only from the first row, and it
            ' becomes the fourth argument of WORD03 for every row. A SchoolShu other than "01" to
            ' "04" leaves strChiji as Nothing.
            Select Case SchoolShu

                Case "01", "04"
                    strChiji = dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("CHIJI").ToString

                Case "02", "03"
                    strChiji = dsReport.Tables(C_REPORT_TABLE).Rows(0).Item("KYOUIKU_IINKAI_NAME").ToString
            End Select


            ' Rows are taken in the order the input table holds them, and each one adds exactly
            ' one output row.
            For Each dr As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows

                ' SETVALUE5 "1" rows take their decision date and document number from the _KIKAN
                ' columns, which belong to the earlier application reached through SETVALUE7 in
                ' getPrintSQL. All other rows use the plain LAST_ columns, reached through
                ' SETVALUE8. The chosen dt and dt02 feed the WORD03 template rebuilt just below.
                If dr("SETVALUE5").ToString = "1" Then
                    '期間延長

                    If IsDBNull(dr("LAST_SETVALUE9_KIKAN")) And IsDBNull(dr("LAST_SETVALUE10_KIKAN")) = True Then
                        ' The test is true only when both earlier values are DBNull. The date then
                        ' falls back to that application's DECIDE_DAY and the number to the base
                        ' record's CBUNSYO_NO_OK. If only one value is DBNull, the Else branch
                        ' runs, and DBNull.ToString turns that one into an empty string.
                        dt = clsWarekiCommon.str2Wareki(dr.Item("DECIDE_DAY_KIKAN").ToString, clsWarekiCommon.enDateType.e01GgYyMmDd, False) '決定年月日
                        dt02 = dr.Item("CBUNSYO_NO_OK").ToString

                    Else
                        dt = clsWarekiCommon.str2Wareki(dr.Item("LAST_SETVALUE9_KIKAN").ToString, clsWarekiCommon.enDateType.e01GgYyMmDd, False) '決定年月日
                        dt02 = dr.Item("LAST_SETVALUE10_KIKAN").ToString
                    End If

                Else
                    '期間延長以外
                    If IsDBNull(dr("LAST_SETVALUE9")) And IsDBNull(dr("LAST_SETVALUE10")) = True Then
                        ' Same fallback rule as the SETVALUE5 "1" branch, applied to DECIDE_DAY
                        ' and the SETVALUE8 application's LAST_SETVALUE9 and LAST_SETVALUE10.
                        dt = clsWarekiCommon.str2Wareki(dr.Item("DECIDE_DAY").ToString, clsWarekiCommon.enDateType.e01GgYyMmDd, False) '決定年月日
                        dt02 = dr.Item("CBUNSYO_NO_OK").ToString
                    Else
                        dt = clsWarekiCommon.str2Wareki(dr.Item("LAST_SETVALUE9").ToString, clsWarekiCommon.enDateType.e01GgYyMmDd, False) '決定年月日
                        dt02 = dr.Item("LAST_SETVALUE10").ToString
                    End If

                End If


                '宛先作成

                Word03 = clsReportcommon.GetIniWord("WORD03", dt, dt02, syoriyear, strChiji, "") '宛先

                '#3210
                If dr("SETVALUE5").ToString = "1" Then
                    ' WORD03 has just been rebuilt from dt, dt02, syoriyear and strChiji. The
                    ' already-paid total then takes one of three routes. If SETVALUE6 is also "1",
                    ' it is computed from the row together with START_YM. Otherwise, when
                    ' SETVALUE5 is "1", the two earlier serial numbers are compared. For any other
                    ' SETVALUE5, a stored total from the query is used.
                    If dr("SETVALUE6").ToString = "1" Then

                        alreadyAlltotal = clsReportcommon.convReportDispZeroAmountComma(clsCommon.getKiSikyugakuForReports(dr, dr("START_YM").ToString), False)
                    Else
                        ' LAST_KIKAN_SERIAL_NUMBER_1 is the earliest _DTL serial after the newest
                        ' SETVALUE7, and _2 is the earliest BEF_KINGAKU serial after it.
                        ' KI_ALLTOTAL is used only when both are present and numeric and _1 is
                        ' strictly greater: 7 and 5 picks KI_ALLTOTAL, while 5 and 5, 5 and 7, or
                        ' a missing value goes to the computed total with an empty START_YM.
                        ' AndAlso means CInt runs only on numeric text, but a number beyond the
                        ' Int32 range still makes CInt throw.
                        If Not String.IsNullOrEmpty(dr("LAST_KIKAN_SERIAL_NUMBER_1").ToString) AndAlso _
                           Not String.IsNullOrEmpty(dr("LAST_KIKAN_SERIAL_NUMBER_2").ToString) AndAlso _
                           IsNumeric(dr("LAST_KIKAN_SERIAL_NUMBER_1").ToString) = True AndAlso _
                           IsNumeric(dr("LAST_KIKAN_SERIAL_NUMBER_2").ToString) = True AndAlso _
                           CInt(dr("LAST_KIKAN_SERIAL_NUMBER_1").ToString) > _
                           CInt(dr("LAST_KIKAN_SERIAL_NUMBER_2").ToString) Then
                            alreadyAlltotal = clsReportcommon.convReportDispZeroAmountComma(dr("KI_ALLTOTAL"), False)
                        Else
                            alreadyAlltotal = clsReportcommon.convReportDispZeroAmountComma(clsCommon.getKiSikyugakuForReports(dr, ""), False)
                        End If
                    End If
                Else
                    ' BEF_ALLTOTAL2 is the total at the earliest amount record after the newest
                    ' SETVALUE8 (LAST_KINGAKU in getPrintSQL). When CheckSetValue rejects it, the
                    ' total stored at this application's own serial for the processing year,
                    ' BEF_ALLTOTAL, is used instead.
                    If clsCommon.CheckSetValue(dr("BEF_ALLTOTAL2")) = True Then
                        '  既交付額合計の取得
                        alreadyAlltotal = clsReportcommon.convReportDispZeroAmountComma(dr("BEF_ALLTOTAL2"), False)
                    Else
                        '  既交付額合計の取得
                        alreadyAlltotal = clsReportcommon.convReportDispZeroAmountComma(dr("BEF_ALLTOTAL"), False)
                    End If
                End If


                ' 補助金額計

                alResult.Add(clsReportcommon.convReportDispZeroAmountComma(clsCommon.getSikyugakuForReports(dr.Item("SETVALUE5").ToString, dr, dr.Item("START_YM").ToString), False))

                ' Each slot runs one chain. TOTAL_AMOUNT_n is formatted by
                ' convReportDispAmountComma, paired with JUKYU_STATE_n in
                ' ConvNullToZeroByJukyuStatus, then passed to cnvSikyuUchiwake with SETVALUE5,
                ' START_YM and the slot number n. The results become alResult(1) to (12).
                For inIndex01 As Integer = 1 To 12
                    alResult.Add(clsCommon.cnvSikyuUchiwake(dr.Item("SETVALUE5").ToString, dr.Item("START_YM").ToString, inIndex01, clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" + inIndex01.ToString).ToString, clsReportcommon.convReportDispAmountComma(dr.Item("TOTAL_AMOUNT_" + inIndex01.ToString).ToString, True), "", "")))
                Next

                '各月の総額収入額等内訳を算出
                For inIndex01 As Integer = 13 To 15
                    ' Slots 13 to 15 repeat the chain on the next-year columns aliased
                    ' TOTAL_AMOUNT_13 to 15 and JUKYU_STATE_13 to 15. With the total at index 0,
                    ' alResult now holds indexes 0 to 15, all of which Rows.Add reads.
                    alResult.Add(clsCommon.cnvSikyuUchiwake(dr.Item("SETVALUE5").ToString, dr.Item("START_YM").ToString, inIndex01, clsCommon.ConvNullToZeroByJukyuStatus(dr("JUKYU_STATE_" + inIndex01.ToString).ToString, clsReportcommon.convReportDispAmountComma(dr.Item("TOTAL_AMOUNT_" + inIndex01.ToString).ToString, True), "", "")))
                Next

                'Repoeter用テーブル作成

                dtReport.Rows.Add(Word01, Word02, Word03, Word04,
                                      dr.Item("CERTIFICATION_ID").ToString,                 ' 認定ID
                                      dr.Item("SETVALUE10").ToString,                       ' 文書番号
                                      clsWarekiCommon.str2Wareki(dr.Item("SETVALUE9").ToString, clsWarekiCommon.enDateType.e01GgYyMmDd, False),                        ' 決定年月日
                                      dr.Item("SETTISYA_NAME").ToString,                    ' 設置者名
                                      dr.Item("DAIHYO_YAKU").ToString & "　" & dr.Item("DAIHYO_NAME").ToString,                    ' 代表者役職 and 代表者名
                                      dr.Item("SCHOOL_NAME").ToString & "　" & dr.Item("NAME").ToString & " 殿",                    ' 学校名 and 名前
                                      dr.Item("SCHOOL_NAME").ToString,                      ' 学校名
                                      dr.Item("NAME").ToString,                     ' 名前
                                      dr.Item("TDFK_NAME").ToString & "立" & dr.Item("SCHOOL_NAME").ToString,   ' 都道府県名 and 学校名
                                      dr.Item("TDFK_NAME").ToString,                      ' 都道府県名
                                       dr.Item("YAKUSYOKU").ToString & "　　" & dr.Item("DAIHYOSYA").ToString,      ' 役職　代表者
                                      alreadyAlltotal,                                      ' 既交付額合計
                                      alResult.Item(0),        ' 補助金額
                                      alResult.Item(1),        ' ④
                                      alResult.Item(2),        ' ⑤
                                      alResult.Item(3),        ' ⑥
                                      alResult.Item(4),        ' ⑦
                                      alResult.Item(5),        ' ⑧
                                      alResult.Item(6),        ' ⑨
                                      alResult.Item(7),        ' ⑩
                                      alResult.Item(8),        ' ⑪
                                      alResult.Item(9),        ' ⑫
                                      alResult.Item(10),       ' ⑬
                                      alResult.Item(11),       ' ⑭
                                      alResult.Item(12),       ' ⑮
                                      alResult.Item(13),       ' ⑯
                                      alResult.Item(14),       ' ⑰
                                      alResult.Item(15),       ' ⑱
                                      clsCommon.getKikanStrForReports(dr.Item("SETVALUE5").ToString, dr.Item("TARGET_YEAR").ToString, dr.Item("START_YM").ToString))   ' 期間
                ' Add only appends, so without this Clear the next row would still read the first
                ' row's values at indexes 0 to 15.
                alResult.Clear()
            Next

        Catch ex As Exception

            ' A failure on any row discards the rows built so far; the caller gets the exception,
            ' not a partial table.
            Throw ex

        End Try

        ' One output row per input row, in input order, with every column already formatted as a
        ' display string.
        Return dtReport


    End Function

#End Region

#Region "SQL文字列のエスケープ"
    ''' <summary>
    ''' SQL文字列リテラルに埋め込む値の単一引用符をエスケープ
    ''' </summary>
    ''' <param name="value">埋め込む値</param>
    ''' <returns>エスケープした文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function escSql(ByVal value As Object) As String
        ' Each single quote is doubled, so ab'c becomes ab''c and reads back as ab'c inside the
        ' quoted literals of getPrintSQL. A Nothing value throws NullReferenceException from
        ' ToString.
        Return value.ToString.Replace("'", "''")
    End Function
#End Region

#Region "総額収入額等内訳照会一覧情報を取得するSQL文を作成"
    ''' <summary>
    ''' 総額収入額等内訳照会一覧情報を取得するSQL文を作成
    ''' </summary>
    ''' <param name="param">Where条件</param>
    ''' <param name="bflg">状況一覧をダブルクリックした場合:True</param>
    ''' <returns>生成したStringBuilderオブジェクト</returns>
    ''' <remarks></remarks>
    Public Shared Function getPrintSQL(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder

        ' StringBuilderオブジェクト生成
        Dim sql As New System.Text.StringBuilder

        ' param must hold at least four entries, and a fifth when bflg is True, or the ArrayList
        ' indexer throws ArgumentOutOfRangeException. The filters on the four param values, the
        ' processing year and the optional serial are written four times, in three subqueries and
        ' in the outer WHERE. A change to one should be made in all four so the subqueries
        ' consider the same applications as the main rows.
        Try

            ' SQL生成
            sql.AppendLine("SELECT ")
            ' Every column makeTable reads by name is selected or aliased here, so renaming an
            ' alias breaks the matching dr lookup there.
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sql.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CBUNSYO_NO_OK, ")
            sql.AppendLine("T_STATE_MANAGE.TARGET_YEAR, ")
            sql.AppendLine("T_SHINSEIINFO.START_YM, ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE5, ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE6, ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            sql.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            sql.AppendLine("T_JKSDAITYO_DETAIL.ALL_TOTAL, ")
            For i As Integer = 1 To 12
                sql.AppendLine("T_JKSDAITYO_DETAIL.TOTAL_AMOUNT_" + i.ToString + ", ")
                sql.AppendLine("T_JKSDAITYO_STATE.JUKYU_STATE_" + i.ToString + ", ")
            Next
            For i As Integer = 1 To 3
                ' The next-year detail and state columns 1 to 3 are renamed 13 to 15, so each row
                ' exposes fifteen consecutive TOTAL_AMOUNT and JUKYU_STATE columns.
                sql.AppendLine("T_JKSDAITYO_DETAIL_NEXT.TOTAL_AMOUNT_" + i.ToString + " AS TOTAL_AMOUNT_" + (i + 12).ToString + ", ")
                sql.AppendLine("T_JKSDAITYO_STATE_NEXT.JUKYU_STATE_" + i.ToString + " AS JUKYU_STATE_" + (i + 12).ToString + ", ")
            Next
            ' DECIDE_DAY and SETVALUE9/10 of the application reached through SETVALUE8 get plain
            ' or LAST_ names. The same columns of the application reached through SETVALUE7 get a
            ' _KIKAN suffix, and makeTable picks between the two sets by SETVALUE5.
            sql.AppendLine("T_SHINSEIINFO_LAST.DECIDE_DAY, ")
            sql.AppendLine("T_SHINSEIINFO_LAST.SETVALUE9 AS LAST_SETVALUE9, ")
            sql.AppendLine("T_SHINSEIINFO_LAST.SETVALUE10 AS LAST_SETVALUE10, ")
            sql.AppendLine("T_SHINSEIINFO_LAST_KIKAN.DECIDE_DAY AS DECIDE_DAY_KIKAN, ")
            sql.AppendLine("T_SHINSEIINFO_LAST_KIKAN.SETVALUE9 AS LAST_SETVALUE9_KIKAN, ")
            sql.AppendLine("T_SHINSEIINFO_LAST_KIKAN.SETVALUE10 AS LAST_SETVALUE10_KIKAN, ")
            ' BEF_ALLTOTAL2 comes from the LAST_KINGAKU subquery. BEF_ALLTOTAL comes from the
            ' inner-joined amount row at this application's own serial and the processing year.
            sql.AppendLine("LAST_KINGAKU.ALL_TOTAL AS BEF_ALLTOTAL2, ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.ALL_TOTAL AS BEF_ALLTOTAL, ")


            For i As Integer = 1 To 12
                sql.AppendLine("LAST_KIKAN_KINGAKU.KI_TOTAL_AMOUNT_" + i.ToString + ", ")
            Next

            For i As Integer = 13 To 15
                sql.AppendLine("LAST_KIKAN_KINGAKU.KI_TOTAL_AMOUNT_" + i.ToString + ", ")
            Next

            ' The serials of LAST_KIKAN_KINGAKU and LAST_KIKAN_KINGAKU_2 come from two parallel
            ' subqueries, on the _DTL table and on T_SHINSEIINFO_BEF_KINGAKU. makeTable uses
            ' KI_ALLTOTAL only when the first serial is numerically greater than the second.
            sql.AppendLine("LAST_KIKAN_KINGAKU.SERIAL_NUMBER AS LAST_KIKAN_SERIAL_NUMBER_1, ")

            sql.AppendLine("LAST_KIKAN_KINGAKU_2.KI_ALLTOTAL, ")
            sql.AppendLine("LAST_KIKAN_KINGAKU_2.SERIAL_NUMBER AS LAST_KIKAN_SERIAL_NUMBER_2, ")

            sql.AppendLine("M_TDFK.TDFK_NAME, ")
            sql.AppendLine("M_TDFK.CHIJI, ")
            sql.AppendLine("M_TDFK.CHIJI_NAME, ")
            sql.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            sql.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            sql.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            sql.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            sql.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            sql.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            sql.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            sql.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            sql.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            sql.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            sql.AppendLine("M_CODE_1.CODE_NAME, ")
            sql.AppendLine("M_CODE_2.CODE_NAME ")
            sql.AppendLine("FROM ")
            ' Each opening parenthesis pairs with one of the ") " lines that close the joins that
            ' follow, nesting the joins two at a time. Adding or removing a join means adjusting
            ' this string and the closing lines together.
            sql.AppendLine("(((((((((((((((((((( ")
            sql.AppendLine("T_JKSDAITYO_BASE ")
            ' These inner joins drop any certification that lacks an application, an amount row at
            ' that application's serial for the processing year, a T_JKSDAITYO_SYUNYU row at that
            ' serial, a state record, or a matching school, founder, prefecture or code entry.
            sql.AppendLine("INNER JOIN T_SHINSEIINFO ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_SHINSEIINFO.CERTIFICATION_ID) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_SHINSEIINFO_BEF_KINGAKU ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) ")
            sql.AppendLine("AND ((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sql.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID=M_SCHOOL.SCHOOL_ID) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU=M_SCHOOL.SCHOOL_SYU) ")
            sql.AppendLine("AND (T_JKSDAITYO_BASE.COURSE=M_SCHOOL.COURSE) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            sql.AppendLine("AND (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN MASTERDB.M_TDFK AS M_TDFK ")
            sql.AppendLine("ON (M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            sql.AppendLine(") ")
            ' M_CODE is joined twice under different aliases and CATEGORY_CODE values, once on
            ' COURSE and once on SCHOOL_SYU; both must match or the row is dropped.
            sql.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_1 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.COURSE=M_CODE_1.CODE_VALUE) ")
            sql.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005') ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN MASTERDB.M_CODE AS M_CODE_2 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU=M_CODE_2.CODE_VALUE) ")
            sql.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
            sql.AppendLine(") ")
            ' The year conditions sit in the ON clauses of these left joins. A certification with
            ' no detail or state row for that year is therefore kept, with nulls in those columns,
            ' rather than removed.
            sql.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL.CERTIFICATION_ID) ")
            sql.AppendLine("AND ((T_JKSDAITYO_DETAIL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_JKSDAITYO_STATE ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE.CERTIFICATION_ID) ")
            sql.AppendLine("AND ((T_JKSDAITYO_STATE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_JKSDAITYO_DETAIL AS T_JKSDAITYO_DETAIL_NEXT ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_DETAIL_NEXT.CERTIFICATION_ID) ")
            ' In Visual Basic, & binds more loosely than +, so the year plus one is computed
            ' before concatenation: a processing year of 30 yields the literal '31'.
            sql.AppendLine("AND ((T_JKSDAITYO_DETAIL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_JKSDAITYO_STATE AS T_JKSDAITYO_STATE_NEXT ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=T_JKSDAITYO_STATE_NEXT.CERTIFICATION_ID) ")
            sql.AppendLine("AND ((T_JKSDAITYO_STATE_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sql.AppendLine(") ")
            ' Two self-joins of T_SHINSEIINFO reach earlier applications of the same
            ' certification: _LAST, where SETVALUE8 equals its SERIAL_NUMBER, and _LAST_KIKAN,
            ' through SETVALUE7. Their state records supply the TARGET_YEAR that the outer WHERE
            ' checks.
            sql.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST ")
            sql.AppendLine("ON (T_SHINSEIINFO_LAST.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST_KIKAN ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            ' This income row of the SETVALUE7 application supplies the KIKAN_KBN that the outer
            ' WHERE compares with the current application's.
            sql.AppendLine("LEFT JOIN T_JKSDAITYO_SYUNYU AS T_JKSDAITYO_SYUNYU_LAST_KIKAN ")
            sql.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU_LAST_KIKAN.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO_LAST_KIKAN.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU_LAST_KIKAN.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_STATE_MANAGE AS T_STATE_MANAGE_LAST_KIKAN ")
            sql.AppendLine("ON (T_SHINSEIINFO_LAST_KIKAN.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE_LAST_KIKAN.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            ' LAST_KINGAKU returns, per certification, the ALL_TOTAL of one processing-year amount
            ' record: the one with the smallest serial above the largest SETVALUE8 among the
            ' qualifying applications.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("BEF.CERTIFICATION_ID, ")
            sql.AppendLine("BEF.ALL_TOTAL ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU AS BEF ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            sql.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            ' Only applications that pass the same filters as the outer query, and whose SETVALUE8
            ' names an existing application, contribute to this maximum.
            sql.AppendLine("MAX(T_SHINSEIINFO.SETVALUE8) AS SETVALUE8 ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(( ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sql.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SETVALUE8=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escSql(param(0)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escSql(param(1)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escSql(param(2)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escSql(param(3)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escSql(param(4)) & "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            sql.AppendLine(") AS last_shinsei ")
            sql.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            ' Only serials strictly above the maximum count. For MAX(SETVALUE8) 4 and
            ' processing-year serials 3, 5 and 7, MIN picks 5, and BEF supplies that record's
            ' ALL_TOTAL.
            sql.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE8) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            sql.AppendLine(") AS BEF_MIN ")
            sql.AppendLine("ON (BEF.CERTIFICATION_ID=BEF_MIN.CERTIFICATION_ID) ")
            sql.AppendLine("AND (BEF.SERIAL_NUMBER=BEF_MIN.SERIAL_NUMBER) ")
            ' A certification with no amount record past the maximum gets no LAST_KINGAKU row, so
            ' BEF_ALLTOTAL2 is null for it.
            sql.AppendLine(") AS LAST_KINGAKU ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KINGAKU.CERTIFICATION_ID) ")
            sql.AppendLine(") ")
            ' LAST_KIKAN_KINGAKU makes the same selection on T_SHINSEIINFO_BEF_KINGAKU_DTL using
            ' SETVALUE7. The chosen serial's rows for the processing year and the next year supply
            ' KI_TOTAL_AMOUNT_1 to 12 and 13 to 15.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            For i As Integer = 1 To 12
                sql.AppendLine("LAST_DTL.TOTAL_AMOUNT_" & i.ToString & " AS KI_TOTAL_AMOUNT_" & i.ToString & ", ")
            Next
            For i As Integer = 1 To 3
                sql.AppendLine("LAST_DTL_NEXT.TOTAL_AMOUNT_" & i.ToString & " AS KI_TOTAL_AMOUNT_" & (i + 12).ToString & ", ")
            Next
            sql.AppendLine("LAST_KIKAN_DTL.SERIAL_NUMBER, ")
            sql.AppendLine("LAST_KIKAN_DTL.CERTIFICATION_ID ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID, ")
            sql.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU_DTL.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("MAX(T_SHINSEIINFO.SETVALUE7) AS SETVALUE7 ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(( ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sql.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escSql(param(0)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escSql(param(1)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escSql(param(2)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escSql(param(3)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escSql(param(4)) & "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            sql.AppendLine(") AS last_shinsei ")
            sql.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU_DTL.SERIAL_NUMBER > last_shinsei.SETVALUE7) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU_DTL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU_DTL.CERTIFICATION_ID ")
            sql.AppendLine(") AS LAST_KIKAN_DTL ")
            ' Both left joins use the same serial but different TARGET_YEAR values, so either set
            ' of amounts can be null independently.
            sql.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU_DTL AS LAST_DTL ")
            sql.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=LAST_DTL.CERTIFICATION_ID) ")
            sql.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=LAST_DTL.SERIAL_NUMBER) ")
            sql.AppendLine("AND ((LAST_DTL.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") ")
            sql.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU_DTL AS LAST_DTL_NEXT ")
            sql.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=LAST_DTL_NEXT.CERTIFICATION_ID) ")
            sql.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=LAST_DTL_NEXT.SERIAL_NUMBER) ")
            sql.AppendLine("AND ((LAST_DTL_NEXT.TARGET_YEAR)='" & clsDefine._intShoriNendo + 1 & "') ")
            sql.AppendLine(") AS LAST_KIKAN_KINGAKU ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KIKAN_KINGAKU.CERTIFICATION_ID) ")
            sql.AppendLine(") ")
            ' LAST_KIKAN_KINGAKU_2 repeats the SETVALUE7 selection on T_SHINSEIINFO_BEF_KINGAKU
            ' rather than the _DTL table, so its serial can differ from LAST_KIKAN_KINGAKU's. It
            ' yields KI_ALLTOTAL at that serial.
            sql.AppendLine("LEFT JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("BEF_KI.ALL_TOTAL AS KI_ALLTOTAL, ")
            sql.AppendLine("LAST_KIKAN_DTL.SERIAL_NUMBER, ")
            sql.AppendLine("LAST_KIKAN_DTL.CERTIFICATION_ID ")
            sql.AppendLine("FROM ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID, ")
            sql.AppendLine("MIN(T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER) AS SERIAL_NUMBER ")
            sql.AppendLine("FROM ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU ")
            sql.AppendLine("INNER JOIN ")
            sql.AppendLine("( ")
            sql.AppendLine("SELECT ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID, ")
            sql.AppendLine("MAX(T_SHINSEIINFO.SETVALUE7) AS SETVALUE7 ")
            sql.AppendLine("FROM ")
            sql.AppendLine("(( ")
            sql.AppendLine("T_SHINSEIINFO ")
            sql.AppendLine("INNER JOIN T_STATE_MANAGE ")
            sql.AppendLine("ON (T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER=T_STATE_MANAGE.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_JKSDAITYO_SYUNYU ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_JKSDAITYO_SYUNYU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SERIAL_NUMBER=T_JKSDAITYO_SYUNYU.SERIAL_NUMBER) ")
            sql.AppendLine(") ")
            sql.AppendLine("INNER JOIN T_SHINSEIINFO AS T_SHINSEIINFO_LAST ")
            sql.AppendLine("ON (T_SHINSEIINFO.CERTIFICATION_ID=T_SHINSEIINFO_LAST.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO.SETVALUE7=T_SHINSEIINFO_LAST.SERIAL_NUMBER) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escSql(param(0)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escSql(param(1)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escSql(param(2)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escSql(param(3)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escSql(param(4)) & "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO.CERTIFICATION_ID ")
            sql.AppendLine(") AS last_shinsei ")
            sql.AppendLine("ON (last_shinsei.CERTIFICATION_ID=T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID) ")
            sql.AppendLine("AND (T_SHINSEIINFO_BEF_KINGAKU.SERIAL_NUMBER > last_shinsei.SETVALUE7) ")
            sql.AppendLine("WHERE ")
            sql.AppendLine("((T_SHINSEIINFO_BEF_KINGAKU.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine("GROUP BY ")
            sql.AppendLine("T_SHINSEIINFO_BEF_KINGAKU.CERTIFICATION_ID ")
            sql.AppendLine(") AS LAST_KIKAN_DTL ")
            sql.AppendLine("LEFT JOIN T_SHINSEIINFO_BEF_KINGAKU AS BEF_KI ")
            sql.AppendLine("ON (LAST_KIKAN_DTL.CERTIFICATION_ID=BEF_KI.CERTIFICATION_ID) ")
            sql.AppendLine("AND (LAST_KIKAN_DTL.SERIAL_NUMBER=BEF_KI.SERIAL_NUMBER) ")
            sql.AppendLine("AND ((BEF_KI.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") AS LAST_KIKAN_KINGAKU_2 ")
            sql.AppendLine("ON (T_JKSDAITYO_BASE.CERTIFICATION_ID=LAST_KIKAN_KINGAKU_2.CERTIFICATION_ID) ")
            ' The outer filter keeps rows for the requested prefecture, school type, school,
            ' course and processing year, with APPLY_KUBUN '04' and STATUS '3'. It also limits
            ' rows by the SETVALUE5 conditions below.
            sql.AppendLine("WHERE ")
            sql.AppendLine("( ")
            sql.AppendLine("((T_STATE_MANAGE.TDFK_ID)='" & escSql(param(0)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & escSql(param(1)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & escSql(param(2)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & escSql(param(3)) & "') ")
            sql.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")
            If bflg Then
                sql.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & escSql(param(4)) & "') ")
            End If
            sql.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='04') ")
            sql.AppendLine("AND ((T_SHINSEIINFO.STATUS)='3') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("( ")
            ' A row with null or empty SETVALUE5 is kept only when the SETVALUE8 application
            ' exists and its state record's year is the processing year.
            sql.AppendLine("(T_SHINSEIINFO.SETVALUE5 IS NULL OR T_SHINSEIINFO.SETVALUE5='') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("(T_SHINSEIINFO_LAST.CERTIFICATION_ID IS NOT NULL) ")
            sql.AppendLine("AND (T_STATE_MANAGE_LAST.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine("OR ")
            sql.AppendLine("( ")
            ' A row with SETVALUE5 '1' needs the SETVALUE7 application in the processing year and
            ' equal KIKAN_KBN on both income rows. Any other SETVALUE5 value matches neither
            ' branch and is excluded, so makeTable's non-"1" branch sees only null or empty codes
            ' from this query.
            sql.AppendLine("(T_SHINSEIINFO.SETVALUE5='1') ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            sql.AppendLine("(T_SHINSEIINFO_LAST_KIKAN.CERTIFICATION_ID IS NOT NULL) ")
            sql.AppendLine("AND (T_STATE_MANAGE_LAST_KIKAN.TARGET_YEAR='" & clsDefine._intShoriNendo & "') ")
            sql.AppendLine("AND (T_JKSDAITYO_SYUNYU.KIKAN_KBN=T_JKSDAITYO_SYUNYU_LAST_KIKAN.KIKAN_KBN) ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            sql.AppendLine("AND ")
            sql.AppendLine("( ")
            ' KASAN_KBN '2' to '5' is required here as in each subquery; a null KASAN_KBN matches
            ' none of them.
            sql.AppendLine("((T_JKSDAITYO_SYUNYU.KASAN_KBN)='2') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='3') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='4') ")
            sql.AppendLine("OR ((T_JKSDAITYO_SYUNYU.KASAN_KBN)='5') ")
            sql.AppendLine(") ")
            sql.AppendLine(") ")
            ' Ordering by state serial, then certification, fixes the row order. It also decides
            ' which row comes first, and so which TARGET_YEAR and prefecture name makeTable
            ' applies to every row.
            sql.AppendLine("ORDER BY ")
            sql.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER, ")
            sql.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception

            Throw ex

        End Try

        ' Returns the builder itself, not a string. AppendLine ends each fragment with a line
        ' break, and the statement closes with a semicolon.
        Return sql

    End Function
#End Region

End Class
