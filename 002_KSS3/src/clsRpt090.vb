Imports GrapeCity.ActiveReports
Imports System.io

''' <summary>
''' Builds the data for an .rdlx report with one row per certificate. getReportSyu picks the layout
''' by school type. getPrintSQL_Kyotu builds a single query that joins each filing with its school,
''' M_SCL_SETTISYA, M_TDFK and several M_CODE entries. makeTable turns the REPORT_TABLE rows of that
''' result into flat, display-ready rows. Before that per-row pass, it gathers all certificate ids,
''' fetches the related clsCommon tables in bulk, and reads four fixed words from the settings of
''' clsReportcommon.SelectedReport. It then looks up each row's entries and joins them with those
''' words.
''' </summary>
Public Class clsRpt090

    ''' <summary>
    ''' Serves both as the name of the source table read from dsReport and as the name of the
    ''' returned table; the returned table is not added to dsReport here.
    ''' </summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"
    ''' <summary>
    ''' Report kind returned by getReportSyu: 1 here, against 0 in clsRpt080. The field is Shared
    ''' and public, so a change affects every caller.
    ''' </summary>
    Public Shared REPORT_TYPE As Integer = 1
    ''' <summary>
    ''' ﾚﾎﾟｰﾄ種別、ﾚﾎﾟｰﾄの取得
    ''' </summary>
    ''' <param name="ReportSyu">緩和管理ﾚﾎﾟｰﾄ</param>
    ''' <param name="SelectedReport">設定する書式</param>
    ''' <param name="SchoolShu">学校種別</param>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ReportSyu = REPORT_TYPE
            ' A school type other than 01 to 04 leaves SelectedReport with the caller's value.
            If SchoolShu = "01" Or SchoolShu = "04" Then
                SelectedReport = "KokusiYoshiki09.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki09.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki09.rdlx"
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' テーブル作成
    ''' </summary>
    ''' <param name="dsReport">共通データセット</param>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable

        ' dt is created before Try and returned after it. dt.Rows.Add below fills the columns
        ' purely by position, so the column order here and the argument order there must stay in
        ' step; for example, SETVALUE10 reaches its column only because it is fifth in both.
        Dim dt As New DataTable
        Dim Teirei As DataTable
        Dim Rishu As DataTable
        Dim ListCertiId As ArrayList
        Dim ListGroupCertiId As ArrayList
        Dim WORD01 As String = Nothing
        Dim WORD02 As String = Nothing
        Dim WORD03 As String = Nothing
        Dim WORD04 As String = Nothing

        Try
            'データテーブル生成
            dt.TableName = C_REPORT_TABLE
            dt.Columns.Add("WORD01", GetType(String))
            dt.Columns.Add("WORD02", GetType(String))
            dt.Columns.Add("WORD03", GetType(String))
            dt.Columns.Add("WORD04", GetType(String))
            dt.Columns.Add("SETVALUE10", GetType(String))
            dt.Columns.Add("SETVALUE9", GetType(String))
            dt.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            dt.Columns.Add("SCHOOL_NAME", GetType(String))
            dt.Columns.Add("NAME", GetType(String))
            dt.Columns.Add("SETTISYA_NAME", GetType(String))
            dt.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            dt.Columns.Add("CERTIFICATION_ID", GetType(String))
            dt.Columns.Add("CODE_NAME", GetType(String))
            dt.Columns.Add("TDFK_NAME", GetType(String))
            dt.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
            dt.Columns.Add("SHIRITSU_TEL_NO", GetType(String))
            dt.Columns.Add("CHIJI", GetType(String))
            dt.Columns.Add("CHIJI_NAME", GetType(String))
            dt.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            dt.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            dt.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            dt.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
            dt.Columns.Add("KOURITSU_TEL_NO", GetType(String))
            ' The _CNV columns hold text already shaped for display. REASON_CNV gets REASON and
            ' DATE1_CNV gets the getZaigakuStrForReports result. ZANKIKAN_CNV and ALL_UNITS_CNV
            ' get the converted SETVALUE2 and SETVALUE3, and the last two get the Teishi and Rishu
            ' texts.
            dt.Columns.Add("REASON_CNV", GetType(String))
            dt.Columns.Add("DATE1_CNV", GetType(String))
            dt.Columns.Add("ZANKIKAN_CNV", GetType(String))
            dt.Columns.Add("ALL_UNITS_CNV", GetType(String))
            dt.Columns.Add("TEISHIKIKAN_CNV", GetType(String))
            dt.Columns.Add("CREDIT_REGISTER_UNITS_CNV", GetType(String))

            '学校種（学校種名）により既定値を取得
            clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            '２行目前段にセットする語句
            WORD01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            '２行目中段前部にセットする語句
            WORD02 = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "")
            '２行目中段中部にセットする語句
            WORD03 = clsReportcommon.GetIniWord("WORD03", "", "", "", "", "")
            '２行目中段後部にセットする語句
            WORD04 = clsReportcommon.GetIniWord("WORD04", "", "", "", "", "")

            ' The WORD values read above depend on clsReportcommon.SelectedReport being set before
            ' makeTable runs, because setIniData loads the settings for that layout. ListCertiId
            ' takes every certificate id, and ListGroupCertiId takes only those with CREDIT_FLAG
            ' "1"; both feed the bulk lookups and are then released.
            ListCertiId = New ArrayList
            ListGroupCertiId = New ArrayList
            '免許証番号リストの取得
            For Each row As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                ListCertiId.Add(row("CERTIFICATION_ID").ToString)
                If row("CREDIT_FLAG").ToString = "1" Then
                    ListGroupCertiId.Add(row("CERTIFICATION_ID").ToString)
                End If
                ' Collection stops once both lists exceed 999 entries. Since every row enters
                ' ListCertiId, the stop comes when the 1000th credit-flag id is added, and later
                ' rows are not in either lookup list.
                If ListGroupCertiId.Count > 999 And ListCertiId.Count > 999 Then
                    Exit For
                End If
            Next

            '定時制の場合
            Teirei = New DataTable
            ' Fetched for all ids in one call; each row later picks its own entries out of Teirei
            ' by certificate id.
            Teirei = clsCommon.getTeishiForReports(ListCertiId)

            'データテーブル生成
            Rishu = New DataTable
            '修得単位情報の取得（単位制の場合のみ）
            If ListGroupCertiId.Count > 0 Then
                Rishu = clsCommon.getGroupForReports(ListGroupCertiId)
            End If
            ListCertiId = Nothing
            ListGroupCertiId = Nothing

            For Each row As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                Dim Teishi As System.Data.DataRow()
                Dim Group As System.Data.DataRow()
                Dim ZaigakuResult As String
                Dim TeishiResult As String
                Dim RishuResult As String

                ZaigakuResult = String.Empty
                ' The Zaigaku text is built from DATE1 and SETVALUE5 only when DATE1 is a date;
                ' otherwise the column shows "-".
                If Not String.IsNullOrEmpty(row("DATE1").ToString) AndAlso IsDate(row("DATE1").ToString) Then
                    '在学月数の最大値定義
                    ZaigakuResult = clsCommon.getZaigakuStrForReports(row("DATE1").ToString, row("SETVALUE5").ToString)
                Else
                    ZaigakuResult = "-"
                End If

                ' The Teishi text is produced for every row, whatever its credit flag, from that
                ' row's matches in Teirei plus SETVALUE5.
                Teishi = clsCommon.getTeishiInfoForReports(Teirei, row("CERTIFICATION_ID").ToString)
                TeishiResult = clsCommon.getTeishiStrForReports(Teishi, row("SETVALUE5").ToString)

                ' Rows with credit flag "1" get their unit text from Rishu, while the others show
                ' "-".
                If row("CREDIT_FLAG").ToString = "1" Then
                    '修得単位情報の取得（単位制の場合のみ）
                    Group = clsCommon.getGroupInfoForReports(Rishu, row("CERTIFICATION_ID").ToString)
                    '修得単位情報整形
                    RishuResult = clsCommon.getRishuTaniStrForReports(Group, row("SETVALUE5").ToString)
                Else
                    RishuResult = "-"
                End If

                ' SETVALUE9 must parse as a date, or CDate throws. SCHOOL_NAME_AND_NAME joins
                ' school and person with a full-width space and adds 殿. CODE_NAME, the course name
                ' from category 0005, loses its first character and throws if empty.
                ' TDFK_NAME_AND_SCHOOL_NAME puts 立 between the two names, so names A and B give
                ' A立B.
                dt.Rows.Add(WORD01,
                            WORD02,
                            WORD03,
                            WORD04,
                            row("SETVALUE10").ToString,
                            clsWarekiCommon.str2Wareki(CDate(row("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False),
                            row("SCHOOL_NAME").ToString & "　" & row("NAME").ToString & " 殿",
                            row("SCHOOL_NAME").ToString,
                            row("NAME").ToString,
                            row("SETTISYA_NAME").ToString,
                            row("DAIHYO_YAKU").ToString & "　" & row("DAIHYO_NAME").ToString,
                            row("CERTIFICATION_ID").ToString,
                            row("CODE_NAME").ToString.Substring(1),
                            row("TDFK_NAME").ToString,
                            row("SHIRITSU_TANTO_NAME").ToString,
                            row("SHIRITSU_TEL_NO").ToString,
                            row("CHIJI").ToString,
                            row("CHIJI_NAME").ToString,
                            row("TDFK_NAME").ToString & "立" & row("SCHOOL_NAME").ToString,
                            row("YAKUSYOKU").ToString & "　" & row("DAIHYOSYA").ToString,
                            row("KYOUIKU_IINKAI_NAME").ToString,
                            row("KOURITSU_TANTO_NAME").ToString,
                            row("KOURITSU_TEL_NO").ToString,
                            row("REASON").ToString,
                            ZaigakuResult,
                            clsReportcommon.convReportDispMonth(row("SETVALUE2").ToString),
                            clsReportcommon.convReportDispUnits(row("SETVALUE3").ToString),
                            TeishiResult,
                            RishuResult)
            Next

        Catch ex As Exception
            Throw ex
        End Try

        ' On success the caller gets one output row per REPORT_TABLE row, in the same order.
        Return dt

    End Function
    ''' <summary>
    ''' 帳票データ抽出用SQL　共通項目
    ''' </summary>
    ''' <param name="bflg">届出書類ID指定(True:する False:しない)</param>
    ''' <returns>SQL文</returns>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder
        ' Unlike the clsRpt080 queries, this one reads filings with STATUS "2" and has no month
        ' filter. It also brings the school, TDFK, M_SCL_SETTISYA and code-master columns into
        ' each row, so makeTable needs only this one result table.
        Dim sb As New System.Text.StringBuilder
        Try
            'SELECT
            '学校関連
            sb.AppendLine("SELECT ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            sb.AppendLine("M_TDFK.TDFK_NAME, ")
            sb.AppendLine("M_TDFK.CHIJI, ")
            sb.AppendLine("M_TDFK.CHIJI_NAME, ")
            sb.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            sb.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            sb.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            sb.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            sb.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            sb.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            sb.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            sb.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            sb.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            ' M_CODE_1 (category 0005, joined on COURSE) comes first, so it is the CODE_NAME that
            ' makeTable reads. M_CODE_2 repeats the same column name, and the category 0026 name
            ' is aliased to REASON to keep it distinct.
            sb.AppendLine("M_CODE_1.CODE_NAME, ")
            sb.AppendLine("M_CODE_2.CODE_NAME, ")
            sb.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            sb.AppendLine("M_SCHOOL.DAIHYOSYA, ")

            '対象免許状情報
            sb.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            sb.AppendLine("M_CODE_3.CODE_NAME AS REASON, ")
            sb.AppendLine("T_JKSDAITYO_BASE.DATE1, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE4, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE2, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE3, ")
            sb.AppendLine("T_JKSDAITYO_BASE.CREDIT_FLAG, ")
            sb.AppendLine("T_SHINSEIINFO.SETVALUE5 ")

            'FROM
            sb.AppendLine("FROM ")
            ' Seven opening brackets, one for every join except the last, each closed after its ON
            ' condition; a new join needs one more bracket here.
            sb.AppendLine("(((((((T_JKSDAITYO_BASE ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_SHINSEIINFO AS T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("T_STATE_MANAGE ")
            sb.AppendLine("ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            sb.AppendLine("AND (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ")
            sb.AppendLine("ON (M_SCHOOL.TDFK_ID = M_SCL_SETTISYA.TDFK_ID) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_KBN = M_SCL_SETTISYA.SETTISYA_KBN) ")
            sb.AppendLine("AND (M_SCHOOL.SETTISYA_ID = M_SCL_SETTISYA.SETTISYA_ID)) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID = M_TDFK.TDFK_ID) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ")
            sb.AppendLine("ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) AND ((M_CODE_2.CATEGORY_CODE)='0007')) ")
            sb.AppendLine("INNER JOIN ")
            sb.AppendLine("MASTERDB.M_CODE AS M_CODE_3 ")
            sb.AppendLine("ON T_SHINSEIINFO.SETVALUE = M_CODE_3.CODE_VALUE AND ((M_CODE_3.CATEGORY_CODE)='0026') ")

            'WHERE
            sb.AppendLine("WHERE ")
            ' param items 0 to 3 filter T_STATE_MANAGE's TDFK_ID, SCHOOL_SYU, SCHOOL_ID and COURSE
            ' as quoted literals, and the year again comes from clsDefine._intShoriNendo.
            sb.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString & "') ")
            sb.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            ' param item 4 is turned to text directly here, whereas clsRpt080 indexes it by "06".
            ' No CREDIT_FLAG filter is applied in this query.
            If bflg = True Then
                sb.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4).ToString & "')")
            End If

            sb.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='06') ")
            ' The trailing "))" closes both this condition and the bracket opened before the first
            ' WHERE condition.
            sb.AppendLine("AND ((T_SHINSEIINFO.STATUS)='2')) ")

            'Order By
            sb.AppendLine("ORDER BY ")
            ' Sorted by serial number and then certificate id, which is the order makeTable keeps
            ' in its output.
            sb.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            sb.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID" & "; ")

        Catch ex As Exception
            Throw ex
        End Try
        Return sb
    End Function

End Class
