' Prepares the data for a school-level report. getReportSyu picks a layout file name from a
' school-type code. getPrintSQL_Kyotu builds the SQL that selects applications for one school in
' the current processing year. makeTable reshapes that query's rows into a flat table whose
' columns feed the layout. makeTable expects the result loaded into dsReport under the name
' REPORT_TABLE. It also reads INI words for the layout named in clsReportcommon.SelectedReport, so
' that must be set before it runs. Date columns are rendered in Japanese era form through
' clsWarekiCommon.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Export.Excel

''' <summary>
''' クラス：４－６．国私立　高等学校教諭の一種免許状 ※過去JSS機能より概要機能を使用
''' </summary>
Public Class clsRpt240
    ''' <summary>帳票名及び、テーブル名、XML名</summary>
    Private Const C_REPORT_TABLE As String = "REPORT_TABLE"
    ''' <summary>クエリータイプ 項目設定</summary>
    Public Shared REPORT_TYPE As Integer = 1

    '共通変数宣言処理は概要にて実施

    ''' <summary>
    ''' 帳票の種類を取得する
    ''' </summary>
    ''' <param name="SelectedReport">選択されたレポート名</param>
    ''' <remarks>帳票の種類を取得する</remarks>
    ''' <history>
    ''' 2013/06/06 前回改修キー漏れ対応
    ''' </history>
    Public Shared Sub getReportSyu(ByRef ReportSyu As Integer, ByRef SelectedReport As String, ByVal SchoolShu As String)
        Try
            ' ReportSyu is always set from the shared, writable REPORT_TYPE field (1 unless
            ' changed elsewhere), whatever the school code.
            ReportSyu = REPORT_TYPE
            '国立
            If SchoolShu = "01" Or SchoolShu = "04" Then
                ' Codes "01" and "04" share one layout. Any other code leaves SelectedReport
                ' holding whatever value the caller passed in by reference.
                SelectedReport = "KokusiYoshiki24.rdlx"
            ElseIf SchoolShu = "02" Then
                SelectedReport = "KenrituYoshiki24.rdlx"
            ElseIf SchoolShu = "03" Then
                SelectedReport = "ItirituYoshiki24.rdlx"
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' レポート出力関数
    ''' </summary>
    ''' <param name="dsReport">レポートデータセット</param>
    Public Shared Function makeTable(ByRef dsReport As DataSet, ByVal SchoolShu As String) As DataTable
        Dim tblTarget As New DataTable
        Try
            'テーブル作成
            '順番は昭和６２年度版帳票（ItikiR_KokuY_Koutougakkou.rpt）のフィールド順序に合わせる
            tblTarget.TableName = C_REPORT_TABLE
            ' Rows.Add below fills values by position, so any column added, removed or reordered
            ' here must be matched in that argument list.
            tblTarget.Columns.Add("WORD01", GetType(String))
            tblTarget.Columns.Add("WORD02", GetType(String))
            tblTarget.Columns.Add("WORD03", GetType(String))
            tblTarget.Columns.Add("SETVALUE10", GetType(String))
            tblTarget.Columns.Add("SETVALUE9", GetType(String))
            tblTarget.Columns.Add("SCHOOL_NAME_AND_NAME", GetType(String))
            tblTarget.Columns.Add("SCHOOL_NAME", GetType(String))
            tblTarget.Columns.Add("NAME", GetType(String))
            tblTarget.Columns.Add("SETTISYA_NAME", GetType(String))
            tblTarget.Columns.Add("DAIHYO_YAKU_AND_DAIHYO_NAME", GetType(String))
            tblTarget.Columns.Add("CERTIFICATION_ID", GetType(String))
            tblTarget.Columns.Add("CODE_NAME", GetType(String))
            tblTarget.Columns.Add("TDFK_NAME", GetType(String))
            tblTarget.Columns.Add("SHIRITSU_TANTO_NAME", GetType(String))
            tblTarget.Columns.Add("SHIRITSU_TEL_NO", GetType(String))
            tblTarget.Columns.Add("CHIJI", GetType(String))
            tblTarget.Columns.Add("CHIJI_NAME", GetType(String))
            tblTarget.Columns.Add("TDFK_NAME_AND_SCHOOL_NAME", GetType(String))
            tblTarget.Columns.Add("YAKUSYOKU_AND_DAIHYOSYA", GetType(String))
            tblTarget.Columns.Add("KYOUIKU_IINKAI_NAME", GetType(String))
            tblTarget.Columns.Add("KOURITSU_TANTO_NAME", GetType(String))
            tblTarget.Columns.Add("KOURITSU_TEL_NO", GetType(String))
            tblTarget.Columns.Add("SUPPLY_FROM_TO", GetType(String))
            tblTarget.Columns.Add("SUPPLY_STOP", GetType(String))

            Dim WORD01 As String = Nothing
            Dim WORD02 As String = Nothing
            Dim WORD03 As String = Nothing
            Dim SUPPLY_FROM_TO As String = Nothing

            ' ini設定情報を読み込みます。
            Call clsReportcommon.setIniData(clsReportcommon.SelectedReport)
            ' The three words are read once before the loop, so every output row carries the same
            ' values.
            WORD01 = clsReportcommon.GetIniWord("WORD01", "", "", "", "", "")
            WORD02 = clsReportcommon.GetIniWord("WORD02", "", "", "", "", "")
            WORD03 = clsReportcommon.GetIniWord("WORD03", "", "", "", "", "")

            ' If dsReport has no table named REPORT_TABLE, the indexer returns Nothing and this
            ' line throws. An empty table yields an output table with columns but no rows.
            For Each dr As DataRow In dsReport.Tables(C_REPORT_TABLE).Rows
                '交付期間は SETVALUE ～ SETVALUE2 で表示する
                If Not dr("SETVALUE").ToString = "" And Not dr("SETVALUE2").ToString = "" Then
                    ' Each end is parsed with CDate, so text that is not a date throws and aborts
                    ' the whole table. Both ends use year-month era format and are joined by a
                    ' full-width tilde padded with full-width spaces.
                    SUPPLY_FROM_TO = clsWarekiCommon.str2Wareki(CDate(dr("SETVALUE").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) & "　～　" & clsWarekiCommon.str2Wareki(CDate(dr("SETVALUE2").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False)
                Else
                    SUPPLY_FROM_TO = "-"
                End If

                ' Several cells are built rather than copied. SETVALUE9 and START_YM go through
                ' CDate unconditionally, so an empty value in either throws. CODE_NAME drops its
                ' first character, so an empty CODE_NAME throws ArgumentOutOfRangeException. The
                ' composite cells join school name and person name with " 殿", and prefecture name,
                ' "立" and school name.
                tblTarget.Rows.Add( _
                    WORD01, _
                    WORD02, _
                    WORD03, _
                    dr("SETVALUE10").ToString, _
                    clsWarekiCommon.str2Wareki(CDate(dr("SETVALUE9").ToString), clsWarekiCommon.enDateType.e01GgYyMmDd, False), _
                    dr("SCHOOL_NAME").ToString & "　" & dr("NAME").ToString & " 殿", _
                    dr("SCHOOL_NAME").ToString, _
                    dr("NAME").ToString, _
                    dr("SETTISYA_NAME").ToString, _
                    dr("DAIHYO_YAKU").ToString & "　" & dr("DAIHYO_NAME").ToString, _
                    dr("CERTIFICATION_ID").ToString, _
                    dr("CODE_NAME").ToString.Substring(1), _
                    dr("TDFK_NAME").ToString, _
                    dr("SHIRITSU_TANTO_NAME").ToString, _
                    dr("SHIRITSU_TEL_NO").ToString, _
                    dr("CHIJI").ToString, _
                    dr("CHIJI_NAME").ToString, _
                    dr("TDFK_NAME").ToString & "立" & dr("SCHOOL_NAME").ToString, _
                    dr("YAKUSYOKU").ToString & "　" & dr("DAIHYOSYA").ToString, _
                    dr("KYOUIKU_IINKAI_NAME").ToString, _
                    dr("KOURITSU_TANTO_NAME").ToString, _
                    dr("KOURITSU_TEL_NO").ToString, _
                    SUPPLY_FROM_TO, _
                    clsWarekiCommon.str2Wareki(CDate(dr("START_YM").ToString), clsWarekiCommon.enDateType.e02GgYyMm, False) _
                )

            Next
        Catch ex As Exception
            Throw ex
        End Try

        ' Output rows keep the query's ORDER BY sequence, and the table carries the same name as
        ' the input table.
        Return tblTarget
    End Function

    ''' <summary>
    ''' テスト項目設定用のデータセット取得処理
    ''' </summary>
    Public Shared Function getPrintSQL_Kyotu(ByVal param As ArrayList, ByVal bflg As Boolean) As System.Text.StringBuilder

        ' The caller receives the builder, not a string, and is responsible for executing it.
        Dim strBuilder As New System.Text.StringBuilder

        Try

            ' The selected column names must cover every dr(...) name makeTable reads, or that
            ' lookup fails at run time. CODE_NAME is selected twice, once from each M_CODE alias.
            strBuilder.AppendLine("SELECT ")
            strBuilder.AppendLine("T_SHINSEIINFO.SETVALUE10, ")
            strBuilder.AppendLine("T_SHINSEIINFO.SETVALUE9, ")
            strBuilder.AppendLine("M_TDFK.TDFK_NAME, ")
            strBuilder.AppendLine("M_TDFK.CHIJI, ")
            strBuilder.AppendLine("M_TDFK.CHIJI_NAME, ")
            strBuilder.AppendLine("M_TDFK.KYOUIKU_IINKAI_NAME, ")
            strBuilder.AppendLine("M_TDFK.SHIRITSU_TANTO_NAME, ")
            strBuilder.AppendLine("M_TDFK.SHIRITSU_TEL_NO, ")
            strBuilder.AppendLine("M_TDFK.KOURITSU_TANTO_NAME, ")
            strBuilder.AppendLine("M_TDFK.KOURITSU_TEL_NO, ")
            strBuilder.AppendLine("M_SCL_SETTISYA.SETTISYA_NAME, ")
            strBuilder.AppendLine("M_SCL_SETTISYA.DAIHYO_YAKU, ")
            strBuilder.AppendLine("M_SCL_SETTISYA.DAIHYO_NAME, ")
            strBuilder.AppendLine("M_SCHOOL.SCHOOL_NAME, ")
            strBuilder.AppendLine("M_CODE_1.CODE_NAME, ")
            strBuilder.AppendLine("M_CODE_2.CODE_NAME, ")
            strBuilder.AppendLine("M_SCHOOL.YAKUSYOKU, ")
            strBuilder.AppendLine("M_SCHOOL.DAIHYOSYA, ")
            strBuilder.AppendLine("T_JKSDAITYO_BASE.NAME, ")
            strBuilder.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID, ")
            strBuilder.AppendLine("T_SHINSEIINFO.SETVALUE, ")
            strBuilder.AppendLine("T_SHINSEIINFO.SETVALUE2, ")
            strBuilder.AppendLine("T_SHINSEIINFO.START_YM ")
            strBuilder.AppendLine("FROM ")
            ' Six opening parentheses are closed one per join clause, with the last join left
            ' unclosed. Adding a join means adding another opening parenthesis here.
            strBuilder.AppendLine("((((((T_JKSDAITYO_BASE ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("T_SHINSEIINFO ON T_JKSDAITYO_BASE.CERTIFICATION_ID = T_SHINSEIINFO.CERTIFICATION_ID) ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("T_STATE_MANAGE ON T_SHINSEIINFO.SCHOOL_SERIAL_NUMBER = T_STATE_MANAGE.SERIAL_NUMBER) ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("MASTERDB.M_SCHOOL AS M_SCHOOL ON (T_JKSDAITYO_BASE.COURSE = M_SCHOOL.COURSE) ")
            strBuilder.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_SYU = M_SCHOOL.SCHOOL_SYU) ")
            strBuilder.AppendLine("AND (T_JKSDAITYO_BASE.SCHOOL_ID = M_SCHOOL.SCHOOL_ID)) ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("MASTERDB.M_SCL_SETTISYA AS M_SCL_SETTISYA ON (M_SCHOOL.SETTISYA_ID=M_SCL_SETTISYA.SETTISYA_ID) ")
            strBuilder.AppendLine("AND (M_SCHOOL.SETTISYA_KBN=M_SCL_SETTISYA.SETTISYA_KBN) ")
            strBuilder.AppendLine("AND (M_SCHOOL.TDFK_ID=M_SCL_SETTISYA.TDFK_ID)) ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("MASTERDB.M_TDFK AS M_TDFK ON M_SCHOOL.TDFK_ID=M_TDFK.TDFK_ID) ")
            strBuilder.AppendLine("INNER JOIN ")
            ' Both aliases read the same code table. M_CODE_1 matches on course and M_CODE_2 on
            ' school type, each filtered by its own category code.
            strBuilder.AppendLine("MASTERDB.M_CODE AS M_CODE_1 ON (T_JKSDAITYO_BASE.COURSE = M_CODE_1.CODE_VALUE) ")
            strBuilder.AppendLine("AND ((M_CODE_1.CATEGORY_CODE)='0005')) ")
            strBuilder.AppendLine("INNER JOIN ")
            strBuilder.AppendLine("MASTERDB.M_CODE AS M_CODE_2 ON (T_JKSDAITYO_BASE.SCHOOL_SYU = M_CODE_2.CODE_VALUE) ")
            strBuilder.AppendLine("AND ((M_CODE_2.CATEGORY_CODE)='0007') ")
            strBuilder.AppendLine("WHERE ")
            ' The param layout is: 0 prefecture, 1 school type, 2 school id, 3 course, and 4
            ' serial number when bflg is set. Each value has its single quotes doubled, so O'K
            ' becomes O''K inside the literal. Too few items throws ArgumentOutOfRangeException.
            strBuilder.AppendLine("(((T_STATE_MANAGE.TDFK_ID)='" & param.Item(0).ToString().Replace("'", "''") & "') ")
            strBuilder.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_SYU)='" & param.Item(1).ToString().Replace("'", "''") & "') ")
            strBuilder.AppendLine("AND ((T_STATE_MANAGE.SCHOOL_ID)='" & param.Item(2).ToString().Replace("'", "''") & "') ")
            strBuilder.AppendLine("AND ((T_STATE_MANAGE.COURSE)='" & param.Item(3).ToString().Replace("'", "''") & "') ")
            ' The year comes from clsDefine._intShoriNendo rather than from param, and is compared
            ' as quoted text.
            strBuilder.AppendLine("AND ((T_STATE_MANAGE.TARGET_YEAR)='" & clsDefine._intShoriNendo & "') ")

            ' When bflg is True the query narrows to one serial number, and param must then hold
            ' at least five items.
            If bflg = True Then
                strBuilder.AppendLine("AND ((T_STATE_MANAGE.SERIAL_NUMBER)='" & param.Item(4).ToString().Replace("'", "''") & "')")
            End If

            ' The application kind and status filters are fixed literals. The extra closing
            ' parenthesis on the status line ends the group opened at the start of the WHERE
            ' clause.
            strBuilder.AppendLine("AND ((T_SHINSEIINFO.APPLY_KUBUN)='" & "02" & "') ")
            strBuilder.AppendLine("AND ((T_SHINSEIINFO.STATUS)='" & "2" & "')) ")
            ' Ordering by serial number, then certification id, decides the row order of the table
            ' makeTable builds.
            strBuilder.AppendLine("ORDER BY ")
            strBuilder.AppendLine("T_STATE_MANAGE.SERIAL_NUMBER,")
            strBuilder.AppendLine("T_JKSDAITYO_BASE.CERTIFICATION_ID; ")

        Catch ex As Exception
            Throw ex
        End Try

        Return strBuilder

    End Function

End Class
